' Checks the API's usage reports, as typed lists and as JSON arrays, against the rows PagesFixture
' inserts. Tests call _db.Service() for the default API user, which sees every company's
' organisations. Service("beta-api", "Beta-Pass1") signs in as reseller company 2's API user
' instead, so the same criteria return only company 2's rows. Expected rows and numbers are
' derived from the fixture, so changing it means rechecking them here.
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects.Hosting.Reporting
Imports Xunit

''' <summary>
''' Usage reports through the API, typed and as JSON, for the provider (every company) and for a
''' reseller (its own customers only, without the reseller column).
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ReportsTests
    Implements IClassFixture(Of PagesFixture)

    Private ReadOnly _db As PagesFixture

    Public Sub New(db As PagesFixture)
        _db = db
    End Sub

    <Fact>
    Public Sub MailboxReportCoversTheOrganisationsOfTheCaller()
        Dim mailboxes = _db.Service().GetExchangeMailboxUsageReport(New ReportingCriteria With {.CompanyId = 1})
        ' The default service sees all four organisations, company 2's gamma included. The fourth
        ' row's CompanyName is company 2's CName, Beta.
        Assert.Equal({"acme|Ann", "acme|Info", "bolt|Bob", "gamma|Gil"}, mailboxes.Select(Function(m) m.OrganizationName & "|" & m.DisplayName))
        Assert.Equal("Beta", mailboxes(3).CompanyName)

        ' OrganizationName matches part of a name: "ac" keeps acme's two mailboxes, with the
        ' shared one second.
        Dim narrowed = _db.Service().GetExchangeMailboxUsageReportJSON(New ReportingCriteria With {.CompanyId = 1, .OrganizationName = "ac"})
        Dim rows = JArray.Parse(narrowed)
        Assert.Equal(2, rows.Count)
        Assert.Equal("Shared Mailbox", CStr(rows(1)("Mailbox Type")))
        Assert.Equal("RendaVik, Inc.", CStr(rows(0)("Reseller Name")))

        ' A reseller's criteria are forced to its own company, and its JSON has no reseller column.
        Dim reseller = JArray.Parse(_db.Service("beta-api", "Beta-Pass1").GetExchangeMailboxUsageReportJSON(New ReportingCriteria With {.CompanyId = 1}))
        ' The reseller's CompanyId 1 is replaced by its own company 2, so only gamma comes back.
        Assert.Equal({"gamma"}, reseller.Select(Function(r) CStr(r("Organization"))))
        Assert.Null(reseller(0)("Reseller Name"))
        ' A report with no rows throws instead of returning an empty array. Assert.Throws needs
        ' exactly Exception, not a subclass, and the message is the NoDataToExport resource.
        Dim none = Assert.Throws(Of Exception)(Function() _db.Service("beta-api", "Beta-Pass1").GetExchangeMailboxUsageReportJSON(New ReportingCriteria With {.OrganizationName = "acme"}))
        Assert.Equal(Resources.Content.NoDataToExport, none.Message)
        ' A wrong password for the default user fails with the panel's AuthenticationException.
        Assert.Throws(Of RendaVik.TalriRel.BusinessObjects.Hosting.AuthenticationException)(Function() _db.Service(password:="wrong").GetCRMOrganizationUsageReport(New ReportingCriteria()))
    End Sub

    <Fact>
    Public Sub OrganisationReportsCountUsersAndPage()
        Dim crm = _db.Service().GetCRMOrganizationUsageReport(New ReportingCriteria With {.CompanyId = 1})
        ' User counts come from HB_tblSubscriptionResourceUsage: 7 for acmecrm, and 0 for boltcrm,
        ' which has no row.
        Assert.Equal({"acmecrm:7", "boltcrm:0"}, crm.Select(Function(o) o.OrganizationName & ":" & o.Users))
        Assert.Equal({"Bolt Service"}, _db.Service().GetCRMOrganizationUsageReport(New ReportingCriteria With {.CompanyId = 1, .CRMOrgDisplayName = "Serv"}).Select(Function(o) o.DisplayName))

        Dim total As Integer
        ' The arguments 2 and 1 give boltcrm alone, the second of the two rows. total, passed by
        ' reference, still receives the full count 2.
        Dim second = Organization.CRMUsageReport.GetReport(New ReportingCriteria With {.CompanyId = 1}, 2, 1, total)
        Assert.Equal(2, total)
        Assert.Equal("boltcrm", second.Single().OrganizationName)

        Dim organisations = _db.Service().GetExchangeOrganizationUsageReport(New ReportingCriteria With {.CompanyId = 1})
        ' Each entry is name:mailboxes:user:shared, so acme's 2 mailboxes are 1 user plus 1
        ' shared.
        Assert.Equal("acme:2:1:1,bolt:1:1:0,gamma:1:1:0", String.Join(",", organisations.Select(Function(o) o.OrganizationName & ":" & o.Mailboxes & ":" & o.UserMailboxes & ":" & o.SharedMailboxes)))
        Dim chat = JArray.Parse(_db.Service().GetLyncOrganizationUsageReportJSON(New ReportingCriteria With {.CompanyId = 1})).Single()
        Assert.Equal("boltchat|1|1|Bob Bolt", String.Join("|", chat("Organization"), chat("Users"), chat("EnterpriseVoiceUsers"), chat("Client Name")))
        Assert.Equal({"bob@bolt.test"}, User.LyncUserUsageReport.GetReport(New ReportingCriteria With {.CompanyId = 1}).Select(Function(u) u.SIPAddress))
    End Sub

    <Fact>
    Public Sub MicrosoftCspReportsReadTheTenantsUsage()
        Dim tenant = JArray.Parse(_db.Service().GetCSPTenantUsageReportJSON(New ReportingCriteria With {.CompanyId = 1})).Single()
        Assert.Equal("acme.onmicrosoft.com|Acme|10|7", String.Join("|", tenant("TenantName"), tenant("CustCompanyName"), tenant("Licenses"), tenant("AssignedLicenses")))
        ' Starting seven days ago leaves only the Azure row of two days ago; the row of 40 days
        ' ago falls outside.
        Dim azure = JArray.Parse(_db.Service().GetCSPAzureUsageReportJSON(New ReportingCriteria With {.CompanyId = 1, .AzureReportFromDate = Date.Today.AddDays(-7)})).Single()
        Assert.Equal("Storage|2|2.5", String.Join("|", azure("MeterCategory"), azure("Quantity"), azure("Cost")))
        Assert.Equal(3, CInt(JArray.Parse(_db.Service().GetCSPDirectRoutingUsageReportJSON(New ReportingCriteria With {.CompanyId = 1})).Single()("Calls")))
        Assert.Equal("Business Standard", CStr(JArray.Parse(_db.Service().GetCSPSubscriptionUsageReportJSON(New ReportingCriteria With {.CompanyId = 1})).Single()("CustomOfferName")))
        Dim offer = JArray.Parse(_db.Service().GetCSPDetailedUsageReportJSON(New ReportingCriteria With {.CompanyId = 1})).Single()
        ' AvailableLicenses is the 10 licences minus the 7 assigned, 10 − 7 = 3.
        Assert.Equal("Business Standard|3", String.Join("|", offer("OfferName"), offer("AvailableLicenses")))
        Assert.Throws(Of Exception)(Function() _db.Service("beta-api", "Beta-Pass1").GetCSPDetailedUsageReportJSON(New ReportingCriteria()))
    End Sub
End Class
