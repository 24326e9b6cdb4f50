Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.RemoteServer.ActiveDirectory

    ''' <summary>
    ''' The directory of a hosted Active Directory domain, commanded through its agent (RemoteServerClient):
    ''' the users and groups the panel writes there, and the check of a user's password (a bind).
    ''' </summary>
    ''' <remarks>
    ''' On the agent a user is an "aduser" object whose id is its LDAP path (LDAP://CN=…,OU=…), with
    ''' "upn", "samAccountName", "displayName", "firstName", "lastName", "description", "enabled",
    ''' "mustChangePassword", "onPremisesSid" and "passwordHash" (hexadecimal SHA-256 of the lower-case path,
    ''' ":" and the password: the directory keeps no password); a group is an "adgroup" object whose id is its
    ''' path, with "name", "onPremisesSid" and "members" (the members' paths).
    ''' </remarks>
    Public Class HostedDirectory

        Private ReadOnly _Agent As RemoteServerClient

        ''' <summary>
        ''' The directory of the domain, at the domain's agent. A domain with no agent address throws.
        ''' </summary>
        Public Sub New(ByVal Domain As DBCore.Exchange2007.Standalone.ADDomain)
            If Domain.AgentURL.Length = 0 Then
                Throw New InvalidOperationException("AD domain " & Domain.DomainName & " has no agent address.")
            End If
            _Agent = New RemoteServerClient(Domain.AgentURL)
        End Sub

        ''' <summary>
        ''' Creates the user at the path, or changes the one there, with the given fields ("upn", "displayName",
        ''' "enabled"…); a Password (Nothing: unchanged) is kept as its hash.
        ''' </summary>
        Public Sub SaveUser(ByVal UserLDAPURL As String, ByVal Fields As JObject, ByVal Password As String)
            Dim values As JObject = CType(Fields.DeepClone(), JObject)
            If Password IsNot Nothing Then values("passwordHash") = PasswordHash(UserLDAPURL, Password)
            _Agent.PutObject("aduser", UserLDAPURL, values)
        End Sub

        ''' <summary>
        ''' Removes the user at the path; one the directory no longer has counts as removed.
        ''' </summary>
        Public Sub RemoveUser(ByVal UserLDAPURL As String)
            If _Agent.FindObject("aduser", UserLDAPURL) IsNot Nothing Then _Agent.RemoveObject("aduser", UserLDAPURL)
        End Sub

        ''' <summary>
        ''' Creates the organisational unit at the path, or changes the one there, with the given fields
        ''' ("name", "displayName", "upnSuffix"…). On the agent a unit is an "organizationalunit" object whose id
        ''' is its path.
        ''' </summary>
        Public Sub SaveOrganizationalUnit(ByVal OULDAPURL As String, ByVal Fields As JObject)
            _Agent.PutObject("organizationalunit", OULDAPURL, Fields)
        End Sub

        ''' <summary>
        ''' Removes the organisational unit at the path; one the directory no longer has counts as removed.
        ''' </summary>
        Public Sub RemoveOrganizationalUnit(ByVal OULDAPURL As String)
            If _Agent.FindObject("organizationalunit", OULDAPURL) IsNot Nothing Then _Agent.RemoveObject("organizationalunit", OULDAPURL)
        End Sub

        ''' <summary>
        ''' Creates the group at the path, or changes the one there, with its name, on-premises SID and members
        ''' (their paths; the list replaces the group's members).
        ''' </summary>
        Public Sub SaveGroup(ByVal GroupLDAPURL As String, ByVal Name As String, ByVal OnPremisesSid As String, ByVal MemberLDAPURLs As IEnumerable(Of String))
            _Agent.PutObject("adgroup", GroupLDAPURL, New JObject(
                New JProperty("name", Name),
                New JProperty("onPremisesSid", If(OnPremisesSid, String.Empty)),
                New JProperty("members", New JArray(MemberLDAPURLs.ToArray()))))
        End Sub

        ''' <summary>
        ''' Binds as the user at the path with its logon name (UPN), or with its samAccountName when
        ''' BySamAccountName is set. The user when the login and password are its own, else Nothing.
        ''' </summary>
        Public Function Bind(ByVal UserLDAPURL As String, ByVal Login As String, ByVal Password As String, ByVal BySamAccountName As Boolean) As DirectoryObject
            If String.IsNullOrEmpty(Password) OrElse String.IsNullOrWhiteSpace(Login) Then Return Nothing
            Dim where As New JObject(New JProperty("id", UserLDAPURL), New JProperty("passwordHash", PasswordHash(UserLDAPURL, Password)))
            where(If(BySamAccountName, "samAccountName", "upn")) = Login.Trim()
            Dim found As List(Of JObject) = _Agent.ListObjects("aduser", where)
            If found.Count = 0 Then Return Nothing
            Return New DirectoryObject(found(0))
        End Function

        ''' <summary>
        ''' The hash the directory keeps of a user's password.
        ''' </summary>
        Private Shared Function PasswordHash(ByVal UserLDAPURL As String, ByVal Password As String) As String
            Using sha As SHA256 = SHA256.Create()
                Dim hash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(UserLDAPURL.ToLowerInvariant() & ":" & Password))
                Return BitConverter.ToString(hash).Replace("-", String.Empty).ToLowerInvariant()
            End Using
        End Function

    End Class

End Namespace
