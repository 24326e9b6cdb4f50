Imports System.IO
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility

''' <summary>
''' The panel's database and the remote agent stand-in (stubs/RemoteAgent) as the directory of one hosted AD
''' domain, with a customer who owns a hosted organisation of that domain and signs in to the AD Sync utility.
''' </summary>
Public Class ADSyncFixture
    Inherits PanelFixture
    Implements IDisposable

    Public Const CustomerId = 501
    Public Const Login = "ann@acme.example"
    Public Const Password = "Sync-Pass-1"
    Public Const OU = "acme501"

    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-agent-" & Guid.NewGuid().ToString("N") & ".json")

    ''' <summary>The directory's agent.</summary>
    Public ReadOnly Property Agent As StandInProcess

    Public Sub New()
        Agent = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent"), $"--store ""{_store}""")
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, FirstName, LastName, CompanyName, PassportLogin, PassportPassword) " &
                "VALUES (@p0, 1, N'Ann', N'Owner', N'Acme', @p1, @p2); SET IDENTITY_INSERT HB_tblCustomers OFF",
                CustomerId, Utility.Encrypt(Login), Utility.Encrypt(Password))
        Execute("SET IDENTITY_INSERT HB_tblADDomains ON; INSERT INTO HB_tblADDomains (ADDomainId, DomainName, DomainNETBIOS, AgentURL) " &
                "VALUES (7, N'hosted.example', N'HOSTED', @p0); SET IDENTITY_INSERT HB_tblADDomains OFF", $"http://127.0.0.1:{Agent.Port}/")
        Execute("INSERT INTO HB_tblHostedOrganizations (ADDomainId, CustomerId, CompanyId, OrganizationName, OUInternalName, OULDAPURL, UPNSuffix) " &
                "VALUES (7, @p0, 1, N'Acme', @p1, N'LDAP://OU=acme501,OU=Hosting,DC=hosted,DC=example', N'acme.example')", CustomerId, OU)
    End Sub

    ''' <summary>The header the AD Sync utility sends: its credentials encrypted with the key it shares with the panel.</summary>
    Public Shared Function Header(Optional password As String = Password, Optional version As String = Nothing,
                                  Optional key As String = "HASH_SALT_PLACEHOLDER", Optional login As String = Login) As ADSync.ADSyncAuthHeader
        Return New ADSync.ADSyncAuthHeader With {
            .UserName = Crypto.Encrypt(login, key),
            .UserPassword = Crypto.Encrypt(password, key),
            .ClientVersion = If(version, Utility.CoreBuild())}
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        DisposeWithAgent(Agent, _store)
    End Sub
End Class
