Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.RemoteServer

    ''' <summary>
    ''' The panel's connection to the agent of one remote server (DBCore.Common.ConnectToRemoteServer), for
    ''' what concerns the server's agent software itself.
    ''' </summary>
    Public Class Remoting

        Private ReadOnly _agent As RemoteServerClient

        ''' <summary>
        ''' A connection to the agent at the given address; nothing is sent until a member is called.
        ''' </summary>
        Public Sub New(ByVal Url As String)
            _agent = New RemoteServerClient(Url)
        End Sub

        ''' <summary>
        ''' True when the server's agent software is older than this panel's build (Utility.CoreBuild), or
        ''' reports no version it can be compared by. An agent that cannot be reached throws
        ''' RemoteServerException.
        ''' </summary>
        Public Function IsUpdateRequiredOnRemote() As Boolean
            Dim info As JObject = _agent.Send("info", New JObject())
            Dim remoteVersion As Version = Nothing
            If Not Version.TryParse(RemoteServerClient.TextOf(info, "version"), remoteVersion) Then Return True
            Return remoteVersion < Version.Parse(Utility.Utility.CoreBuild())
        End Function

    End Class

End Namespace
