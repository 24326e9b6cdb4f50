Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DataModels.OCS

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A customer's phone group: the telephone numbers, taken from the provider's pool, that the customer's
    ''' Skype for Business users get their lines from. A customer has at most one. The Shared members keep
    ''' the groups, their numbers and the provider's pool (DBCore.OCS); the web methods check that a group
    ''' belongs to the caller's company before changing it.
    ''' </summary>
    <Serializable()>
    Public Class PhoneGroup

#Region "Properties"

        ''' <summary>
        ''' The group's id (set when it is added).
        ''' </summary>
        Public Property PhoneGroupId As Integer

        ''' <summary>
        ''' The company whose customer has the group (set from the caller when the group is added).
        ''' </summary>
        Public Property CompanyId As Integer

        ''' <summary>
        ''' The customer (of CompanyId) whose users get their lines from the group.
        ''' </summary>
        Public Property CustomerId As Integer

        ''' <summary>
        ''' The group's name.
        ''' </summary>
        Public Property PhoneGroupName As String = String.Empty

        ''' <summary>
        ''' A note on the group.
        ''' </summary>
        Public Property Description As String = String.Empty

        ''' <summary>
        ''' The numbers the group has (read only).
        ''' </summary>
        Public Property NumberCount As Integer

#End Region

#Region "Phone groups"

        ''' <summary>
        ''' Adds a phone group for a customer of the company and sets the group's PhoneGroupId and CompanyId. The
        ''' group needs a name; a customer of another company, or one that has a group already, is refused.
        ''' </summary>
        Public Shared Sub AddPhoneGroup(ByVal Group As PhoneGroup, ByVal CompanyId As Object)
            If Group Is Nothing Then Throw New ArgumentNullException("PhoneGroup", "No phone group was given.")
            If String.IsNullOrWhiteSpace(Group.PhoneGroupName) Then Throw New ArgumentNullException("PhoneGroupName", "The phone group has no name.")
            Dim company As Integer = DBCore.General.ToInt(CompanyId)
            Using customer As SqlDataReader = DBCore.Clients.GetCustomer(Group.CustomerId, company)
                If Not customer.HasRows Then Throw New ArgumentException("Customer " & Group.CustomerId & " is not a customer of company " & company & ".", "CustomerId")
            End Using
            If GetPhoneGroup(company, Group.CustomerId) IsNot Nothing Then
                Throw New ArgumentException("Customer " & Group.CustomerId & " has a phone group already.", "CustomerId")
            End If
            Group.PhoneGroupId = DBCore.OCS.InsertPhoneGroup(Nothing, company, Group.CustomerId, Group.PhoneGroupName.Trim(), If(Group.Description, String.Empty).Trim())
            Group.CompanyId = company
        End Sub

        ''' <summary>
        ''' The phone group with the given id; an unknown id throws ArgumentException.
        ''' </summary>
        Public Shared Function GetPhoneGroupByGroupId(ByVal PhoneGroupId As Integer) As PhoneGroup
            Dim groups As List(Of PhoneGroup) = ReadGroups(DBCore.OCS.GetPhoneGroup(Nothing, PhoneGroupId))
            If groups.Count = 0 Then Throw New ArgumentException("Phone group " & PhoneGroupId & " does not exist.", "PhoneGroupId")
            Return groups(0)
        End Function

        ''' <summary>
        ''' The phone groups of the company's customers.
        ''' </summary>
        Public Shared Function GetPhoneGroups(ByVal CompanyId As Object) As List(Of PhoneGroup)
            Return ReadGroups(DBCore.OCS.GetPhoneGroups(Nothing, CompanyId, 0))
        End Function

        ''' <summary>
        ''' The phone group of a customer of the company, or Nothing when it has none.
        ''' </summary>
        Public Shared Function GetPhoneGroup(ByVal CompanyId As Object, ByVal CustomerId As Integer) As PhoneGroup
            If CustomerId < 1 Then Throw New ArgumentOutOfRangeException("CustomerId", "The customer id must be above 0.")
            Return ReadGroups(DBCore.OCS.GetPhoneGroups(Nothing, CompanyId, CustomerId)).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Removes a phone group; its numbers go back to the provider's pool. A group one of whose numbers is a
        ''' user's line is refused (InvalidOperationException).
        ''' </summary>
        Public Shared Sub DeletePhoneGroup(ByVal PhoneGroupId As Integer)
            GetPhoneGroupByGroupId(PhoneGroupId)
            Dim inUse As OCSPhoneNumber = GetPhoneNumbers(PhoneGroupId).FirstOrDefault(Function(n) n.LyncUserId > 0)
            If inUse IsNot Nothing Then
                Throw New InvalidOperationException("The number " & inUse.PhoneNumber & " of phone group " & PhoneGroupId & " is the line of a Skype4B user; remove it from the user first.")
            End If
            DBCore.OCS.DeletePhoneGroup(Nothing, PhoneGroupId)
        End Sub

        Private Shared Function ReadGroups(ByVal Reader As SqlDataReader) As List(Of PhoneGroup)
            Return DBCore.General.ReadList(Reader, Function(row) New PhoneGroup With {
                .PhoneGroupId = CInt(row("PhoneGroupId")),
                .CompanyId = CInt(row("CompanyId")),
                .CustomerId = CInt(row("CustomerId")),
                .PhoneGroupName = DBCore.General.ToText(row("GroupName")),
                .Description = DBCore.General.ToText(row("Description")),
                .NumberCount = DBCore.General.ToInt(row("NumberCount"))})
        End Function

#End Region

#Region "Numbers of a group"

        ''' <summary>
        ''' The numbers of a phone group.
        ''' </summary>
        Public Shared Function GetPhoneNumbers(ByVal PhoneGroupId As Integer) As List(Of OCSPhoneNumber)
            Return ReadNumbers(DBCore.OCS.GetPhoneGroupNumbers(Nothing, PhoneGroupId, False))
        End Function

        ''' <summary>
        ''' Gives numbers of the provider's pool to a phone group, all or none: a number that is not in the pool,
        ''' or that another group has, is refused (ArgumentException). Numbers the group has already are left as
        ''' they are.
        ''' </summary>
        Public Shared Sub AddPhoneNumbers(ByVal PhoneGroupId As Integer, ByVal PhoneNumbers As List(Of OCSPhoneNumber))
            GetPhoneGroupByGroupId(PhoneGroupId)
            Dim known As List(Of OCSPhoneNumber) = FindNumbers(PhoneNumbers)
            For Each number As OCSPhoneNumber In known
                If number.PhoneGroupId <> 0 AndAlso number.PhoneGroupId <> PhoneGroupId Then
                    Throw New ArgumentException("The number " & number.PhoneNumber & " is assigned to another phone group already.", "PhoneNumbers")
                End If
            Next
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each number As OCSPhoneNumber In known.Where(Function(n) n.PhoneGroupId = 0)
                        DBCore.OCS.SetPhoneNumberGroup(cmd, number.PhoneNumberId, PhoneGroupId)
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' Takes numbers from a phone group back to the provider's pool, all or none: a number the group does not
        ''' have is refused (ArgumentException), one that is a user's line too (InvalidOperationException).
        ''' </summary>
        Public Shared Sub DeletePhoneNumbers(ByVal PhoneGroupId As Integer, ByVal NumbersToDelete As List(Of OCSPhoneNumber))
            Dim known As List(Of OCSPhoneNumber) = FindNumbers(NumbersToDelete)
            For Each number As OCSPhoneNumber In known
                If number.PhoneGroupId <> PhoneGroupId Then
                    Throw New ArgumentException("Phone group " & PhoneGroupId & " does not have the number " & number.PhoneNumber & ".", "NumbersToDelete")
                End If
                If number.LyncUserId > 0 Then
                    Throw New InvalidOperationException("The number " & number.PhoneNumber & " is the line of a Skype4B user; remove it from the user first.")
                End If
            Next
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each number As OCSPhoneNumber In known
                        DBCore.OCS.SetPhoneNumberGroup(cmd, number.PhoneNumberId, 0)
                    Next
                End Sub)
        End Sub

#End Region

#Region "Provider's pool"

        ''' <summary>
        ''' Adds numbers to the provider's pool, all or none. Each needs a valid number (4 to 15 digits, an
        ''' optional leading "+") and a known country; a number known already is refused (ArgumentException).
        ''' </summary>
        Public Shared Sub AddPhoneNumbersToAvailablePool(ByVal PhoneNumbers As List(Of OCSPhoneNumber))
            If PhoneNumbers Is Nothing OrElse PhoneNumbers.Count = 0 Then Throw New ArgumentNullException("PhoneNumbers", "No phone numbers were given.")
            Dim seen As New HashSet(Of String)
            For Each number As OCSPhoneNumber In PhoneNumbers
                If number Is Nothing Then Throw New ArgumentNullException("PhoneNumbers", "A phone number of the list is empty.")
                number.PhoneNumber = NormalizeNumber(number.PhoneNumber)
                If Not seen.Add(number.PhoneNumber) OrElse FindNumber(Nothing, number.PhoneNumber) IsNot Nothing Then
                    Throw New ArgumentException("The number " & number.PhoneNumber & " exists already.", "PhoneNumbers")
                End If
                Using country As SqlDataReader = DBCore.OCS.GetCountryInformation(number.CountryId)
                    If Not country.HasRows Then Throw New ArgumentOutOfRangeException("CountryId", "The number " & number.PhoneNumber & " has no known country (" & number.CountryId & ").")
                End Using
            Next
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each number As OCSPhoneNumber In PhoneNumbers
                        DBCore.OCS.InsertPhoneNumber(cmd, number.PhoneNumber, number.CountryId, If(number.Area, String.Empty).Trim(), If(number.NumberType, String.Empty).Trim())
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' Removes numbers of the provider's pool, all or none: an unknown number is refused (ArgumentException),
        ''' one a phone group has too (InvalidOperationException).
        ''' </summary>
        Public Shared Sub DeletePhoneNumbersFromAvailablePool(ByVal NumbersToDelete As List(Of OCSPhoneNumber))
            Dim known As List(Of OCSPhoneNumber) = FindNumbers(NumbersToDelete)
            Dim assigned As OCSPhoneNumber = known.FirstOrDefault(Function(n) n.PhoneGroupId <> 0)
            If assigned IsNot Nothing Then
                Throw New InvalidOperationException("The number " & assigned.PhoneNumber & " is assigned to phone group " & assigned.PhoneGroupId & "; take it back from the group first.")
            End If
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each number As OCSPhoneNumber In known
                        DBCore.OCS.DeletePhoneNumber(cmd, number.PhoneNumberId)
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' The numbers of the provider's pool of a country (0: any), an area and a number type (blank: any).
        ''' </summary>
        Public Shared Function GetFreePhoneNumbersFromProviderPool(ByVal CountryId As Integer, ByVal Area As String, ByVal NumberType As String) As List(Of OCSPhoneNumber)
            Return ReadNumbers(DBCore.OCS.GetFreePhoneNumbers(CountryId, Area, NumberType))
        End Function

