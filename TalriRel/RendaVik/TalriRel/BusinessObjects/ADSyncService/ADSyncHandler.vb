Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ADDomain = RendaVik.TalriRel.DBCore.Exchange2007.Standalone.ADDomain
Imports HostedDirectory = RendaVik.TalriRel.RemoteServer.ActiveDirectory.HostedDirectory

Namespace RendaVik.TalriRel.BusinessObjects.ADSyncService

    ''' <summary>
    ''' What the AD Sync utility does in a customer's hosted Active Directory (ADSyncSvc): uploads its
    ''' on-premises users and groups into one of the customer's hosted organisations (written to the hosted
    ''' domain's directory and recorded in the panel), and reads the customer's hosted organisations and
    ''' their users.
    ''' </summary>
    ''' <remarks>
    ''' An uploaded user or group is linked to its hosted one by its on-premises SID: a second upload changes
    ''' the hosted one. A new hosted user is named CN=display name in the organisation's unit, logs on as the
    ''' name part of its on-premises logon name at the organisation's UPN suffix, and gets a random password
    ''' it must change at next logon.
    ''' </remarks>
    Public Class ADSyncHandler

        ''' <summary>
        ''' The length of the password a new hosted user gets.
        ''' </summary>
        Private Const NewUserPasswordLength As Integer = 16

        ''' <summary>
        ''' The characters escaped with "\" in a CN.
        ''' </summary>
        Private Const RdnSpecialCharacters As String = ",\#+<>;""="

        ''' <summary>
        ''' The hosted organisation an upload goes into.
        ''' </summary>
        Private Class Organization
            Public HostedOrgId As Integer
            Public ADDomainId As String
            Public OUInternalName As String
            Public OULDAPURL As String
            Public UPNSuffix As String
        End Class

#Region "Upload"

        ''' <summary>
        ''' Uploads on-premises users (UserAccountData) or groups (GroupAccountData) into the customer's
        ''' hosted organisation OUInternalName: each is created in, or changed in, the hosted domain's
        ''' directory and the panel's records; the users' description names CustomerName. A group's members are
        ''' the hosted users uploaded from its member SIDs. An organisation that is not the customer's
        ''' throws "No record found"; a refusing or unreachable directory throws
        ''' RemoteServer.RemoteServerException, leaving the items before it uploaded.
        ''' </summary>
        Public Sub UploadSyncData(Of T)(ByVal Items As List(Of T), ByVal CustomerId As Integer, ByVal CompanyId As Integer,
                                        ByVal CustomerName As String, ByVal OUInternalName As String)
            Dim org As Organization = ReadOrganization(OUInternalName, CustomerId, CompanyId)
            Dim directory As New HostedDirectory(New ADDomain(org.ADDomainId))
            For Each item As T In Items
                Dim user As UserAccountData = TryCast(item, UserAccountData)
                Dim group As GroupAccountData = TryCast(item, GroupAccountData)
                If user IsNot Nothing Then
                    SyncUser(org, directory, user, CustomerId, CustomerName)
                ElseIf group IsNot Nothing Then
                    SyncGroup(org, directory, group, CustomerId)
                Else
                    Throw New ArgumentException("Only users and groups can be uploaded.", NameOf(Items))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Creates or changes the hosted user of an on-premises user.
        ''' </summary>
        Private Sub SyncUser(ByVal Org As Organization, ByVal Directory As HostedDirectory, ByVal User As UserAccountData,
                             ByVal CustomerId As Integer, ByVal CustomerName As String)
            Dim sid As String = RequiredText(User.ObjectSID, "An uploaded user has no SID.")
            Dim logonName As String = If(User.UserPrincipalName, String.Empty).Trim()
            If logonName.Contains("@") Then logonName = logonName.Substring(0, logonName.IndexOf("@"c))
            If logonName.Length = 0 Then logonName = RequiredText(User.SamAccountName, "User " & sid & " has no logon name.")
            Dim displayName As String = FirstText(User.DisplayName, (If(User.FirstName, String.Empty) & " " & If(User.LastName, String.Empty)), logonName)

            Dim adUserId As Integer = 0
            Dim path As String = String.Empty
            Dim upn As String = logonName & "@" & Org.UPNSuffix
            Using existing As SqlDataReader = DBCore.ActiveDirectory.GetADUserByOnPremisesUserSID(sid, Org.OUInternalName)
                If existing.Read() Then
                    adUserId = CInt(existing("ADUserId"))
                    path = CStr(existing("UserLDAPURL"))
                    upn = CStr(existing("UPName"))
                End If
            End Using
            Dim password As String = Nothing
            If adUserId = 0 Then
                path = NewPath(Org, displayName, logonName)
                password = Utility.Utility.GetComplexPassword(NewUserPasswordLength)
            End If

            Dim fields As New JObject(
                New JProperty("upn", upn),
                New JProperty("samAccountName", If(User.SamAccountName, logonName).Trim()),
                New JProperty("displayName", displayName),
                New JProperty("firstName", If(User.FirstName, String.Empty).Trim()),
                New JProperty("lastName", If(User.LastName, String.Empty).Trim()),
                New JProperty("description", "Uploaded by AD Sync for " & If(CustomerName, String.Empty).Trim()),
                New JProperty("enabled", User.IsEnabled),
                New JProperty("onPremisesSid", sid))
            If password IsNot Nothing Then fields("mustChangePassword") = True
            Directory.SaveUser(path, fields, password)
            DBCore.ActiveDirectory.SaveSyncedADUser(adUserId, Org.ADDomainId, Org.HostedOrgId, CustomerId, path, upn, displayName, User.IsEnabled, password, sid)
        End Sub

        ''' <summary>
        ''' Creates or changes the hosted group of an on-premises group, with the hosted users of its members.
        ''' </summary>
        Private Sub SyncGroup(ByVal Org As Organization, ByVal Directory As HostedDirectory, ByVal Group As GroupAccountData, ByVal CustomerId As Integer)
            Dim sid As String = RequiredText(Group.ObjectSID, "An uploaded group has no SID.")
            Dim name As String = RequiredText(Group.GroupName, "Group " & sid & " has no name.")
            Dim adGroupId As Integer = 0
            Dim path As String = String.Empty
            Using existing As SqlDataReader = DBCore.ActiveDirectory.GetSyncedADGroup(Org.HostedOrgId, sid)
                If existing.Read() Then
                    adGroupId = CInt(existing("ADGroupId"))
                    path = CStr(existing("GroupLDAPURL"))
                End If
            End Using
            If adGroupId = 0 Then path = NewPath(Org, name, sid)

            Dim members As New List(Of String)
            For Each memberSid As String In If(Group.MemberSIDs, New String() {})
                Using member As SqlDataReader = DBCore.ActiveDirectory.GetADUserByOnPremisesUserSID(memberSid, Org.OUInternalName)
                    If member.Read() Then members.Add(CStr(member("UserLDAPURL")))
                End Using
            Next
            Directory.SaveGroup(path, name, sid, members)
            DBCore.ActiveDirectory.SaveSyncedADGroup(adGroupId, Org.ADDomainId, Org.HostedOrgId, CustomerId, name, path, sid)
        End Sub

#End Region

#Region "Reading"

        ''' <summary>
        ''' The users of the customer's hosted organisation OUInternalName, by display name. An organisation
        ''' that is not the customer's throws "No record found".
        ''' </summary>
        Public Function GetHostedUsers(ByVal OUInternalName As String, ByVal CustomerId As Integer) As List(Of HostedADUser)
            Dim org As Organization = ReadOrganization(OUInternalName, CustomerId, Nothing)
            Dim users As New List(Of HostedADUser)
            Using reader As SqlDataReader = DBCore.ActiveDirectory.GetHostedOrgUsers(org.HostedOrgId)
                While reader.Read()
                    users.Add(New HostedADUser With {
                        .UserLDAPURL = CStr(reader("UserLDAPURL")),
                        .UserPrincipalName = CStr(reader("UPName")),
                        .DisplayName = CStr(reader("DisplayName")),
                        .IsEnabled = CBool(reader("Enabled")),
                        .OnPremisesUserSID = CStr(reader("OnPremisesUserSID"))})
                End While
            End Using
            Return users
        End Function

        ''' <summary>
        ''' The customer's hosted organisations, by name.
        ''' </summary>
        Public Function GetHostedOrganizations(ByVal CustomerId As Integer) As List(Of HostedADOrganization)
            Dim orgs As New List(Of HostedADOrganization)
            Using reader As SqlDataReader = DBCore.ActiveDirectory.GetHostedOrgsOfCustomer(CustomerId)
                While reader.Read()
                    orgs.Add(New HostedADOrganization With {
                        .OrganizationName = CStr(reader("OrganizationName")),
                        .OUInternalName = CStr(reader("OUInternalName")),
                        .UPNSuffix = CStr(reader("UPNSuffix")),
                        .OnPremisesOUName = CStr(reader("OnPremisesOUName"))})
                End While
            End Using
            Return orgs
        End Function

