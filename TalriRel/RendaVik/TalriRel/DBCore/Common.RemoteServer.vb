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

#End Region

    End Class

End Namespace
