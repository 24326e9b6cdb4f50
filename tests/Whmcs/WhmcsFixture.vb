Imports System.IO
Imports RendaVik.TalriRel.RemoteServer

''' <summary>
''' The API's database (ApiFixture) and the remote agent stand-in (stubs/RemoteAgent), reporting agent software
''' version 1.0.0.0, as the remote server of the update check and as OSS spam-filter server 7, whose security key is
''' "oss-key"; and the MimeCast API's stand-in (stubs/MimeCast, its shipped keys), which company 1's MimeCast API
''' settings reach through appSetting MimeCastAPIURL.
''' </summary>
Public Class WhmcsFixture
    Inherits ApiFixture
    Implements IDisposable

    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-whmcs-" & Guid.NewGuid().ToString("N") & ".json")

    Public ReadOnly Property Agent As StandInProcess
    Public ReadOnly Property Host As RemoteServerClient
    Public ReadOnly Property AgentUrl As String
    Public ReadOnly Property MimeCast As StandInProcess

    Public Sub New()
        Agent = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent"), $"--store ""{_store}"" --version 1.0.0.0")
        AgentUrl = $"http://127.0.0.1:{Agent.Port}/"
        Host = New RemoteServerClient(AgentUrl)
        Execute("SET IDENTITY_INSERT HB_tblSpamFilterServers ON; INSERT INTO HB_tblSpamFilterServers (ServerId, ServerName, ServerType, AgentURL, SecurityKey) " &
                "VALUES (7, N'OSS1', N'OSS', @p0, @p1); SET IDENTITY_INSERT HB_tblSpamFilterServers OFF", AgentUrl, RendaVik.TalriRel.Utility.Utility.Encrypt("oss-key"))
        MimeCast = New StandInProcess("MimeCast stand-in", StandInProcess.BuiltDll("MimeCast"), "")
        PanelFixture.SetAppSetting("MimeCastAPIURL", $"http://127.0.0.1:{MimeCast.Port}/")
        Execute("INSERT INTO HB_tblMimeCastAPISettings (CompanyId, AccessKey, SecretKey) VALUES (1, N'talrirel-access', @p0)",
                RendaVik.TalriRel.Utility.Utility.Encrypt("talrirel-secret"))
    End Sub

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        MimeCast.Dispose()
        DisposeWithAgent(Agent, _store)
    End Sub
End Class