#End Region

#Region "Helpers"

        ''' <summary>
        ''' The customer's organisation (of the company, unless CompanyId is Nothing).
        ''' </summary>
        Private Shared Function ReadOrganization(ByVal OUInternalName As String, ByVal CustomerId As Integer, ByVal CompanyId As Object) As Organization
            Using reader As SqlDataReader = DBCore.ActiveDirectory.GetHostedOrgOfCustomer(OUInternalName, CustomerId, CompanyId)
                reader.Read()
                Return New Organization With {
                    .HostedOrgId = CInt(reader("HostedOrgId")),
                    .ADDomainId = CStr(reader("ADDomainId")),
                    .OUInternalName = CStr(reader("OUInternalName")),
                    .OULDAPURL = CStr(reader("OULDAPURL")),
                    .UPNSuffix = CStr(reader("UPNSuffix"))}
            End Using
        End Function

        ''' <summary>
        ''' The path of a new object named Name in the organisation's unit (LDAP://CN=Name,OU=…); when
        ''' the domain has that path already, CN=Name (Qualifier).
        ''' </summary>
        Private Shared Function NewPath(ByVal Org As Organization, ByVal Name As String, ByVal Qualifier As String) As String
            For Each candidate As String In {Name, Name & " (" & Qualifier & ")"}
                Dim path As String = Hosting.ServiceMangement.ExchangeManagement.ChildLDAPURL(Org.OULDAPURL, "CN=" & EscapeRdn(candidate))
                If Not DBCore.ActiveDirectory.IsLDAPPathInUse(Org.ADDomainId, path) Then Return path
            Next
            Throw New InvalidOperationException("The name " & Name & " is already in use in organisation " & Org.OUInternalName & ".")
        End Function

        Private Shared Function EscapeRdn(ByVal Value As String) As String
            Dim result As New StringBuilder()
            For Each c As Char In Value
                If RdnSpecialCharacters.IndexOf(c) >= 0 Then result.Append("\"c)
                result.Append(c)
            Next
            Return result.ToString()
        End Function

        Private Shared Function RequiredText(ByVal Value As String, ByVal Message As String) As String
            Dim text As String = If(Value, String.Empty).Trim()
            If text.Length = 0 Then Throw New ArgumentException(Message)
            Return text
        End Function

        Private Shared Function FirstText(ByVal ParamArray Values As String()) As String
            For Each value As String In Values
                If Not String.IsNullOrWhiteSpace(value) Then Return value.Trim()
            Next
            Return String.Empty
        End Function

#End Region

    End Class

End Namespace
