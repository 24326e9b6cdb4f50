Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore.SPAMFilters

    ''' <summary>
    ''' The spam-filter servers the panel provisions mail domains on (HB_tblSpamFilterServers), reached
    ''' through their agents.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' Asks the OSS spam-filter server that holds this security key to re-initialise: its agent is
        ''' given a "reinit" job. The key is the server's shared secret (stored encrypted); a key that
        ''' matches no active OSS server throws UnauthorizedAccessException, an agent that cannot be
        ''' reached RemoteServerException.
        ''' </summary>
        Public Shared Sub InitiateReinitOnOSSServer(ByVal SecurityKey As String)
            If String.IsNullOrEmpty(SecurityKey) Then Throw New UnauthorizedAccessException("The security key is missing.")
            Dim server As DataTable = General.FillTable(Nothing, "Server",
                "SELECT TOP 1 ServerId, ServerName, AgentURL FROM HB_tblSpamFilterServers " &
                "WHERE ServerType = N'OSS' AND IsActive = 1 AND SecurityKey = @SecurityKey ORDER BY ServerId",
                General.Param("@SecurityKey", Utility.Utility.Encrypt(SecurityKey)))
            If server.Rows.Count = 0 Then Throw New UnauthorizedAccessException("The security key matches no spam-filter server.")

            Dim agent As New RemoteServer.RemoteServerClient(server.Rows(0)("AgentURL").ToString())
            agent.CreateObject("reinit", Nothing, New JObject From {
                {"server", server.Rows(0)("ServerName").ToString()},
                {"requestedAt", Date.UtcNow.ToString("o")}}, True)
            General.ExecuteNonQuery(Nothing, "UPDATE HB_tblSpamFilterServers SET LastReinitDate = GETDATE() WHERE ServerId = @ServerId",
                                    General.Param("@ServerId", CInt(server.Rows(0)("ServerId"))))
        End Sub

    End Class

End Namespace
