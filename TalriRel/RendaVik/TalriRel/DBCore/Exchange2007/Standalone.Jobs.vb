Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' Exchange group jobs (HB_tblExchangeGroupJobs), and the PST export and import requests of the
    ''' mailbox servers (HB_tblExchangePSTFiles) with the storage they take up (HB_tblExchangePSTQuotaUsage).
    ''' The requests themselves are the servers': they are made, suspended, resumed and removed through the
    ''' agent of the job's organisation (GetOrganizationAgent) as objects of kind
    ''' "mailboxexportrequest" or "mailboximportrequest", named "UPN\J&lt;job id without dashes&gt;".
    ''' </summary>
    Partial Public Class Standalone

#Region "Group jobs"

        ''' <summary>
        ''' Queues a group job (status Pending) and returns its JobId (a new GUID). ActionType is the job's
        ''' action (DBCore.Constants.ExchangeJobActionType), AccountId the mailbox, contact or group it acts
        ''' on, Comments its argument (e.g. the group a member joins).
        ''' </summary>
        Public Shared Function Insert_ExchangeGroupJobs(ByVal JobText As String, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ExchHostingId As String,
                                                        ByVal OrganizationId As String, ByVal AccountId As String, ByVal ActionType As Integer,
                                                        ByVal ScheduledDate As Date, ByVal ActionBy As String, ByVal Comments As String,
                                                        ByVal AccountType As Constants.ExchangeGroupActionsAccountType, ByVal JobDescription As String) As String
            Dim jobId As String = Guid.NewGuid().ToString("D").ToUpperInvariant()
            General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblExchangeGroupJobs (JobId, JobText, CompanyId, CustomerId, ExchHostingId, OrganizationId, AccountId, AccountType, ActionType, " &
                "ScheduledDate, ActionBy, Comments, JobDescription, StatusId) VALUES (@JobId, @JobText, @CompanyId, @CustomerId, @ExchHostingId, @OrganizationId, " &
                "@AccountId, @AccountType, @ActionType, @ScheduledDate, @ActionBy, @Comments, @JobDescription, @StatusId)",
                General.Param("@JobId", jobId), General.Param("@JobText", If(JobText, String.Empty)),
                General.Param("@CompanyId", General.ToInt(CompanyId)), General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@ExchHostingId", General.ToInt(ExchHostingId)), General.Param("@OrganizationId", General.ToInt(OrganizationId)),
                General.Param("@AccountId", General.ToInt(AccountId)), General.Param("@AccountType", CInt(AccountType)),
                General.Param("@ActionType", ActionType), General.Param("@ScheduledDate", ScheduledDate),
                General.Param("@ActionBy", If(ActionBy, String.Empty)), General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@JobDescription", If(JobDescription, String.Empty)),
                General.Param("@StatusId", CInt(Constants.GroupOperationStatus.Pending)))
            Return jobId
        End Function

        ''' <summary>
        ''' Sets a job's ActionData (how the job is to be carried out, e.g. "Normal").
        ''' </summary>
        Public Shared Sub UpdatExchangeGroupJobActionData(ByVal Cmd As SqlCommand, ByVal JobId As String, ByVal ActionData As String)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblExchangeGroupJobs SET ActionData = @ActionData, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@ActionData", If(ActionData, String.Empty)), General.Param("@JobId", If(JobId, String.Empty)))
        End Sub

        ''' <summary>
        ''' Records a job's state (GroupOperationStatus value) and what its last run said.
        ''' </summary>
        Public Shared Sub UpdateExchangeGroupJobStatus(ByVal Cmd As SqlCommand, ByVal JobId As String, ByVal StatusId As Integer, ByVal LastLogEntry As String)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeGroupJobs SET StatusId = @StatusId, LastLogEntry = @LastLogEntry, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@StatusId", StatusId), General.Param("@LastLogEntry", If(LastLogEntry, String.Empty)), General.Param("@JobId", If(JobId, String.Empty)))
        End Sub

        ''' <summary>
        ''' A job: every HB_tblExchangeGroupJobs column. Throws an exception whose message contains
        ''' "No record found" when there is no such job.
        ''' </summary>
        Public Shared Function GetJob(ByVal JobId As String) As DataTable
            Dim table As DataTable = General.FillTable(Nothing, "Job", "SELECT * FROM HB_tblExchangeGroupJobs WHERE JobId = @JobId",
                General.Param("@JobId", If(JobId, String.Empty)))
            If table.Rows.Count = 0 Then Throw New DataException("No record found: Exchange job " & JobId & ".")
            Return table
        End Function

#End Region

