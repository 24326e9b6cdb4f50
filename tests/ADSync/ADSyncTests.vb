Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects.ADSyncService
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit

''' <summary>
''' The on-premises AD Sync utility uploads users and groups into its customer's hosted organisation
''' through ADSyncSvc with its ADSyncAuthHeader, reads them back, and reads the panel version.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ADSyncTests
    Implements IClassFixture(Of ADSyncFixture)

    ''' <summary>
    ''' The fixture is shared by every test in this class and holds one hosted organisation, the
    ''' customer's. Tests that add rows remove them again so that later calls still find only that
    ''' one.
    ''' </summary>
    Private ReadOnly _panel As ADSyncFixture

    Public Sub New(panel As ADSyncFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' Each call gets a fresh service whose only caller state is the header it is given. Two
    ''' headers can therefore be compared against the same database without one leaking into the
    ''' other.
    ''' </summary>
    Private Function Service(header As ADSync.ADSyncAuthHeader) As ADSync.ADSyncSvc
        Dim request As New PanelRequest("ADSync/ADSyncSvc.asmx")
        Return New ADSync.ADSyncSvc() With {.AuthHeader = header}
    End Function

    <Fact>
    Public Sub AgentUploadsTwoUsersAndReadsThemBackAsHostedUsers()
        Dim svc = Service(ADSyncFixture.Header())
        ' Neither user carries the organisation's UPN suffix. Bob has no display name and Cy is
        ' disabled, so the read-back below shows how the service fills in and carries over these
        ' values.
        svc.SyncUsers({
            New UserAccountData With {.ObjectSID = "S-1-5-21-9-1101", .SamAccountName = "blee", .UserPrincipalName = "bob.lee@acme.local", .FirstName = "Bob", .LastName = "Lee"},
            New UserAccountData With {.ObjectSID = "S-1-5-21-9-1102", .SamAccountName = "cdoe", .UserPrincipalName = "cy@acme.local", .DisplayName = "Cy Doe", .IsEnabled = False}}, ADSyncFixture.OU)
        ' The group names two member SIDs. Only "-1102" was uploaded; "-9999" matches no user, and
        ' the directory check below shows it is dropped, not stored.
        svc.SyncGroups({New GroupAccountData With {.ObjectSID = "S-1-5-21-9-2201", .GroupName = "Sales", .MemberSIDs = {"S-1-5-21-9-1102", "S-1-5-21-9-9999"}}}, ADSyncFixture.OU)

        Dim users = svc.GetHostedUsers(ADSyncFixture.OU)
        Assert.Equal({"Bob Lee|bob.lee@acme.example|True|S-1-5-21-9-1101", "Cy Doe|cy@acme.example|False|S-1-5-21-9-1102"},
                     users.Select(Function(u) $"{u.DisplayName}|{u.UserPrincipalName}|{u.IsEnabled}|{u.OnPremisesUserSID}"))
        Assert.Equal("CN=Cy Doe", svc.GetHostedUserCanonicalName("S-1-5-21-9-1102", ADSyncFixture.OU))
        ' The user's LDAP URL is "CN=" plus the display name, put in front of the organisation's
        ' OULDAPURL path.
        Assert.Equal("LDAP://CN=Bob Lee,OU=acme501,OU=Hosting,DC=hosted,DC=example", users(0).UserLDAPURL)
        Assert.Equal(ADSyncFixture.OU, svc.GetHostedOrganizations().Single().OUInternalName)

        ' The directory holds them: the users with their logon names, the group with its uploaded member.
        Dim directory As New RemoteServerClient($"http://127.0.0.1:{_panel.Agent.Port}/")
        ' The directory is read straight from the agent, bypassing the panel, so this checks what
        ' was really written there.
        Assert.Equal("bob.lee@acme.example", RemoteServerClient.TextOf(directory.FindObject("aduser", users(0).UserLDAPURL), "upn"))
        Dim group = directory.ListObjects("adgroup").Single()
        Assert.Equal({users(1).UserLDAPURL}, CType(group("members"), JArray).Values(Of String)())

        ' The version is read on a service with no header, so this call needs no sign-in.
        Assert.Equal(RendaVik.TalriRel.Utility.Utility.CoreBuild(), New ADSync.ADSyncSvc().GetControlPanelVersion())
    End Sub

    <Fact>
    Public Sub CompanyAdminSignsInAsTheCompanysAdminCustomer()
        ' This organisation belongs to customer 1 of company 1, the company whose default employee
        ' is added next.
        _panel.Execute("INSERT INTO HB_tblHostedOrganizations (ADDomainId, CustomerId, CompanyId, OrganizationName, OUInternalName, OULDAPURL, UPNSuffix) " &
                       "VALUES (7, 1, 1, N'Provider', N'provider1', N'LDAP://hosted.example/OU=provider1,OU=Hosting,DC=hosted,DC=example', N'provider.example')")
        _panel.Execute("INSERT INTO HB_tblEmployees (CompanyId, RoleId, FirstName, LastName, PassportLogin, PassportPassword, IsStillEmployee, IsDefault) " &
                       "VALUES (1, 1, N'Pat', N'Admin', @p0, @p1, 1, 1)", RendaVik.TalriRel.Utility.Utility.Encrypt("pat@talrirel.example"), RendaVik.TalriRel.Utility.Utility.Encrypt(ADSyncFixture.Password))
        ' The Finally removes both rows even if the assert fails. Otherwise the Single() in the
        ' other test would see two organisations.
        Try
            Dim header = ADSyncFixture.Header(login:="pat@talrirel.example")
            Assert.Equal("provider1", Service(header).GetHostedOrganizations().Single().OUInternalName)
        Finally
            _panel.Execute("DELETE FROM HB_tblHostedOrganizations WHERE OUInternalName = N'provider1'; DELETE FROM HB_tblEmployees WHERE FirstName = N'Pat'")
        End Try
    End Sub

    ''' <summary>
    ''' Three refusals: a wrong password, a client version the panel does not accept, and
    ''' credentials encrypted with a different key. Each is matched by the start of the exception
    ''' message only.
    ''' </summary>
    <Theory>
    <InlineData("HASH_SALT_PLACEHOLDER", "Wrong-Pass-1", Nothing, "Client authentication failed.")>
    <InlineData("HASH_SALT_PLACEHOLDER", ADSyncFixture.Password, "7.0.1", "Sync utility version 7.0.1 is not compatible with Control Panel version")>
    <InlineData("another key", ADSyncFixture.Password, Nothing, "The encrypted value was not made with this key")>
    Public Sub WrongCredentialKeyOrVersionIsRefused(key As String, password As String, version As String, message As String)
        Dim svc = Service(ADSyncFixture.Header(password, version, key))
        Assert.StartsWith(message, Assert.ThrowsAny(Of Exception)(Sub() svc.GetHostedUsers(ADSyncFixture.OU)).Message)
    End Sub
End Class