#End Region

#Region "Numbers"

        ''' <summary>
        ''' A number as it is stored: the caller's text without spaces, dashes, dots and brackets; it must be 4 to
        ''' 15 digits with an optional leading "+" (ArgumentException otherwise).
        ''' </summary>
        Friend Shared Function NormalizeNumber(ByVal PhoneNumber As String) As String
            Dim text As String = Regex.Replace(If(PhoneNumber, String.Empty), "[\s\-\.\(\)]", String.Empty)
            If Not Regex.IsMatch(text, "^\+?[0-9]{4,15}$") Then
                Throw New ArgumentException("""" & PhoneNumber & """ is not a phone number.", "PhoneNumber")
            End If
            Return text
        End Function

        ''' <summary>
        ''' The stored number with the caller's text, or Nothing.
        ''' </summary>
        Friend Shared Function FindNumber(ByVal Cmd As SqlCommand, ByVal PhoneNumber As String) As OCSPhoneNumber
            Return ReadNumbers(DBCore.OCS.GetPhoneNumber(Cmd, NormalizeNumber(PhoneNumber))).FirstOrDefault()
        End Function

        ''' <summary>
        ''' The stored numbers of a caller's list; an empty list, or a number that is not known, is refused.
        ''' </summary>
        Private Shared Function FindNumbers(ByVal PhoneNumbers As List(Of OCSPhoneNumber)) As List(Of OCSPhoneNumber)
            If PhoneNumbers Is Nothing OrElse PhoneNumbers.Count = 0 Then Throw New ArgumentNullException("PhoneNumbers", "No phone numbers were given.")
            Dim known As New List(Of OCSPhoneNumber)
            For Each number As OCSPhoneNumber In PhoneNumbers
                If number Is Nothing Then Throw New ArgumentNullException("PhoneNumbers", "A phone number of the list is empty.")
                Dim stored As OCSPhoneNumber = FindNumber(Nothing, number.PhoneNumber)
                If stored Is Nothing Then Throw New ArgumentException("The number " & number.PhoneNumber & " is not in the provider's pool.", "PhoneNumbers")
                If Not known.Any(Function(n) n.PhoneNumberId = stored.PhoneNumberId) Then known.Add(stored)
            Next
            Return known
        End Function

        Friend Shared Function ReadNumbers(ByVal Reader As SqlDataReader) As List(Of OCSPhoneNumber)
            Return DBCore.General.ReadList(Reader, Function(row) New OCSPhoneNumber With {
                .PhoneNumberId = CInt(row("PhoneNumberId")),
                .PhoneNumber = DBCore.General.ToText(row("PhoneNumber")),
                .CountryId = DBCore.General.ToInt(row("CountryId")),
                .Area = DBCore.General.ToText(row("Area")),
                .NumberType = DBCore.General.ToText(row("NumberType")),
                .PhoneGroupId = DBCore.General.ToInt(row("PhoneGroupId")),
                .LyncUserId = DBCore.General.ToInt(row("LyncUserId"))})
        End Function

#End Region

    End Class

End Namespace
