Imports System.IO
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports Xunit

''' <summary>
''' The Exchange transport agent of a known server fetches a mailbox's e-mail signature through
''' ExTAgent.GetSignature, behind the Mailbox Signature Licence gate.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ExTAgentTests
    Implements IClassFixture(Of ExTAgentTests.SignatureFixture)

    ''' <summary>
    ''' The agent's key in plain text. The fixture stores it encrypted against EX1, and Ask encrypts
    ''' the request with it, so using this same constant on both sides is what lets the server be
    ''' matched.
    ''' </summary>
    Private Const SecureKey = "server-key-of-EX1"

    ''' <summary>A server group of domain HOSTED whose server EX1 (at 127.0.0.1) runs the agent, and a signature given to ann@acme.example.</summary>
    Public Class SignatureFixture
        Inherits PanelFixture

        Public Sub New()
            Execute("SET IDENTITY_INSERT HB_tblADDomains ON; INSERT INTO HB_tblADDomains (ADDomainId, DomainName, DomainNETBIOS, ADLogin, ADPassword) " &
                    "VALUES (9, N'hosted.example', N'HOSTED', @p0, @p1); SET IDENTITY_INSERT HB_tblADDomains OFF", Utility.Encrypt("Svc-Exchange"), Utility.Encrypt("Svc-Pass-1"))
            Execute("SET IDENTITY_INSERT HB_tblExchangeServerGroups ON; INSERT INTO HB_tblExchangeServerGroups (ServerGroupId, ServerGroupName, ADDomainId) " &
                    "VALUES (9, N'Exchange 1', 9); SET IDENTITY_INSERT HB_tblExchangeServerGroups OFF")
            Execute("INSERT INTO HB_tblExchangeSignatureServers (ServerGroupId, ServerName, ServerIP, SecureKey) VALUES (9, N'EX1', N'127.0.0.1', @p0)", Utility.Encrypt(SecureKey))
            Execute("SET IDENTITY_INSERT HB_tblMailboxSignatures ON; INSERT INTO HB_tblMailboxSignatures (SignatureId, ServerGroupId, HTMLSignature, TextSignature) " &
                    "VALUES (9, 9, N'<p>%%DisplayName%% &lt;%%Email%%&gt; via %%ServerIP%%</p>', N'-- %%DisplayName%%'); SET IDENTITY_INSERT HB_tblMailboxSignatures OFF")
            Execute("INSERT INTO HB_tblMailboxSignatureUsers (SignatureId, Email) VALUES (9, N'ann@acme.example')")
            Execute("INSERT INTO HB_tblADUsers (ADDomainId, UPName, DisplayName) VALUES (9, N'ann@acme.example', N'Ann O''Neil')")
        End Sub
    End Class

    Private ReadOnly _panel As SignatureFixture

    Public Sub New(panel As SignatureFixture)
        _panel = panel
    End Sub

    ''' <summary>Asks as the agent does (JSON encrypted with its key, Base64), with the licence values of the session given; the log lines written meanwhile come back in log.</summary>
    Private Shared Function Ask(licensed As Boolean, licences As String, key As String, ByRef log As String) As String
        ' Gives the call a request context whose session the service reads the licence values
        ' from.
        Dim request As New PanelRequest("ExTAgent.asmx")
        ' An unlicensed call leaves the licence keys out of the session entirely, which the first
        ' refusal case relies on.
        If licensed Then
            request.Session("ExSignEnabled") = True
            request.Session("ExSignExp") = False
            request.Session("ExSignL") = licences
        End If
        Dim logFile = Path.Combine(Utility.GetLogFolder(), $"EmailSignProcessing_{Date.Now:dd_MMM_yyyy}.txt")
        ' Remembers how long the day's log already is, so that only lines written by this call are
        ' returned.
        Dim before = If(File.Exists(logFile), File.ReadAllText(logFile).Length, 0)
        ' The sender is written as "Ann@…" while the user is stored in lower case; the first fact
        ' still gets Ann's signature, so the look-up ignores case.
        Dim info = "{""sender"": ""Ann@acme.example"", ""bodyFormat"": ""HTML"", ""domains"": [""other.example""]}"
        ' Wrapping order: encrypt with the key, take the UTF-8 bytes, then Base64. The fact
        ' unwraps the reply in reverse.
        Dim answer = New ExTAgent().GetSignature(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Crypto.Encrypt(info, key))))
        ' Cuts off the part read before, leaving only the new lines.
        log = If(File.Exists(logFile), File.ReadAllText(logFile).Substring(before), "")
        Return answer
    End Function

    <Fact>
    Public Sub KnownServerGetsTheMailboxSignatureBehindTheLicence()
        Dim log As String = Nothing
        Dim answer = Ask(True, "1", SecureKey, log)
        ' Reverses the wrapping: Base64, then UTF-8, then decrypt with the same key, then parse
        ' the JSON.
        Dim reply = JObject.Parse(Crypto.Decrypt(Text.Encoding.UTF8.GetString(Convert.FromBase64String(answer)), SecureKey))
        ' Each placeholder is filled in. The display name is HTML-encoded, so the apostrophe
        ' becomes &#39;. The e-mail comes from the stored user in lower case, and the IP is the
        ' server's address. The template's own &lt; and &gt; are kept as they are.
        Assert.Equal("<p>Ann O&#39;Neil &lt;ann@acme.example&gt; via 127.0.0.1</p>", reply("Signature").ToString())
        Assert.True(CBool(reply("UpdateSentItem")))
        ' The login comes back as the NETBIOS name plus a lower-cased account name. It and the
        ' password are each encrypted under their own fixed key, not the server's key.
        Assert.Equal("HOSTED\svc-exchange", Crypto.Decrypt(reply("User").ToString(), "USERNAME_KEY_PLACEHOLDER_32CHARS"))
        Assert.Equal("Svc-Pass-1", Crypto.Decrypt(reply("Password").ToString(), "PASSWORD_KEY_PLACEHOLDER_32CHARS"))
    End Sub

    <Theory>
    <InlineData(False, "0", SecureKey, "", "", "is not active")>
    <InlineData(True, "1", SecureKey, "INSERT INTO HB_tblMailboxSignatureUsers (SignatureId, Email) VALUES (9, N'bo@acme.example')",
                "DELETE FROM HB_tblMailboxSignatureUsers WHERE Email = N'bo@acme.example'", "limit over used")>
    <InlineData(True, "0", "another key", "", "", "No record found against IP: 127.0.0.1")>
    <InlineData(True, "0", SecureKey, "UPDATE HB_tblExchangeSignatureServers SET ServerIP = N'::1'",
                "UPDATE HB_tblExchangeSignatureServers SET ServerIP = N'127.0.0.1'", "No record found against IP: 127.0.0.1")>
    Public Sub RefusedWithoutLicenceOverItsMarginWithAnotherKeyOrFromAnUnknownServer(licensed As Boolean, licences As String, key As String,
                                                                                 change As String, undo As String, reason As String)
        ' Each case changes the shared data before the call and undoes it in Finally, so that the
        ' other cases and the fact see the fixture as set up.
        If change <> "" Then _panel.Execute(change)
        Try
            Dim log As String = Nothing
            Assert.Equal("", Ask(licensed, licences, key, log))
            Assert.Contains(reason, log)
        Finally
            If undo <> "" Then _panel.Execute(undo)
        End Try
    End Sub
End Class
