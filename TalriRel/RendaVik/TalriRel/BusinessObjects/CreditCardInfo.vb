Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A payment card a company's customer stores for paying invoices. The number is handed in whole and kept
    ''' encrypted; lists hand it out masked (its last four digits).
    ''' </summary>
    <Serializable()>
    Public Class CreditCardInfo

#Region "Properties"
        Public Property CardId As Integer
        Public Property CustomerId As Integer
        ''' <summary>The card type's name (CreditCardTypes.CardTypeName).</summary>
        Public Property CardType As String = String.Empty
        Public Property CardHolderName As String = String.Empty
        ''' <summary>
        ''' The whole number when saving (empty keeps a stored card's number); masked, all but its last four
        ''' digits, in lists.
        ''' </summary>
        Public Property CardNumber As String = String.Empty
        Public Property ExpiryMonth As Integer
        Public Property ExpiryYear As Integer
        ''' <summary>The customer's default card.</summary>
        Public Property IsDefault As Boolean
        ''' <summary>Offered for payments (a disabled card is kept for the records of its payments).</summary>
        Public Property IsEnabled As Boolean = True
        Public Property CreatedDate As Date
#End Region

        ''' <summary>
        ''' What a list of cards is narrowed to; a new one lists every card of the company.
        ''' </summary>
        <Serializable()>
        Public Class FilterCreteria
            ''' <summary>One customer's cards (0: every customer's).</summary>
            Public Property CustomerId As Integer
            ''' <summary>One card type (empty: any).</summary>
            Public Property CardType As String = String.Empty
            ''' <summary>Part of the holder's name (empty: any).</summary>
            Public Property CardHolderName As String = String.Empty
            ''' <summary>Disabled cards are listed too.</summary>
            Public Property IncludeDisabled As Boolean = True
        End Class

