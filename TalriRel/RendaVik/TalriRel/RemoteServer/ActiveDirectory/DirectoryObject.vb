Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.RemoteServer.ActiveDirectory

    ''' <summary>
    ''' A user of a hosted directory as its server reports it (HostedDirectory.Bind).
    ''' </summary>
    Public Class DirectoryObject

        ''' <summary>
        ''' True when the account is enabled and may sign in.
        ''' </summary>
        Public ReadOnly Property IsEnabled As Boolean

        ''' <summary>
        ''' The user from the object the directory's agent answered ("enabled": true or false).
        ''' </summary>
        Friend Sub New(ByVal AgentObject As JObject)
            Dim enabled As Boolean
            IsEnabled = Boolean.TryParse(RemoteServerClient.TextOf(AgentObject, "enabled"), enabled) AndAlso enabled
        End Sub

    End Class

End Namespace
