Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore.Exchange2007
Imports Xunit
Imports EM = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement

''' <summary>
''' The Exchange pages' helpers (ExchangeHelper) on the organisation of ExchangeFixture: a mailbox's PST
''' export job started, suspended, resumed (also once failed), completed then cancelled, a mailbox's Outlook profile, the
''' export of the distribution lists, and the check of aliases and forwarding against the accepted domains.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ExchangeHelperTests
    Implements IClassFixture(Of ExchangeFixture)

    ''' <summary>
    ''' The Exchange fixture shared by the collection; mailboxes added here stay for later tests.
    ''' </summary>
    Private ReadOnly _panel As ExchangeFixture

    Public Sub New(panel As ExchangeFixture)
        _panel = panel
    End Sub

    <Fact>
    Public Sub PSTExportJobIsStartedThenCancelled()
        Dim upn = _panel.AddMailbox("pat")
        ' The mailbox id is taken from the listing and turned into a string, because the helpers
        ' take their ids as strings.
        Dim mailboxId = _panel.Service().GetMailboxListing(_panel.Contoso, "", upn).Single().MailboxId.ToString()
        ' Queues the export. The reads below show "5" and the target address joined by ↝ in the
        ' job's comments with ActionData "Normal", and "5" reaching the server as the bad-item
        ' limit.
        ExchangeHelper.SaveExportPST("5", "pat.home@example.net", mailboxId, "1", "601", "staff", "PAT", "audit", "1")
        Dim jobId As String
        ' Finds the job by account and action type 53. The reader is disposed by Using once the
        ' fields are read.
        Using job = RendaVik.TalriRel.DBCore.Common.GetJobByAccountIdAndActionType(mailboxId, "53")
            ' Read moves to the first row; fields cannot be read before it.
            job.Read()
            jobId = job("JobId").ToString()
            Assert.Equal("5↝pat.home@example.net|Normal", job("Comments").ToString() & "|" & job("ActionData").ToString())
        End Using

        ' Processing creates the export request on the server in state Queued and records Queued
        ' in the PST job table.
        ExchangeJobHandler.ProcessJobs(jobId, True)
        Dim request = _panel.Servers().ListObjects("mailboxexportrequest").Single()
        Assert.Equal($"{upn}|Queued|5", $"{request("mailbox")}|{request("status")}|{request("badItemLimit")}")
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus.Queued), CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")))

        ' The page offers suspend for a queued request and resume for a suspended or failed one.
        ExchangeHelper.SuspendPSTJob(jobId)
        ' Suspending changes both places at once: the server's request and the table both read
        ' Suspended.
        Assert.Equal("Suspended|Suspended", $"{_panel.Servers().ListObjects("mailboxexportrequest").Single()("status")}|{CType(CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")), RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus)}")
        ExchangeHelper.ResumePSTJob(jobId)
        ' The server knows the request as the UPN, a backslash, and the request name kept for the
        ' job.
        Dim requestId = $"{upn}\{Standalone.GetPSTRequestName(jobId)}"
        ' The failure is set on the server directly. Processing then records Suspended in the
        ' table, as asserted next, which is why resume is offered again.
        _panel.Servers().ChangeObject("mailboxexportrequest", requestId, New JObject(New JProperty("status", "Failed"), New JProperty("failureMessage", "disk full")))
        ExchangeJobHandler.ProcessJobs(jobId, True)
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus.Suspended), CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")))
        ExchangeHelper.ResumePSTJob(jobId)
        ' After resuming a failed request, both the server and the table read Queued again.
        Assert.Equal("Queued|Queued", $"{_panel.Servers().FindObject("mailboxexportrequest", requestId)("status")}|{CType(CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")), RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus)}")
        ' The resumed request is followed until the server completes it, and its size is recorded.
        _panel.Servers().ChangeObject("mailboxexportrequest", requestId, New JObject(New JProperty("status", "Completed"), New JProperty("sizeMB", 12)))
        ExchangeJobHandler.ProcessJobs(jobId, True)
        ' Completed is recorded together with the 12 MB size, summed over the mailbox's usage rows
        ' of type 1.
        Assert.Equal("Completed|12", $"{CType(CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")), RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus)}|{_panel.Scalar("SELECT SUM(SizeMB) FROM HB_tblExchangePSTQuotaUsage WHERE MailboxId = @p0 AND UsageType = 1", mailboxId)}")

        ' Cancelling a completed job removes the request from the server, marks the PST job
        ' Cancelled and the overall job Completed.
        ExchangeHelper.CancelPSTJob(jobId, "audit")
        Assert.Empty(_panel.Servers().ListObjects("mailboxexportrequest"))
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus.Cancelled), CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")))
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.GroupOperationStatus.Completed), CInt(Standalone.GetJob(jobId).Rows(0)("StatusId")))
    End Sub

    <Fact>
    Public Sub OutlookProfileOfAMailboxIsZipped()
        ' A unit made by the panel, with an organisation and a mailbox in it.
        Dim unit = _panel.Service().CreateOrganizationalUnit(New Hosting.SaaSHosting.OrganizationalUnitDetail With {.OrganizationName = "Contoso Desk", .CustomerId = 601, .UPNSuffix = "desk.contoso.example"})
        Dim org = _panel.Service().AddExchangeOrganization(New EM.ExchangeOrganization With {.OrganizationName = "contoso-desk", .DefaultDomain = "desk.contoso.example", .HostedOrgId = CInt(unit.AssociatedKey)}, 1)
        Dim upn = _panel.AddMailbox("ola", CInt(org.AssociatedKey), "desk.contoso.example")
        Dim mailboxId = _panel.Service().GetMailboxListing(CInt(org.AssociatedKey), "", upn).Single().MailboxId.ToString()
        ' The request context into whose session OutLookProfile writes the zip's URL.
        Dim request As New PanelRequest("Exchange/MailboxDetail.aspx")
        ExchangeHelper.OutLookProfile(mailboxId, "2016", New System.Web.UI.Page(), "1", "1", "9")
        Assert.Equal($"~/Cache/Temp/Setup-ola_{mailboxId}.zip", request.Session("fileUrl"))
        ' The files are built in a folder under the base folder's cache\temp, named from the alias
        ' and the mailbox id, and zipped next to it.
        Dim folder = RendaVik.TalriRel.Utility.Utility.GetBaseFolderPath() & $"cache\temp\Setup-ola_{mailboxId}"
        Assert.True(IO.File.Exists(folder & ".zip"))
        ' Ordinal ordering makes the file list compare the same under any culture.
        Assert.Equal({"ola.prf", $"ola_{mailboxId}.reg", "readme.txt"}, IO.Directory.GetFiles(folder).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub DistributionListsAreExportedWithTheirManagers()
        Dim rae = _panel.AddMailbox("rae")
        Dim sam = _panel.AddMailbox("sam")
        ' rae manages the list and sam is its member; the export must show both by address.
        Assert.True(_panel.Service().CreateGroup(_panel.Contoso, New EM.DistributionList With {.DisplayName = "Desk", .EmailAddress = "desk@contoso.example", .ManagedBy = rae, .Members = {sam}}).ResponseStatus)
        ' DataTable.Select filters the rows, and Single fails unless exactly one row is called
        ' Desk.
        Dim row = ExchangeHelper.GetDataToExportDistributionList(_panel.Contoso).Select("DisplayName = 'Desk'").Single()
        Assert.Equal($"{rae}|{sam}", $"{row("ManagerEmails")}|{row("MemberEmails")}")
    End Sub

    <Fact>
    Public Sub AliasesAndForwardingAreKeptOnlyOnTheOrganizationsFreeDomains()
        _panel.AddMailbox("quin")
        Assert.Equal(" new@contoso.example↝boss@contoso.example↝1",
                     ExchangeHelper.GetAliasAndFwd("boss@contoso.example", "yes", "new@contoso.example;quin@contoso.example;x@other.example;bad", "contoso.example", CStr(_panel.Contoso), Nothing))
    End Sub
End Class
