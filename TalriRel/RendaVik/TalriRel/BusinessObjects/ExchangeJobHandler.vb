Imports Newtonsoft.Json.Linq
Imports JobAction = RendaVik.TalriRel.DBCore.Constants.ExchangeJobActionType
Imports JobStatus = RendaVik.TalriRel.DBCore.Constants.GroupOperationStatus
Imports PSTStatus = RendaVik.TalriRel.DBCore.Constants.MailboxPSTJobStatus
Imports EM = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Carries out the Exchange group jobs (HB_tblExchangeGroupJobs): group-member changes, queued mailbox
    ''' changes, and PST exports and imports, whose requests the mailbox servers work on and the handler
    ''' follows. A job ends Completed, or Failed with the reason in its LastLogEntry.
    ''' </summary>
    Public Class ExchangeJobHandler

        ''' <summary>
        ''' Runs a job: a Pending or Waiting job whose time has come (with Force also one scheduled later); a
        ''' PST job that is running is followed (its request's state on the server is recorded). Finished
        ''' jobs are left as they are.
        ''' </summary>
        Public Shared Sub ProcessJobs(ByVal JobId As String, ByVal Force As Boolean)
            ' Each call reads the job's current row, so the tests below act on the state the last
            ' run recorded.
            Dim job As DataRow = DBCore.Exchange2007.Standalone.GetJob(JobId).Rows(0)
            Dim status As JobStatus = CType(CInt(job("StatusId")), JobStatus)
            Dim action As JobAction = CType(CInt(job("ActionType")), JobAction)
            Dim isPST As Boolean = action = JobAction.ExportPST OrElse action = JobAction.ImportPST
            ' The order matters. Finished jobs stop first. A running member or mailbox job is left
            ' alone, but a running PST job goes on, which is how later calls follow its request.
            If status = JobStatus.Completed OrElse status = JobStatus.Failed Then Return
            If status = JobStatus.Running AndAlso Not isPST Then Return
            ' Force skips only the schedule test; the status tests above still apply.
            If Not Force AndAlso CDate(job("ScheduledDate")) > Date.Now Then Return
            ' Any exception, from opening the organisation or from the work itself, ends the job
            ' Failed with that message.
            Try
                Dim org As EM.OrganizationContext = EM.OpenOrganization(CInt(job("OrganizationId")))
                ' ProcessPSTJob sets the PST job's status itself, so the Running and Completed
                ' updates below never touch it.
                If isPST Then
                    ProcessPSTJob(org, job, action)
                    Return
                End If
                ' Recording Running before the work makes another call during the work stop at the
                ' Running test.
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, JobId, CInt(JobStatus.Running), "Started " & Date.Now.ToString("u"))
                Dim message As String = RunJob(org, job, action)
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, JobId, CInt(JobStatus.Completed), message)
            Catch ex As Exception
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, JobId, CInt(JobStatus.Failed), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Carries out a member or mailbox job and returns what was done.
        ''' </summary>
        Private Shared Function RunJob(ByVal Org As EM.OrganizationContext, ByVal Job As DataRow, ByVal Action As JobAction) As String
            Dim accountId As Integer = CInt(Job("AccountId"))
            ' Mailbox actions return from this switch. Every other action falls through to the
            ' member switch.
            Select Case Action
                Case JobAction.DisableMailbox, JobAction.EnableMailbox
                    Return EM.SetMailboxDisabled(Org, EM.OpenMailbox(Org, accountId), Action = JobAction.DisableMailbox).ResponseMessage
                Case JobAction.RemoveMailbox
                    Return EM.RemoveMailboxNow(Org, EM.OpenMailbox(Org, accountId)).ResponseMessage
            End Select

            ' memberKind is the Recipient kind to search for. Mail-user actions are searched for
            ' as contacts.
            Dim memberKind As String, adding As Boolean
            Select Case Action
                Case JobAction.AddMailboxToGroup : memberKind = "mailbox" : adding = True
                Case JobAction.RemoveMailboxFromGroup : memberKind = "mailbox" : adding = False
                Case JobAction.AddContactToGroup, JobAction.AddMailUserToGroup : memberKind = "contact" : adding = True
                Case JobAction.RemoveContactFromGroup, JobAction.RemoveMailUserFromGroup : memberKind = "contact" : adding = False
                Case JobAction.AddGroupToGroup : memberKind = "group" : adding = True
                Case JobAction.RemoveGroupFromGroup : memberKind = "group" : adding = False
                ' Any action value not listed fails the job through this exception.
                Case Else : Throw New InvalidOperationException("Unknown Exchange job action " & CInt(Action) & ".")
            End Select
            Dim recipients As List(Of EM.Recipient) = EM.LoadRecipients(Org)
            ' For member jobs, Comments holds the group's id and AccountId the member's id.
            Dim groupId As Integer = DBCore.General.ToInt(Job("Comments"))
            ' Both searches use one list and match on kind as well as id, so a group and a mailbox
            ' sharing an id are not confused.
            Dim group As EM.Recipient = recipients.Find(Function(r) r.Kind = "group" AndAlso r.Id = groupId)
            Dim member As EM.Recipient = recipients.Find(Function(r) r.Kind = memberKind AndAlso r.Id = accountId)
            If group Is Nothing Then Throw New InvalidOperationException("The group " & groupId & " no longer exists.")
            If member Is Nothing Then Throw New InvalidOperationException("The " & memberKind & " " & accountId & " no longer exists.")
            If adding Then
                EM.AddGroupMemberNow(Org, group, member)
                Return member.Address & " added to " & group.Address & "."
            End If
            EM.RemoveGroupMemberNow(Org, group, member)
            Return member.Address & " removed from " & group.Address & "."
        End Function

        ''' <summary>
        ''' A PST job: the first run makes the export or import request on the mailbox's server (the job's
        ''' Comments hold "bad item limit↝addresses"); later runs record the request's state. A cancelled
        ''' request ends the job; a failed one is recorded Suspended and waits, as a suspended one does, to be resumed.
        ''' </summary>
        Private Shared Sub ProcessPSTJob(ByVal Org As EM.OrganizationContext, ByVal Job As DataRow, ByVal Action As JobAction)
            Dim jobId As String = Job("JobId").ToString()
            Dim mailbox As EM.MailboxRecord = EM.OpenMailbox(Org, CInt(Job("AccountId")))
            ' pst stays Nothing until a PST job exists for this job, which marks the first run.
            Dim pst As DataRow = Nothing
            Try
                ' Only the "No records found" DataException is ignored. Any other error reaches
                ' ProcessJobs and fails the job.
                pst = DBCore.Exchange2007.Standalone.GetPSTJobByJobId(jobId).Rows(0)
            Catch ex As DataException When ex.Message.Contains("No records found")
            End Try

            If pst Is Nothing Then
                ' Only the text before the first ↝ is read. For example, Comments "50↝a@x" gives a
                ' limit of 50.
                Dim badItemLimit As Integer = DBCore.General.ToInt(Job("Comments").ToString().Split("↝"c)(0).Trim())
                Dim requestName As String = DBCore.Exchange2007.Standalone.GetPSTRequestName(jobId)
                Dim filePath As String = "PST\" & mailbox.UPN & "\" & requestName & ".pst"
                DBCore.Exchange2007.Standalone.NewMailboxPSTRequest(jobId, mailbox.MailboxId, Org.SGMemberId, CInt(Action), mailbox.UPN, filePath, badItemLimit)
                ' Setting Running makes later calls follow this request instead of creating
                ' another.
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Running),
                    If(Action = JobAction.ExportPST, "Export", "Import") & " request " & requestName & " queued for " & mailbox.UPN & ".")
                Return
            End If

            ' A cancelled request ends the group job Completed, not Failed, with the PST job's own
            ' comments.
            If CInt(pst("Status")) = CInt(PSTStatus.Cancelled) Then
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Completed), pst("StatusComments").ToString())
                Return
            End If
            Dim request As JObject = DBCore.Exchange2007.Standalone.GetMailboxPSTRequest(CInt(Action), jobId, mailbox.UPN)
            ' Without the request there is nothing left to follow, so both records are closed.
            If request Is Nothing Then
                DBCore.Exchange2007.Standalone.UpdatePSTJobStatus(jobId, PSTStatus.Completed_with_errors, "The request is no longer on the server.")
                DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Failed), "The request is no longer on the server.")
                Return
            End If
            Dim serverStatus As String = RemoteServer.RemoteServerClient.TextOf(request, "status")
            ' The status is compared without regard to case, so "InProgress" lands in the first
            ' case.
            Select Case serverStatus.ToLowerInvariant()
                Case "queued", "inprogress"
                    ' Enum.Parse ignoring case turns the server's text into the PSTStatus member
                    ' of the same name.
                    DBCore.Exchange2007.Standalone.UpdatePSTJobStatus(jobId, CType([Enum].Parse(GetType(PSTStatus), serverStatus, True), PSTStatus), serverStatus)
                    DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Running), "The request is " & serverStatus & ".")
                Case "suspended"
                    DBCore.Exchange2007.Standalone.UpdatePSTJobStatus(jobId, PSTStatus.Suspended, serverStatus)
                    ' Waiting passes ProcessJobs' tests, so the next call polls the request again.
                    DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Waiting), "The request is suspended.")
                Case "completed", "completedwithwarning"
                    Dim withErrors As Boolean = serverStatus.ToLowerInvariant() = "completedwithwarning"
                    DBCore.Exchange2007.Standalone.UpdatePSTJobStatus(jobId, If(withErrors, PSTStatus.Completed_with_errors, PSTStatus.Completed), serverStatus)
                    ' Usage is recorded only on completion: 1 for an export, 2 for an import, with
                    ' the request's size.
                    DBCore.Exchange2007.Standalone.Insert_PSTQuotaUsageRecord(mailbox.MailboxId, If(Action = JobAction.ExportPST, 1, 2), EM.Number(request, "sizeMB"))
                    DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Completed), "The request completed" & If(withErrors, " with warnings.", "."))
                ' Any other status is recorded as Suspended with the server's reason. The group
                ' job is left Waiting, to be polled again rather than failed.
                Case Else
                    Dim reason As String = RemoteServer.RemoteServerClient.TextOf(request, "failureMessage")
                    DBCore.Exchange2007.Standalone.UpdatePSTJobStatus(jobId, PSTStatus.Suspended, serverStatus & " " & reason)
                    DBCore.Exchange2007.Standalone.UpdateExchangeGroupJobStatus(Nothing, jobId, CInt(JobStatus.Waiting), "The request " & serverStatus & ": " & reason)
            End Select
        End Sub

    End Class

End Namespace
