Imports System.IO
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit

''' <summary>
''' The panel's database and the remote agent stand-in (stubs/RemoteAgent) as the directory and Exchange servers
''' of the hosted domain hosted.example: customer Contoso (601) of company 1 with a hosted organisation, an Exchange
''' subscription without mailbox limit and one of two user mailboxes, and customer Fabrikam (602) of company 2 with
''' its own; the Exchange organisations "contoso" (contoso.example), "contoso-small" (small.contoso.example) and
''' "fabrikam" (fabrikam.example, by company 2's back end) are added. The API user of company 1 calls the
''' service (ApiFixture.Service).
''' </summary>
Public Class ExchangeFixture
    Inherits ApiFixture
    Implements IDisposable

    Public Const MailboxPassword = "Mailbox-Pass-12"
    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-agent-" & Guid.NewGuid().ToString("N") & ".json")

    ''' <summary>The servers' agent.</summary>
    Public ReadOnly Property Agent As StandInProcess
    Public ReadOnly Property Contoso As Integer
    Public ReadOnly Property ContosoSmall As Integer
    Public ReadOnly Property Fabrikam As Integer

    Public Sub New()
        Agent = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent"), $"--store ""{_store}""")
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, FirstName, LastName, CompanyName) VALUES " &
                "(601, 1, N'Ann', N'Lee', N'Contoso'), (602, 2, N'Bo', N'Ek', N'Fabrikam'); SET IDENTITY_INSERT HB_tblCustomers OFF")
        Execute("SET IDENTITY_INSERT HB_tblADDomains ON; INSERT INTO HB_tblADDomains (ADDomainId, DomainName, DomainNETBIOS, AgentURL) " &
                "VALUES (9, N'hosted.example', N'HOSTED', @p0); SET IDENTITY_INSERT HB_tblADDomains OFF", $"http://127.0.0.1:{Agent.Port}/")
        Execute("INSERT INTO HB_tblHostedOrganizations (ADDomainId, CustomerId, CompanyId, OrganizationName, OUInternalName, OULDAPURL, UPNSuffix) VALUES " &
                "(9, 601, 1, N'Contoso', N'contoso601', N'LDAP://OU=contoso601,DC=hosted,DC=example', N'contoso.example'), " &
                "(9, 602, 2, N'Fabrikam', N'fabrikam602', N'LDAP://OU=fabrikam602,DC=hosted,DC=example', N'fabrikam.example')")
        Execute("INSERT INTO HB_tblExchangeServerGroups (ServerGroupName, ADDomainId) VALUES (N'Exchange 1', 9); " &
                "INSERT INTO HB_tblExchangeServerGroupMembers (ServerGroupId, ServerAlias, ServerFQDN, CASExternalFQDN) VALUES (1, N'EX1', N'ex1.hosted.example', N'mail.hosted.example'); " &
                "INSERT INTO HB_tblExchangeMailboxDatabases (SGMemberId, DatabaseName) VALUES (1, N'DB01'), (1, N'DB02')")
        ' Packages 1 (no mailbox limit) and 2 (two user mailboxes), sold as subscriptions 1 and 2 to Contoso and 3 to Fabrikam.
        Execute("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName) VALUES (1, 16, N'Exchange Unlimited'), (1, 16, N'Exchange Two'); " &
                "INSERT INTO HB_tblPackageResources (PackageId, ResourceId, Quantity) VALUES (1, 285, -1), (2, 285, 2); " &
                "INSERT INTO HB_tblSoldPackages (PackageId, CustomerId, CompanyId) VALUES (1, 601, 1), (2, 601, 1), (1, 602, 2); " &
                "INSERT INTO HB_tblSubscriptions (PackageTypeId, SoldPackageId, CustomerId, CompanyId, SubscriptionName) VALUES " &
                "(16, 1, 601, 1, N'Contoso mail'), (16, 2, 601, 1, N'Contoso small'), (16, 3, 602, 2, N'Fabrikam mail')")
        _Contoso = Added(Service().AddExchangeOrganization(New ExchangeManagement.ExchangeOrganization With {.OrganizationName = "contoso", .DefaultDomain = "contoso.example"}, 1))
        _ContosoSmall = Added(Service().AddExchangeOrganization(New ExchangeManagement.ExchangeOrganization With {.OrganizationName = "contoso-small", .DefaultDomain = "small.contoso.example"}, 2))
        _Fabrikam = Added(ExchangeManagement.AddExchangeOrganization(New ExchangeManagement.ExchangeOrganization With {.OrganizationName = "fabrikam", .DefaultDomain = "fabrikam.example"}, 3, 2, "audit"))
    End Sub

    Private Shared Function Added(response As ResponseArguments) As Integer
        Assert.True(response.ResponseStatus, response.ResponseMessage)
        Return CInt(response.AssociatedKey)
    End Function

    ''' <summary>A client of the servers' agent, to read what the servers keep.</summary>
    Public Function Servers() As RemoteServerClient
        Return New RemoteServerClient($"http://127.0.0.1:{Agent.Port}/")
    End Function

    ''' <summary>Adds a user mailbox alias@contoso.example to organisation "contoso" (of company 1) and returns its UPN.</summary>
    Public Function AddMailbox([alias] As String, Optional organizationId As Integer = 0, Optional domain As String = "contoso.example") As String
        Dim upn = [alias] & "@" & domain
        Added(Service().AddExchangeMailbox(New ExchangeManagement.ExchangeMailbox With {
            .DisplayName = [alias].ToUpperInvariant(), .UserPrincipalName = upn, .Password = MailboxPassword}, If(organizationId = 0, Contoso, organizationId)))
        Return upn
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        DisposeWithAgent(Agent, _store)
    End Sub
End Class