#Region "PST requests"

        ''' <summary>
        ''' The PST request of a job: PSTFileId, JobId, MailboxId, SGMemberId, JobType (53 export, 63 import),
        ''' RequestName, FilePath, Status (MailboxPSTJobStatus), StatusComments, CancelledBy. Throws an
        ''' exception whose message contains "No records found" when the job has none.
        ''' </summary>
        Public Shared Function GetPSTJobByJobId(ByVal JobId As String) As DataTable
            Dim table As DataTable = General.FillTable(Nothing, "PSTJob",
                "SELECT PSTFileId, JobId, MailboxId, SGMemberId, JobType, RequestName, FilePath, Status, StatusComments, CancelledBy " &
                "FROM HB_tblExchangePSTFiles WHERE JobId = @JobId ORDER BY PSTFileId DESC",
                General.Param("@JobId", If(JobId, String.Empty)))
            If table.Rows.Count = 0 Then Throw New DataException("No records found: PST request of job " & JobId & ".")
            Return table
        End Function

        ''' <summary>
        ''' The name of the server request of a job's PST export or import: "J" and the job id without dashes.
        ''' </summary>
        Public Shared Function GetPSTRequestName(ByVal JobId As String) As String
            Return "J" & JobId.Replace("-", "")
        End Function

        ''' <summary>
        ''' Makes the PST export (JobType 53) or import (63) request of a job on the mailbox's server (status
        ''' Queued) and records it as Queued. FilePath is where the PST file is written or read on the server.
        ''' </summary>
        Public Shared Sub NewMailboxPSTRequest(ByVal JobId As String, ByVal MailboxId As Integer, ByVal SGMemberId As Integer, ByVal JobType As Integer,
                                               ByVal UPN As String, ByVal FilePath As String, ByVal BadItemLimit As Integer)
            Dim requestName As String = GetPSTRequestName(JobId)
            Dim server As New SGMember(CStr(SGMemberId), True)
            JobAgent(JobId).CreateObject(PSTRequestKind(JobType), UPN & "\" & requestName, New JObject(
                New JProperty("mailbox", UPN), New JProperty("name", requestName), New JProperty("filePath", FilePath),
                New JProperty("server", server.ServerFQDN), New JProperty("badItemLimit", BadItemLimit), New JProperty("status", "Queued")))
            General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblExchangePSTFiles (JobId, MailboxId, SGMemberId, JobType, RequestName, FilePath, Status, StatusComments) " &
                "VALUES (@JobId, @MailboxId, @SGMemberId, @JobType, @RequestName, @FilePath, @Status, @StatusComments)",
                General.Param("@JobId", JobId), General.Param("@MailboxId", MailboxId), General.Param("@SGMemberId", SGMemberId),
                General.Param("@JobType", JobType), General.Param("@RequestName", requestName), General.Param("@FilePath", FilePath),
                General.Param("@Status", CInt(Constants.MailboxPSTJobStatus.Queued)), General.Param("@StatusComments", "Queued"))
        End Sub

        ''' <summary>
        ''' The state of a job's PST request on its server (its "status", e.g. Queued, InProgress, Suspended,
        ''' Completed, CompletedWithWarning, Failed) with the object the server keeps; Nothing when the server
        ''' has no such request.
        ''' </summary>
        Public Shared Function GetMailboxPSTRequest(ByVal JobType As Integer, ByVal JobId As String, ByVal UPN As String) As JObject
            Return JobAgent(JobId).FindObject(PSTRequestKind(JobType), UPN & "\" & GetPSTRequestName(JobId))
        End Function

        ''' <summary>
        ''' Records the state of a job's PST request: Status (MailboxPSTJobStatus) and what the server said.
        ''' </summary>
        Public Shared Sub UpdatePSTJobStatus(ByVal JobId As String, ByVal Status As Constants.MailboxPSTJobStatus, ByVal StatusComments As String)
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblExchangePSTFiles SET Status = @Status, StatusComments = @StatusComments, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@Status", CInt(Status)), General.Param("@StatusComments", If(StatusComments, String.Empty)), General.Param("@JobId", JobId))
        End Sub

        ''' <summary>
        ''' Suspends a job's PST export request on the server (MemberServer: its SGMemberId); the request must be
        ''' queued or in progress. Records it as Suspended.
        ''' </summary>
        Public Shared Sub SuspendMailboxExportRequest(ByVal MemberServer As String, ByVal JobId As String, ByVal UPN As String)
            ChangePSTRequest(Constants.ExchangeJobActionType.ExportPST, JobId, UPN, "Suspended", {"Queued", "InProgress"}, Constants.MailboxPSTJobStatus.Suspended)
        End Sub

        ''' <summary>
        ''' Suspends a job's PST import request on the server, as SuspendMailboxExportRequest.
        ''' </summary>
        Public Shared Sub SuspendMailboxImportRequest(ByVal MemberServer As String, ByVal JobId As String, ByVal UPN As String)
            ChangePSTRequest(Constants.ExchangeJobActionType.ImportPST, JobId, UPN, "Suspended", {"Queued", "InProgress"}, Constants.MailboxPSTJobStatus.Suspended)
        End Sub

        ''' <summary>
        ''' Resumes a job's suspended or failed PST export request on the server (queued again). Records it as
        ''' Queued.
        ''' </summary>
        Public Shared Sub ResumeMailboxExportRequest(ByVal MemberServer As String, ByVal JobId As String, ByVal UPN As String)
            ChangePSTRequest(Constants.ExchangeJobActionType.ExportPST, JobId, UPN, "Queued", {"Suspended", "Failed"}, Constants.MailboxPSTJobStatus.Queued)
        End Sub

        ''' <summary>
        ''' Resumes a job's suspended or failed PST import request on the server, as ResumeMailboxExportRequest.
        ''' </summary>
        Public Shared Sub ResumeMailboxImportRequest(ByVal MemberServer As String, ByVal JobId As String, ByVal UPN As String)
            ChangePSTRequest(Constants.ExchangeJobActionType.ImportPST, JobId, UPN, "Queued", {"Suspended", "Failed"}, Constants.MailboxPSTJobStatus.Queued)
        End Sub

        Private Shared Sub ChangePSTRequest(ByVal JobType As Integer, ByVal JobId As String, ByVal UPN As String, ByVal NewStatus As String,
                                            ByVal FromStatuses As String(), ByVal Recorded As Constants.MailboxPSTJobStatus)
            Dim condition As New JObject(New JProperty("status", New JArray(FromStatuses)))
            JobAgent(JobId).ChangeObject(PSTRequestKind(JobType), UPN & "\" & GetPSTRequestName(JobId),
                New JObject(New JProperty("status", NewStatus)), condition)
            UpdatePSTJobStatus(JobId, Recorded, NewStatus)
        End Sub

        ''' <summary>
        ''' Cancels a job's PST export: with RemoveRequest the request is removed from the server (one the
        ''' server no longer has is taken as removed); the request is recorded as Cancelled by AuditAccount with
        ''' the comment, and the job as done.
        ''' </summary>
        Public Shared Sub CancelMailboxPstExportJob(ByVal JobId As String, ByVal UPN As String, ByVal AuditAccount As String, ByVal Comment As String, ByVal RemoveRequest As Boolean)
            CancelPSTJob(Constants.ExchangeJobActionType.ExportPST, JobId, UPN, AuditAccount, Comment, RemoveRequest)
        End Sub

        ''' <summary>
        ''' Cancels a job's PST import, as CancelMailboxPstExportJob. Without a UPN the mailbox of the job's
        ''' PST request is used.
        ''' </summary>
        Public Shared Sub CancelMailboxPstImportJob(ByVal JobId As String, ByVal UPN As String, ByVal AuditAccount As String, ByVal Comment As String, ByVal RemoveRequest As Boolean)
            CancelPSTJob(Constants.ExchangeJobActionType.ImportPST, JobId, UPN, AuditAccount, Comment, RemoveRequest)
        End Sub

        Private Shared Sub CancelPSTJob(ByVal JobType As Integer, ByVal JobId As String, ByVal UPN As String, ByVal AuditAccount As String, ByVal Comment As String, ByVal RemoveRequest As Boolean)
            If String.IsNullOrEmpty(UPN) Then UPN = PSTRequestMailboxUPN(JobId)
            If RemoveRequest AndAlso Not String.IsNullOrEmpty(UPN) Then
                Dim agent As RemoteServer.RemoteServerClient = JobAgent(JobId)
                Dim kind As String = PSTRequestKind(JobType)
                If agent.FindObject(kind, UPN & "\" & GetPSTRequestName(JobId)) IsNot Nothing Then agent.RemoveObject(kind, UPN & "\" & GetPSTRequestName(JobId))
            End If
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblExchangePSTFiles SET Status = @Status, StatusComments = @Comment, CancelledBy = @CancelledBy, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@Status", CInt(Constants.MailboxPSTJobStatus.Cancelled)), General.Param("@Comment", If(Comment, String.Empty)),
                General.Param("@CancelledBy", If(AuditAccount, String.Empty)), General.Param("@JobId", JobId))
            UpdateExchangeGroupJobStatus(Nothing, JobId, CInt(Constants.GroupOperationStatus.Completed), If(Comment, String.Empty))
        End Sub

        ''' <summary>
        ''' Removes a job's exported PST file from the server, and with RemoveRequest the export request too;
        ''' records the request as Cancelled by AuditAccount with the comment.
        ''' </summary>
        Public Shared Sub RemovePSTFile(ByVal JobId As String, ByVal AuditAccount As String, ByVal Comment As String, ByVal RemoveRequest As Boolean)
            Dim row As DataRow = GetPSTJobByJobId(JobId).Rows(0)
            Dim agent As RemoteServer.RemoteServerClient = JobAgent(JobId)
            Dim filePath As String = row("FilePath").ToString()
            If filePath.Length > 0 AndAlso agent.FindObject("file", filePath) IsNot Nothing Then agent.RemoveObject("file", filePath)
            Dim upn As String = PSTRequestMailboxUPN(JobId)
            Dim kind As String = PSTRequestKind(CInt(row("JobType")))
            If RemoveRequest AndAlso upn.Length > 0 AndAlso agent.FindObject(kind, upn & "\" & GetPSTRequestName(JobId)) IsNot Nothing Then
                agent.RemoveObject(kind, upn & "\" & GetPSTRequestName(JobId))
            End If
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblExchangePSTFiles SET Status = @Status, StatusComments = @Comment, CancelledBy = @CancelledBy, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@Status", CInt(Constants.MailboxPSTJobStatus.Cancelled)), General.Param("@Comment", If(Comment, String.Empty)),
                General.Param("@CancelledBy", If(AuditAccount, String.Empty)), General.Param("@JobId", JobId))
        End Sub

        ''' <summary>
        ''' Deletes a job with its PST request records.
        ''' </summary>
        Public Shared Sub RemovePSTJobById(ByVal JobId As String)
            General.ExecuteNonQuery(Nothing, "DELETE FROM HB_tblExchangePSTFiles WHERE JobId = @JobId", General.Param("@JobId", JobId))
            General.ExecuteNonQuery(Nothing, "DELETE FROM HB_tblExchangeGroupJobs WHERE JobId = @JobId", General.Param("@JobId", JobId))
        End Sub

        ''' <summary>
        ''' Records the PST storage a mailbox's export (UsageType 1) or import (2) takes up.
        ''' </summary>
        Public Shared Sub Insert_PSTQuotaUsageRecord(ByVal MailboxId As Integer, ByVal UsageType As Integer, ByVal SizeMB As Integer)
            General.ExecuteNonQuery(Nothing, "INSERT INTO HB_tblExchangePSTQuotaUsage (MailboxId, UsageType, SizeMB) VALUES (@MailboxId, @UsageType, @SizeMB)",
                General.Param("@MailboxId", MailboxId), General.Param("@UsageType", UsageType), General.Param("@SizeMB", SizeMB))
        End Sub

        ''' <summary>
        ''' Deletes the PST storage records of a mailbox's exports (UsageType 1) or imports (2).
        ''' </summary>
        Public Shared Sub Delete_PSTQuotaUsageRecord(ByVal MailboxId As String, ByVal UsageType As Integer)
            General.ExecuteNonQuery(Nothing, "DELETE FROM HB_tblExchangePSTQuotaUsage WHERE MailboxId = @MailboxId AND UsageType = @UsageType",
                General.Param("@MailboxId", General.ToInt(MailboxId)), General.Param("@UsageType", UsageType))
        End Sub

        ''' <summary>
        ''' The agent of the servers of a job's organisation.
        ''' </summary>
        Private Shared Function JobAgent(ByVal JobId As String) As RemoteServer.RemoteServerClient
            Return GetOrganizationAgent(General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT OrganizationId FROM HB_tblExchangeGroupJobs WHERE JobId = @JobId", General.Param("@JobId", If(JobId, String.Empty)))))
        End Function

        Private Shared Function PSTRequestKind(ByVal JobType As Integer) As String
            Return If(JobType = Constants.ExchangeJobActionType.ImportPST, "mailboximportrequest", "mailboxexportrequest")
        End Function

        Private Shared Function PSTRequestMailboxUPN(ByVal JobId As String) As String
            Return General.ToText(General.ExecuteScalar(Nothing,
                "SELECT TOP 1 m.UPN FROM HB_tblExchangePSTFiles p INNER JOIN HB_tblExchangeMailboxes m ON m.MailboxId = p.MailboxId WHERE p.JobId = @JobId",
                General.Param("@JobId", JobId)))
        End Function

#End Region

    End Class

End Namespace
