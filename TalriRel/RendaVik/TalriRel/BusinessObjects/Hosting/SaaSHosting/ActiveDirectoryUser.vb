Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' A directory user of a hosted organisation, as the hosted-user web methods list, add, change,
    ''' enable, disable, unlock and remove them. The user is kept by the hosted domain's directory
    ''' (RemoteServer.ActiveDirectory.HostedDirectory, an "aduser" at its LDAP path); the panel records it in
    ''' HB_tblADUsers. UserId is its ADUserId.
    ''' </summary>
    <Serializable()>
    Public Class ActiveDirectoryUser

#Region "Properties"

        Public Property UserId As Integer
        Public Property HostedOrgId As Integer
        Public Property CustomerId As Integer
        Public Property UserDisplayName As String = String.Empty
        Public Property UserPrincipalName As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        ''' <summary>Where the user's notices go (e.g. PST download links).</summary>
        Public Property AlternateEmail As String = String.Empty
        ''' <summary>The account type (HB_tblADUserAccountTypes: 1 standard, 2 privileged, 3 service account).</summary>
        Public Property AccountTypeId As Integer = 1
        ''' <summary>The password to set (adding, changing the password); never read back.</summary>
        Public Property Password As String = String.Empty
        Public Property Enabled As Boolean = True
        Public Property Locked As Boolean
        Public Property OrganizationName As String = String.Empty
        Public Property CreatedDate As Date

#End Region

#Region "Lists"

        ''' <summary>
        ''' The directory users of the company's customers matching the filters, by display name (each text
        ''' filter matches part of the value; blank: any; CustomerId above 0 narrows to one customer).
        ''' </summary>
        Public Shared Function GetUsersList(ByVal OrgName As String, ByVal CustomerId As Integer, ByVal CompanyId As Object, ByVal CustomerName As String,
                                            ByVal CustomerCompanyName As String, ByVal DomainName As String, ByVal DisplayName As String, ByVal UPName As String) As List(Of ActiveDirectoryUser)
            Return ToList(DBCore.ActiveDirectory.SearchADUsers(OrgName, CustomerId, DBCore.General.ToInt(CompanyId), CustomerName, CustomerCompanyName, DomainName, DisplayName, UPName))
        End Function

        ''' <summary>
        ''' The directory users of a customer, by display name; OrganizationId (a HostedOrgId) and
        ''' ServiceTypeId (the package type of the user's organisation) narrow the list when above 0.
        ''' </summary>
        Public Shared Function GetUsersList(ByVal CustomerId As Integer, ByVal OrganizationId As Integer, ByVal ServiceTypeId As Integer) As List(Of ActiveDirectoryUser)
            Return ToList(DBCore.ActiveDirectory.GetADUsers(CustomerId, OrganizationId, ServiceTypeId))
        End Function

        Private Shared Function ToList(ByVal Table As DataTable) As List(Of ActiveDirectoryUser)
            Dim result As New List(Of ActiveDirectoryUser)
            For Each row As DataRow In Table.Rows
                result.Add(New ActiveDirectoryUser With {
                    .UserId = CInt(row("ADUserId")), .HostedOrgId = CInt(row("HostedOrgId")), .CustomerId = CInt(row("CustomerId")),
                    .UserDisplayName = row("DisplayName").ToString(), .UserPrincipalName = row("UPName").ToString(),
                    .FirstName = row("FirstName").ToString(), .LastName = row("LastName").ToString(), .AlternateEmail = row("AlternateEmail").ToString(),
                    .AccountTypeId = CInt(row("AccountTypeId")), .Enabled = CBool(row("Enabled")), .Locked = CBool(row("Locked")),
                    .OrganizationName = row("OrganizationName").ToString(), .CreatedDate = CDate(row("CreatedDate"))})
            Next
            Return result
        End Function

#End Region

#Region "Changes"

        ''' <summary>
        ''' Adds a directory user to a hosted organisation (ADUser.HostedOrgId): its logon name
        ''' (UserPrincipalName, on the organisation's UPN suffix or an accepted domain of its Exchange
        ''' organisations, used by no other user), display name and password (meeting the organisation's
        ''' policy and the account type's). AssociatedKey is the new ADUserId.
        ''' </summary>
        Public Shared Function AddUser(ByVal ADUser As ActiveDirectoryUser) As ResponseArguments
            Const Title As String = "Add AD user"
            If ADUser Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The user is missing.", False)
            Dim unit As OrganizationalUnitDetail = OrganizationalUnitDetail.Read(ADUser.HostedOrgId)
            If unit Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, "There is no hosted organization " & ADUser.HostedOrgId & ".", False)
            Dim upn As String = If(ADUser.UserPrincipalName, String.Empty).Trim().ToLowerInvariant()
            Dim m As Match = Regex.Match(upn, "^([a-z0-9!#$%&'*+/=?^_`{|}~.-]+)@([a-z0-9-]+(\.[a-z0-9-]+)+)$")
            If Not m.Success Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, """" & ADUser.UserPrincipalName & """ is not a valid user principal name.", False)
            If Not UPNSuffixesOf(unit).Contains(m.Groups(2).Value, StringComparer.OrdinalIgnoreCase) Then
                Return New ResponseArguments(Title, ResponseCodes.InvalidInput, "The domain " & m.Groups(2).Value & " is not a logon domain of the organization " & unit.OrganizationName & ".", False)
            End If
            If DBCore.ActiveDirectory.GetADUserIdByUPN(Nothing, upn) > 0 Then Return New ResponseArguments(Title, ResponseCodes.DuplicateEntry, "A user " & upn & " exists already.", False)
            Dim displayName As String = If(ADUser.UserDisplayName, String.Empty).Trim()
            If displayName.Length = 0 Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The display name is missing.", False)
            Dim problem As String = PasswordProblem(unit.OrganizationId, ADUser.AccountTypeId, ADUser.Password)
            If problem.Length > 0 Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, problem, False)

            Dim samAccountName As String = m.Groups(1).Value
            Dim path As String = ServiceMangement.ExchangeManagement.ChildLDAPURL(unit.OULDAPURL, "CN=" & ServiceMangement.ExchangeManagement.EscapeRDN(samAccountName))
            If DBCore.ActiveDirectory.IsLDAPPathInUse(unit.ADDomainId, path) Then
                Return New ResponseArguments(Title, ResponseCodes.DuplicateEntry, "The organization " & unit.OrganizationName & " has a user " & samAccountName & " already.", False)
            End If
            Directory(unit.ADDomainId).SaveUser(path, New JObject(
                New JProperty("upn", upn), New JProperty("samAccountName", samAccountName), New JProperty("displayName", displayName),
                New JProperty("firstName", If(ADUser.FirstName, String.Empty)), New JProperty("lastName", If(ADUser.LastName, String.Empty)),
                New JProperty("enabled", True), New JProperty("lockedOut", False), New JProperty("mustChangePassword", False)), ADUser.Password)
            Dim id As Integer = DBCore.ActiveDirectory.InsertADUser(Nothing, unit.ADDomainId, unit.OrganizationId, unit.CustomerId, path, upn, displayName,
                                                                    ADUser.FirstName, ADUser.LastName, ADUser.AlternateEmail, ADUser.AccountTypeId)
            Return New ResponseArguments(Title, ResponseCodes.Success, "User " & upn & " added successfully.", True, CStr(id))
        End Function

        ''' <summary>
        ''' Changes a directory user's (ADUser.UserId) display name, first and last name, alternate e-mail
        ''' address and account type.
        ''' </summary>
        Public Shared Function UpdateUser(ByVal ADUser As ActiveDirectoryUser) As ResponseArguments
            Const Title As String = "Update AD user"
            If ADUser Is Nothing OrElse String.IsNullOrWhiteSpace(ADUser.UserDisplayName) Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The display name is missing.", False)
            Return OnUser(Title, ADUser.UserId,
                Function(row)
                    Directory(CInt(row("ADDomainId"))).SaveUser(row("UserLDAPURL").ToString(), New JObject(
                        New JProperty("displayName", ADUser.UserDisplayName.Trim()), New JProperty("firstName", If(ADUser.FirstName, String.Empty)),
                        New JProperty("lastName", If(ADUser.LastName, String.Empty))), Nothing)
                    DBCore.ActiveDirectory.UpdateADUser(Nothing, ADUser.UserId, ADUser.UserDisplayName.Trim(), ADUser.FirstName, ADUser.LastName, ADUser.AlternateEmail,
                                                        If(ADUser.AccountTypeId > 0, ADUser.AccountTypeId, CInt(row("AccountTypeId"))))
                    Return "User " & row("UPName").ToString() & " updated successfully."
                End Function)
        End Function

        ''' <summary>
        ''' Sets a directory user's (ADUser.UserId) password to ADUser.Password, which must meet the
        ''' organisation's policy and the account type's; the user is unlocked and need not change it at
        ''' next logon.
        ''' </summary>
        Public Shared Function ChangePassword(ByVal ADUser As ActiveDirectoryUser) As ResponseArguments
            Const Title As String = "Change AD user password"
            If ADUser Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The user is missing.", False)
            Return OnUser(Title, ADUser.UserId,
                Function(row)
                    Dim problem As String = PasswordProblem(CInt(row("HostedOrgId")), CInt(row("AccountTypeId")), ADUser.Password)
                    If problem.Length > 0 Then Throw New ArgumentException(problem)
                    Directory(CInt(row("ADDomainId"))).SaveUser(row("UserLDAPURL").ToString(), New JObject(
                        New JProperty("mustChangePassword", False), New JProperty("lockedOut", False)), ADUser.Password)
                    DBCore.ActiveDirectory.SetADUserState(Nothing, ADUser.UserId, Nothing, False, True)
                    Return "Password of " & row("UPName").ToString() & " changed successfully."
                End Function)
        End Function

        ''' <summary>
        ''' Removes a directory user that has no mailbox (remove the mailbox first).
        ''' </summary>
        Public Shared Function RemoveUser(ByVal ADUserId As Integer) As ResponseArguments
            Const Title As String = "Remove AD user"
            Return OnUser(Title, ADUserId,
                Function(row)
                    If DBCore.Exchange2007.HMC40.CountMailboxesOfADUser(Nothing, ADUserId) > 0 Then
                        Throw New InvalidOperationException("The user " & row("UPName").ToString() & " has a mailbox: remove the mailbox first.")
                    End If
                    Directory(CInt(row("ADDomainId"))).RemoveUser(row("UserLDAPURL").ToString())
                    DBCore.ActiveDirectory.DeleteADUser(Nothing, ADUserId)
                    Return "User " & row("UPName").ToString() & " removed successfully."
                End Function)
        End Function

        ''' <summary>
        ''' Disables (Disable True) or enables a directory user's account.
        ''' </summary>
        Public Shared Function EnableDisableUser(ByVal ADUserId As Integer, ByVal Disable As Boolean) As ResponseArguments
            Return OnUser(If(Disable, "Disable AD user", "Enable AD user"), ADUserId,
                Function(row)
                    Directory(CInt(row("ADDomainId"))).SaveUser(row("UserLDAPURL").ToString(), New JObject(New JProperty("enabled", Not Disable)), Nothing)
                    DBCore.ActiveDirectory.SetADUserState(Nothing, ADUserId, Not Disable, Nothing, False)
                    Return "User " & row("UPName").ToString() & If(Disable, " disabled", " enabled") & " successfully."
                End Function)
        End Function

        ''' <summary>
        ''' Unlocks a directory user locked out after failed logons.
        ''' </summary>
        Public Shared Function UnlockUser(ByVal ADUserId As Integer) As ResponseArguments
            Return OnUser("Unlock AD user", ADUserId,
                Function(row)
                    Directory(CInt(row("ADDomainId"))).SaveUser(row("UserLDAPURL").ToString(), New JObject(New JProperty("lockedOut", False)), Nothing)
                    DBCore.ActiveDirectory.SetADUserState(Nothing, ADUserId, Nothing, False, False)
                    Return "User " & row("UPName").ToString() & " unlocked successfully."
                End Function)
        End Function

        ''' <summary>
        ''' Runs a change of a recorded directory user (its HB_tblADUsers row): the message of a change that
        ''' succeeds, a refusal for an unknown user or a change the directory or the rules refuse.
        ''' </summary>
        Private Shared Function OnUser(ByVal Title As String, ByVal ADUserId As Integer, ByVal Work As Func(Of DataRow, String)) As ResponseArguments
            Dim table As New DataTable()
            Using dr As SqlDataReader = DBCore.ActiveDirectory.GetADUser(ADUserId)
                table.Load(dr)
            End Using
            If table.Rows.Count = 0 Then Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "There is no user " & ADUserId & ".", False)
            Try
                Return New ResponseArguments(Title, ResponseCodes.Success, Work(table.Rows(0)), True)
            Catch ex As RemoteServer.RemoteServerException
                Return New ResponseArguments(Title, ResponseCodes.OperationFailed, ex.Message, False)
            Catch ex As ArgumentException
                Return New ResponseArguments(Title, ResponseCodes.InvalidInput, ex.Message, False)
            Catch ex As InvalidOperationException
                Return New ResponseArguments(Title, ResponseCodes.OperationNotAllowed, ex.Message, False)
            End Try
        End Function

#End Region

#Region "Rules"

        ''' <summary>
        ''' The directory of a hosted domain.
        ''' </summary>
        Private Shared Function Directory(ByVal ADDomainId As Integer) As RemoteServer.ActiveDirectory.HostedDirectory
            Return New RemoteServer.ActiveDirectory.HostedDirectory(New DBCore.Exchange2007.Standalone.ADDomain(CStr(ADDomainId)))
        End Function

        ''' <summary>
        ''' The logon domains of a hosted organisation's users: its UPN suffix and the accepted domains of its
        ''' Exchange organisations.
        ''' </summary>
        Private Shared Function UPNSuffixesOf(ByVal Unit As OrganizationalUnitDetail) As List(Of String)
            Dim result As New List(Of String) From {Unit.UPNSuffix}
            result.AddRange(DBCore.ActiveDirectory.GetHostedOrgAcceptedDomains(Unit.OrganizationId))
            Return result
        End Function

        ''' <summary>
        ''' Why a password may not be given to a user of an account type in a hosted organisation, or an empty
        ''' string when it may: it must be as long as the longer of the organisation's policy
        ''' (HB_tblADPasswordPolicies, when it has one) and the account type's minimum, and, when either
        ''' requires it, hold three of upper-case letters, lower-case letters, digits and other characters.
        ''' </summary>
        Friend Shared Function PasswordProblem(ByVal HostedOrgId As Integer, ByVal AccountTypeId As Integer, ByVal Password As String) As String
            If String.IsNullOrEmpty(Password) Then Return "The password is missing."
            Dim minimum As Integer = 0, complex As Boolean = False
            Using accountType As SqlDataReader = DBCore.ActiveDirectory.GetUserAccountType(AccountTypeId)
                If accountType.Read() Then
                    minimum = CInt(accountType("PasswordLength"))
                    complex = CBool(accountType("PasswordMustMeetComplexity"))
                End If
            End Using
            Try
                Using policy As SqlDataReader = DBCore.ActiveDirectory.GetADPasswordPolicy(Nothing, Nothing, HostedOrgId)
                    policy.Read()
                    minimum = Math.Max(minimum, CInt(policy("MinPasswordLength")))
                    complex = complex OrElse CBool(policy("PasswordMustMeetComplexityRequirements"))
                End Using
            Catch ex As DataException When ex.Message.Contains("No record found")
            End Try
            If Password.Length < minimum Then Return "The password must have at least " & minimum & " characters."
            If complex Then
                Dim kinds As Integer = {"[A-Z]", "[a-z]", "[0-9]", "[^A-Za-z0-9]"}.Count(Function(p) Regex.IsMatch(Password, p))
                If kinds < 3 Then Return "The password must hold three of: upper-case letters, lower-case letters, digits and other characters."
            End If
            Return String.Empty
        End Function

#End Region

    End Class

End Namespace
