Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore.Exchange2007
Imports Xunit
Imports EM = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement

''' <summary>
''' Job C11: the Exchange pages' helpers (ExchangeHelper) on the organisation of ExchangeFixture: a mailbox's PST
''' export job started then cancelled, and the check of aliases and forwarding against the accepted domains.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ExchangeHelperTests
    Implements IClassFixture(Of ExchangeFixture)

    Private ReadOnly _panel As ExchangeFixture

    Public Sub New(panel As ExchangeFixture)
        _panel = panel
    End Sub

    <Fact>
    Public Sub PSTExportJobIsStartedThenCancelled()
        Dim upn = _panel.AddMailbox("pat")
        Dim mailboxId = _panel.Service().GetMailboxListing(_panel.Contoso, "", upn).Single().MailboxId.ToString()
        ExchangeHelper.SaveExportPST("5", "pat.home@example.net", mailboxId, "1", "601", "staff", "PAT", "audit", "1")
        Dim jobId As String
        Using job = RendaVik.TalriRel.DBCore.Common.GetJobByAccountIdAndActionType(mailboxId, "53")
            job.Read()
            jobId = job("JobId").ToString()
            Assert.Equal("5↝pat.home@example.net|Normal", job("Comments").ToString() & "|" & job("ActionData").ToString())
        End Using

        ExchangeJobHandler.ProcessJobs(jobId, True)
        Dim request = _panel.Servers().ListObjects("mailboxexportrequest").Single()
        Assert.Equal($"{upn}|Queued|5", $"{request("mailbox")}|{request("status")}|{request("badItemLimit")}")
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus.Running), CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")))

        ExchangeHelper.CancelPSTJob(jobId, "audit")
        Assert.Empty(_panel.Servers().ListObjects("mailboxexportrequest"))
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus.Cancelled), CInt(Standalone.GetPSTJobByJobId(jobId).Rows(0)("Status")))
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.GroupOperationStatus.Completed), CInt(Standalone.GetJob(jobId).Rows(0)("StatusId")))
    End Sub

    <Fact>
    Public Sub AliasesAndForwardingAreKeptOnlyOnTheOrganizationsFreeDomains()
        _panel.AddMailbox("quin")
        Assert.Equal(" new@contoso.example↝boss@contoso.example↝1",
                     ExchangeHelper.GetAliasAndFwd("boss@contoso.example", "yes", "new@contoso.example;quin@contoso.example;x@other.example;bad", "contoso.example", CStr(_panel.Contoso), Nothing))
    End Sub
End Class
