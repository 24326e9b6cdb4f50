Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Common

#Region "Remote servers"

        ''' <summary>
        ''' A connection to the agent of the remote server at the given address (http://host:port/, or a bare
        ''' host taken as http://host/). A malformed address throws ArgumentException; the agent is first
        ''' contacted by the member called on the connection.
        ''' </summary>
        Public Shared Function ConnectToRemoteServer(ByVal Url As String) As RemoteServer.Remoting
            Return New RemoteServer.Remoting(Url)
        End Function

        ''' <summary>
        ''' The web.config setting holding the address of the agent of the hosting Active Directory and
        ''' Exchange servers.
        ''' </summary>
        Public Const RemoteAgentUrlSetting As String = "RemoteAgentURL"

        ''' <summary>
        ''' A client of the agent of the hosting Active Directory and Exchange servers, at the address of
        ''' web.config RemoteAgentURL. A missing setting throws ConfigurationErrorsException.
        ''' </summary>
        Public Shared Function GetDirectoryServerAgent() As RemoteServer.RemoteServerClient
            Dim url As String = ConfigurationManager.AppSettings(RemoteAgentUrlSetting)
            If String.IsNullOrWhiteSpace(url) Then
                Throw New ConfigurationErrorsException("The setting """ & RemoteAgentUrlSetting & """ (the address of the directory and mail servers' agent) is missing from web.config.")
            End If
            Return New RemoteServer.RemoteServerClient(url)
        End Function

#End Region

    End Class

End Namespace
