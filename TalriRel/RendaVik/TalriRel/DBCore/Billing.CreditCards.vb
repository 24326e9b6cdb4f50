Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Stored payment cards (HB_tblCreditCards) as the API saves and lists them, and the card types
    ''' (HB_tblCreditCardTypes).
    ''' </summary>
    Partial Public Class Billing

#Region "Card types"

        ''' <summary>
        ''' The active card types of a company (its own and everyone's): CardTypeId, CardTypeName, NumberPattern,
        ''' by name.
        ''' </summary>
        Public Shared Function GetCreditCardTypes(ByVal CompanyId As Object) As DataTable
            Return General.FillTable(Nothing, "CardTypes",
                "SELECT CardTypeId, CardTypeName, NumberPattern FROM HB_tblCreditCardTypes WHERE IsActive = 1 AND (CompanyId = 0 OR CompanyId = @CompanyId) " &
                "ORDER BY CardTypeName",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "Cards"

        ''' <summary>
        ''' Stores a new card of a customer and returns its CardId; with IsDefault the customer's other cards are
        ''' no longer the default. The number is kept encrypted (its last four digits in clear).
        ''' </summary>
        Public Shared Function InsertCreditCard(ByVal Cmd As SqlCommand, ByVal CustomerId As Integer, ByVal CompanyId As Integer, ByVal CardType As String,
                                                ByVal CardHolderName As String, ByVal LastFourDigits As String, ByVal EncryptedCardNumber As String,
                                                ByVal ExpiryMonth As Integer, ByVal ExpiryYear As Integer, ByVal IsDefault As Boolean,
                                                ByVal EmployeeId As Integer, ByVal IPAddress As String) As Integer
            If IsDefault Then ClearDefaultCard(Cmd, CustomerId)
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblCreditCards (CustomerId, CompanyId, CardType, CardHolderName, CardNumber, EncryptedCardNumber, ExpiryMonth, ExpiryYear, " &
                "IsDefault, IsEnabled, CreatedByEmployeeId, CreatedFromIP, CreatedDate, UpdatedDate) " &
                "VALUES (@CustomerId, @CompanyId, @CardType, @CardHolderName, @CardNumber, @EncryptedCardNumber, @ExpiryMonth, @ExpiryYear, " &
                "@IsDefault, 1, @EmployeeId, @IPAddress, GETDATE(), GETDATE())",
                General.Param("@CustomerId", CustomerId),
                General.Param("@CompanyId", CompanyId),
                General.Param("@CardType", If(CardType, String.Empty)),
                General.Param("@CardHolderName", If(CardHolderName, String.Empty)),
                General.Param("@CardNumber", If(LastFourDigits, String.Empty)),
                General.Param("@EncryptedCardNumber", If(EncryptedCardNumber, String.Empty)),
                General.Param("@ExpiryMonth", ExpiryMonth),
                General.Param("@ExpiryYear", ExpiryYear),
                General.Param("@IsDefault", IsDefault),
                General.Param("@EmployeeId", EmployeeId),
                General.Param("@IPAddress", If(IPAddress, String.Empty)))
        End Function

        ''' <summary>
        ''' Changes a stored card of the company's customer: its holder, expiry, default flag and, when a new
        ''' number is given (EncryptedCardNumber not empty), its number and type. Returns False when the company
        ''' has no such card.
        ''' </summary>
        Public Shared Function UpdateCreditCard(ByVal Cmd As SqlCommand, ByVal CardId As Integer, ByVal CompanyId As Integer, ByVal CustomerId As Integer,
                                                ByVal CardType As String, ByVal CardHolderName As String, ByVal LastFourDigits As String,
                                                ByVal EncryptedCardNumber As String, ByVal ExpiryMonth As Integer, ByVal ExpiryYear As Integer,
                                                ByVal IsDefault As Boolean) As Boolean
            If IsDefault Then ClearDefaultCard(Cmd, CustomerId)
            Return General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblCreditCards SET CardHolderName = @CardHolderName, ExpiryMonth = @ExpiryMonth, ExpiryYear = @ExpiryYear, IsDefault = @IsDefault, " &
                "CardType = CASE WHEN @EncryptedCardNumber = N'' THEN CardType ELSE @CardType END, " &
                "CardNumber = CASE WHEN @EncryptedCardNumber = N'' THEN CardNumber ELSE @CardNumber END, " &
                "EncryptedCardNumber = CASE WHEN @EncryptedCardNumber = N'' THEN EncryptedCardNumber ELSE @EncryptedCardNumber END, UpdatedDate = GETDATE() " &
                "WHERE CardId = @CardId AND CompanyId = @CompanyId AND CustomerId = @CustomerId",
                General.Param("@CardHolderName", If(CardHolderName, String.Empty)),
                General.Param("@ExpiryMonth", ExpiryMonth),
                General.Param("@ExpiryYear", ExpiryYear),
                General.Param("@IsDefault", IsDefault),
                General.Param("@EncryptedCardNumber", If(EncryptedCardNumber, String.Empty)),
                General.Param("@CardType", If(CardType, String.Empty)),
                General.Param("@CardNumber", If(LastFourDigits, String.Empty)),
                General.Param("@CardId", CardId),
                General.Param("@CompanyId", CompanyId),
                General.Param("@CustomerId", CustomerId)) > 0
        End Function

        Private Shared Sub ClearDefaultCard(ByVal Cmd As SqlCommand, ByVal CustomerId As Integer)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblCreditCards SET IsDefault = 0 WHERE CustomerId = @CustomerId AND IsDefault = 1",
                General.Param("@CustomerId", CustomerId))
        End Sub

        ''' <summary>
        ''' The stored cards of the company's customers, narrowed by customer (0: any), card type (empty: any), part
        ''' of the holder's name and, unless IncludeDisabled, to enabled cards; newest first: CardId, CustomerId,
        ''' CardType, CardHolderName, CardNumber (last four digits), ExpiryMonth, ExpiryYear, IsDefault, IsEnabled,
        ''' CreatedDate.
        ''' </summary>
        Public Shared Function GetCreditCards(ByVal CompanyId As Object, ByVal CustomerId As Integer, ByVal CardType As String, ByVal CardHolderName As String,
                                              ByVal IncludeDisabled As Boolean) As DataTable
            Return General.FillTable(Nothing, "CreditCards",
                "SELECT CardId, CustomerId, CardType, CardHolderName, CardNumber, ExpiryMonth, ExpiryYear, IsDefault, IsEnabled, CreatedDate " &
                "FROM HB_tblCreditCards WHERE CompanyId = @CompanyId AND (@CustomerId = 0 OR CustomerId = @CustomerId) " &
                "AND (@CardType = N'' OR CardType = @CardType) AND (@HolderName = N'' OR CardHolderName LIKE @HolderLike) " &
                "AND (@IncludeDisabled = 1 OR IsEnabled = 1) ORDER BY CardId DESC",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", CustomerId),
                General.Param("@CardType", If(CardType, String.Empty).Trim()),
                General.Param("@HolderName", If(CardHolderName, String.Empty).Trim()),
                General.Param("@HolderLike", "%" & If(CardHolderName, String.Empty).Trim() & "%"),
                General.Param("@IncludeDisabled", If(IncludeDisabled, 1, 0)))
        End Function

#End Region

    End Class

End Namespace