#Region "Shared functions"
        ''' <summary>
        ''' The company's customers' stored cards that meet the criteria, newest first, their numbers masked.
        ''' </summary>
        Public Shared Function GetList(ByVal CompanyId As Object, ByVal Criteria As FilterCreteria) As List(Of CreditCardInfo)
            Dim c As FilterCreteria = If(Criteria, New FilterCreteria())
            Dim cards As New List(Of CreditCardInfo)
            For Each row As DataRow In DBCore.Billing.GetCreditCards(CompanyId, c.CustomerId, c.CardType, c.CardHolderName, c.IncludeDisabled).Rows
                cards.Add(New CreditCardInfo With {
                    .CardId = CInt(row("CardId")),
                    .CustomerId = CInt(row("CustomerId")),
                    .CardType = General.ToText(row("CardType")),
                    .CardHolderName = General.ToText(row("CardHolderName")),
                    .CardNumber = New String("X"c, 12) & General.ToText(row("CardNumber")),
                    .ExpiryMonth = CInt(row("ExpiryMonth")),
                    .ExpiryYear = CInt(row("ExpiryYear")),
                    .IsDefault = CBool(row("IsDefault")),
                    .IsEnabled = CBool(row("IsEnabled")),
                    .CreatedDate = CDate(row("CreatedDate"))})
            Next
            Return cards
        End Function

        ''' <summary>
        ''' Stores a card for one of the company's customers (CardId 0) or changes one of the company's stored cards.
        ''' The number must be a valid card number (its check digit) of the card type, the expiry this month or
        ''' later. The employee and address the request came from are kept with a new card. AssociatedKey is the
        ''' CardId.
        ''' </summary>
        Public Shared Function SaveCreditCard(ByVal CardId As Integer, ByVal CompanyId As Object, ByVal EmployeeId As Object, ByVal IPAddress As String,
                                              ByVal Card As CreditCardInfo) As ResponseArguments
            Const Title As String = "Save credit card"
            Dim company As Integer = General.ToInt(CompanyId)
            If Card Is Nothing Then Return New ResponseArguments(Title, Constants.ResponseCodes.MissingParameter, "The card is missing.", False)
            Using customer As SqlDataReader = DBCore.Clients.GetCustomer(Card.CustomerId, company)
                If Not customer.HasRows Then Return New ResponseArguments(Title, Constants.ResponseCodes.CustomerIdsNotValid, "Customer " & Card.CustomerId & " is not a customer of the company.", False)
            End Using
            If String.IsNullOrWhiteSpace(Card.CardHolderName) Then Return New ResponseArguments(Title, Constants.ResponseCodes.RequiredField, "The card holder's name is missing.", False)
            If Card.ExpiryMonth < 1 OrElse Card.ExpiryMonth > 12 OrElse New Date(Math.Max(1, Card.ExpiryYear), Card.ExpiryMonth, 1) < New Date(Date.Today.Year, Date.Today.Month, 1) Then
                Return New ResponseArguments(Title, Constants.ResponseCodes.InvalidValue, "The card has expired or its expiry is not a month.", False)
            End If

            Dim number As String = Regex.Replace(If(Card.CardNumber, String.Empty), "[\s-]", String.Empty)
            Dim encrypted As String = String.Empty
            Dim cardType As String = If(Card.CardType, String.Empty).Trim()
            If number.Length > 0 OrElse CardId = 0 Then
                Dim type As CreditCardTypes = CreditCardTypes.GetList(company).Find(Function(t) String.Equals(t.CardTypeName, cardType, StringComparison.OrdinalIgnoreCase))
                If type Is Nothing Then Return New ResponseArguments(Title, Constants.ResponseCodes.InvalidValue, "The company takes no " & cardType & " cards.", False)
                If Not Regex.IsMatch(number, "^[0-9]{12,19}$") OrElse Not LuhnValid(number) OrElse Not Regex.IsMatch(number, type.NumberPattern) Then
                    Return New ResponseArguments(Title, Constants.ResponseCodes.InvalidValue, "The number is not a valid " & type.CardTypeName & " card number.", False)
                End If
                cardType = type.CardTypeName
                encrypted = Utility.Utility.Encrypt(number)
            End If
            Dim lastFour As String = If(number.Length >= 4, number.Substring(number.Length - 4), String.Empty)

            Dim found As Boolean = True
            Try
                DBCore.General.InTransaction(
                    Sub(cmd)
                        If CardId = 0 Then
                            CardId = DBCore.Billing.InsertCreditCard(cmd, Card.CustomerId, company, cardType, Card.CardHolderName.Trim(), lastFour, encrypted,
                                                                     Card.ExpiryMonth, Card.ExpiryYear, Card.IsDefault, General.ToInt(EmployeeId), IPAddress)
                        Else
                            found = DBCore.Billing.UpdateCreditCard(cmd, CardId, company, Card.CustomerId, cardType, Card.CardHolderName.Trim(), lastFour, encrypted,
                                                                    Card.ExpiryMonth, Card.ExpiryYear, Card.IsDefault)
                            ' Throwing rolls back the default card it cleared.
                            If Not found Then Throw New DataException("No record found: card " & CardId & ".")
                        End If
                    End Sub)
            Catch ex As Exception
                If Not found Then Return New ResponseArguments(Title, Constants.ResponseCodes.Record_Not_Found, "Card " & CardId & " is not a card of the customer.", False)
                Return New ResponseArguments(Title, Constants.ResponseCodes.OperationFailed, "The card was not saved: " & ex.Message, False)
            End Try
            Return New ResponseArguments(Title, Constants.ResponseCodes.Success, "Card " & CardId & " saved.", True, CStr(CardId))
        End Function

        ''' <summary>
        ''' The card number's check digit is right (the Luhn check).
        ''' </summary>
        Private Shared Function LuhnValid(ByVal Number As String) As Boolean
            Dim sum As Integer = 0
            Dim doubleIt As Boolean = False
            For i As Integer = Number.Length - 1 To 0 Step -1
                Dim digit As Integer = AscW(Number(i)) - AscW("0"c)
                If doubleIt Then
                    digit *= 2
                    If digit > 9 Then digit -= 9
                End If
                sum += digit
                doubleIt = Not doubleIt
            Next
            Return sum Mod 10 = 0
        End Function
#End Region

    End Class

End Namespace
