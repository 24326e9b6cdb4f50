Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit

''' <summary>
''' The remote-server hooks through TalriRelService: the update check of a remote server against its agent, and the OSS
''' spam-filter server's re-initialisation behind its security key.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class RemoteHooksTests
    Implements IClassFixture(Of WhmcsFixture)

    Private ReadOnly _db As WhmcsFixture

    Public Sub New(db As WhmcsFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' The service takes the URL with "~server" appended, encrypted as one string. It answers with
    ''' JSON whose "Status" and "required" members the tests read.
    ''' </summary>
    Private Function UpdateCheck(url As String) As JObject
        Return JObject.Parse(_db.Service().isUpdateRequiredOnRemote(RendaVik.TalriRel.Utility.Utility.Encrypt(url & "~server")))
    End Function

    <Fact>
    Public Sub AnAgentOlderThanThePanelNeedsAnUpdateAndACurrentOneDoesNot()
        Assert.True(UpdateCheck(_db.AgentUrl)("required").Value(Of Boolean))
        _db.Host.ChangeObject("agent", "self", New JObject(New JProperty("version", RendaVik.TalriRel.Utility.Utility.CoreBuild())))
        Try
            Dim current = UpdateCheck(_db.AgentUrl)
            Assert.Equal("success", current("Status").ToString())
            Assert.False(current("required").Value(Of Boolean))
        Finally
            _db.Host.ChangeObject("agent", "self", New JObject(New JProperty("version", "1.0.0.0")))
        End Try
        ' The fixture runs no agent at port 1, so the check answers with an "error" status rather
        ' than throwing.
        Assert.Equal("error", UpdateCheck("http://127.0.0.1:1/")("Status").ToString())
    End Sub

    <Fact>
    Public Sub OnlyTheServersSecurityKeyStartsAReinit()
        ' Reinit objects are counted first, so the later counts hold whatever earlier tests
        ' recorded.
        Dim before = _db.Host.ListObjects("reinit").Count
        Assert.NotEqual(Resources.Content.EGN0000011, _db.Service().InitiateReinitOnOSSServer("wrong-key"))
        Assert.Equal(before, _db.Host.ListObjects("reinit").Count)

        ' Only the key stored for server 7 starts a reinit, and the record it adds names that
        ' server.
        Assert.Equal(Resources.Content.EGN0000011, _db.Service().InitiateReinitOnOSSServer("oss-key"))
        Dim reinits = _db.Host.ListObjects("reinit")
        Assert.Equal(before + 1, reinits.Count)
        Assert.Equal("OSS1", RemoteServerClient.TextOf(reinits.Last(), "server"))
    End Sub
End Class
