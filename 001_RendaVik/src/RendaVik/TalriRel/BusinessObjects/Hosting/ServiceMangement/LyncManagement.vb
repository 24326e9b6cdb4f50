Imports Newtonsoft.Json.Linq
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A company's Skype for Business subscription, managed on the Skype server it is hosted on
    ''' (HB_tblLyncHosting, HB_tblLyncServers) through the server's agent.
    ''' </summary>
    Public Class LyncManagement

        Private ReadOnly _agent As RemoteServer.RemoteServerClient

        ''' <summary>
        ''' The company's Skype for Business subscription HostingId. One that is not the company's, or
        ''' not hosted on an active server, throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub New(ByVal CompanyId As Integer, ByVal HostingId As Integer)
            Dim agentUrl As Object = General.ExecuteScalar(Nothing,
                "SELECT v.AgentURL FROM HB_tblSubscriptions s INNER JOIN HB_tblLyncHosting h ON h.SubscriptionId = s.Id " &
                "INNER JOIN HB_tblLyncServers v ON v.ServerId = h.ServerId " &
                "WHERE s.Id = @HostingId AND s.CompanyId = @CompanyId AND s.PackageTypeId = @PackageTypeId AND s.IsCancelled = 0 AND v.IsActive = 1",
                General.Param("@HostingId", HostingId), General.Param("@CompanyId", CompanyId),
                General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.Lync)))
            If agentUrl Is Nothing Then
                Throw New ArgumentOutOfRangeException(NameOf(HostingId), HostingId, "Subscription " & HostingId & " is not an active Skype for Business subscription of the company.")
            End If
            _agent = New RemoteServer.RemoteServerClient(agentUrl.ToString())
        End Sub

        ''' <summary>
        ''' The state of a job the Skype server runs for a group action (e.g. "Completed"). A job the
        ''' server does not know throws ArgumentException.
        ''' </summary>
        Public Function GetJobStatus(ByVal JobId As String) As String
            If String.IsNullOrWhiteSpace(JobId) Then Throw New ArgumentNullException(NameOf(JobId))
            Dim job As JObject = _agent.FindObject("job", JobId.Trim())
            If job Is Nothing Then Throw New ArgumentException("The server knows no job " & JobId & ".")
            Return RemoteServer.RemoteServerClient.TextOf(job, "jobState")
        End Function

    End Class

End Namespace
