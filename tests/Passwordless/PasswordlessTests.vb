Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports RendaVik.FIDO2.Models
Imports RendaVik.TalriRel.Utility
Imports Xunit

''' <summary>
''' The panel's database and the FIDO2 stand-in (stubs/Fido2), with the panel's PasswordlessAuthAppUrl pointed at it.
''' </summary>
Public Class PasswordlessFixture
    Inherits PanelFixture
    Implements IDisposable

    ''' <summary>
    ''' Path of the JSON file the FIDO2 service process is started with through --data. The GUID in
    ''' the name gives each fixture instance its own file, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-fido2-" & Guid.NewGuid().ToString("N") & ".json")
    Private ReadOnly _service As StandInProcess

    Public Sub New()
        ' The process starts from the built Fido2 dll before the setting is written, because the
        ' address needs the port the process object reports.
        _service = New StandInProcess("FIDO2 stand-in", StandInProcess.BuiltDll("Fido2"), $"--data ""{_store}""")
        SetServiceUrl($"http://127.0.0.1:{_service.Port}")
    End Sub

    ''' <summary>Points the panel's PasswordlessAuthAppUrl at an address.</summary>
    Public Shared Sub SetServiceUrl(url As String)
        ' This is shared so a test can repoint the setting and later restore it through Url.
        PanelFixture.SetAppSetting("PasswordlessAuthAppUrl", url)
    End Sub

    ''' <summary>
    ''' This rebuilds the address the constructor wrote into the setting, so a test that repointed
    ''' it can put it back.
    ''' </summary>
    Public ReadOnly Property Url As String
        Get
            Return $"http://127.0.0.1:{_service.Port}"
        End Get
    End Property

    ''' <summary>
    ''' The process is disposed before its data file is deleted, and the base fixture's cleanup runs
    ''' last.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        _service.Dispose()
        File.Delete(_store)
        MyBase.Dispose()
    End Sub
End Class

''' <summary>
''' A browser registers an authenticator and signs in with it through TalriRelService's FIDO2 pre-login
''' methods and the FIDO2 stand-in; the test plays the authenticator (an RSA key, attestation format "none").
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class PasswordlessTests
    Implements IClassFixture(Of PasswordlessFixture)

    Private ReadOnly _panel As PasswordlessFixture
    ''' <summary>
    ''' One 2048-bit key plays the authenticator for the whole class. Register exports its public
    ''' part into the COSE key, and SignIn signs with it, so the same key ties registration and
    ''' sign-in together.
    ''' </summary>
    Private Shared ReadOnly Key As RSA = New RSACryptoServiceProvider(2048)

    Public Sub New(panel As PasswordlessFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' This produces base64url without padding. For example, base64 "ab+/cd==" becomes "ab-_cd".
    ''' </summary>
    Private Shared Function B64(bytes As Byte()) As String
        Return Convert.ToBase64String(bytes).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    ''' <summary>CBOR of integers, byte and text strings and maps (what an authenticator writes here).</summary>
    Private Shared Function Cbor(value As Object) As Byte()
        ' In a CBOR head, the major type sits in the top three bits. A value under 24 goes in the
        ' low five bits. A value under 256 follows as one byte after 24, and anything larger
        ' follows as two big-endian bytes after 25. The 256-byte RSA modulus therefore gets
        ' head(2, 256) = {&H59, 1, 0}.
        Dim head = Function(major As Integer, n As Integer) As Byte()
                       If n < 24 Then Return {CByte(major << 5 Or n)}
                       If n < 256 Then Return {CByte(major << 5 Or 24), CByte(n)}
                       Return {CByte(major << 5 Or 25), CByte(n >> 8), CByte(n And 255)}
                   End Function
        ' Negative integers are major type 1 holding -1-n. The COSE algorithm -257 becomes head(1,
        ' 256) = {&H39, 1, 0}, and the label -1 becomes {&H20}.
        If TypeOf value Is Integer Then Return If(CInt(value) >= 0, head(0, CInt(value)), head(1, -1 - CInt(value)))
        ' A byte string is the length head followed by the bytes unchanged.
        If TypeOf value Is Byte() Then Return head(2, CType(value, Byte()).Length).Concat(CType(value, Byte())).ToArray()
        ' A text string is built as the byte string of its UTF-8 bytes, then its first byte is
        ' raised by 32. That turns major type 2 into 3 and keeps the length bits, so "fmt" starts
        ' with &H43 + 32 = &H63.
        If TypeOf value Is String Then Return Cbor(Text.Encoding.UTF8.GetBytes(CStr(value))).Select(Function(b, i) If(i = 0, CByte(b + 32), b)).ToArray()
        ' Any other value is cast to a map (major type 5), and one that is not an IDictionary
        ' throws here. Each key is written followed by its value, in the dictionary's enumeration
        ' order.
        Dim map = CType(value, IDictionary)
        Dim bytes = head(5, map.Count).ToList()
        For Each k In map.Keys
            bytes.AddRange(Cbor(k))
            bytes.AddRange(Cbor(map(k)))
        Next
        Return bytes.ToArray()
    End Function

    Private Shared Function AuthenticatorData(flags As Byte, counter As Integer, Optional credential As Byte() = Nothing) As Byte()
        Dim data = SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("127.0.0.1")).Concat({flags, CByte(0), CByte(0), CByte(0), CByte(counter)})
        Return If(credential Is Nothing, data, data.Concat(credential)).ToArray()
    End Function

    ''' <summary>
    ''' The challenge is copied from the options JSON the service returned, which ties this client
    ''' data to that particular options call.
    ''' </summary>
    Private Shared Function ClientData(type As String, options As String) As Byte()
        Return Text.Encoding.UTF8.GetBytes(New JObject From {{"type", type}, {"challenge", JObject.Parse(options)("challenge")}, {"origin", "http://127.0.0.1"}}.ToString())
    End Function

    ''' <summary>Registers a new credential of the test's key for the user; returns the credential's id.</summary>
    Private Shared Function Register(service As TalriRelService, user As String) As String
        ' The options are requested first because their challenge must be echoed back in the
        ' client data below.
        Dim options = service.MakeCredentialOptions(Encrypt(user), Encrypt("Ada"), "none", "", "preferred", "discouraged", Encrypt("Customer"), Encrypt("501"))
        Assert.Equal("ok", JObject.Parse(options)("status").ToString())
        ' The 16 bytes of a new GUID serve as the credential id.
        Dim credentialId = Guid.NewGuid().ToByteArray()
        Dim parameters = Key.ExportParameters(False)
        ' COSE labels: 1 is the key type (3, RSA), 3 is the algorithm (-257, RS256), -1 is the
        ' modulus and -2 is the exponent.
        Dim coseKey As New Dictionary(Of Integer, Object) From {{1, 3}, {3, -257}, {-1, parameters.Modulus}, {-2, parameters.Exponent}}
        ' The attested credential data is a 16-byte all-zero AAGUID, then the id length as two
        ' big-endian bytes (0, 16), then the id, then the CBOR public key.
        Dim attested = New Byte(15) {}.Concat({CByte(0), CByte(credentialId.Length)}).Concat(credentialId).Concat(Cbor(coseKey)).ToArray()
        Dim attestation As New AuthenticatorAttestationRawResponse With {.Id = B64(credentialId), .RawId = B64(credentialId), .Type = "public-key",
            .Response = New AuthenticatorAttestationRawResponse.AttestationResponse With {
                .AttestationObject = B64(Cbor(New Dictionary(Of String, Object) From {{"fmt", "none"}, {"attStmt", New Dictionary(Of String, Object)}, {"authData", AuthenticatorData(&H41, 0, attested)}})),
                .ClientDataJson = B64(ClientData("webauthn.create", options))}}
        ' MakeCredential receives the attestation object with fmt "none", an empty attStmt map,
        ' and authData carrying flags &H41 and counter 0.
        Dim made = JObject.Parse(service.MakeCredential(attestation))
        Assert.Equal("ok", made("status").ToString())
        Return made("result")("credentialId").ToString()
    End Function

    ''' <summary>A sign-in with the credential, signed by the key given.</summary>
    Private Shared Function SignIn(service As TalriRelService, user As String, signer As RSA) As JObject
        ' The user goes in unencrypted here, unlike the options call in Register. The first
        ' allowed credential id is reused as both Id and RawId of the assertion.
        Dim options = service.AssertionOptions(user, "preferred")
        Dim credentialId = JObject.Parse(options)("allowCredentials")(0)("id").ToString()
        Dim clientJson = ClientData("webauthn.get", options)
        ' The counter is 1, above the 0 given at registration, and the flags byte sets
        ' user-present only.
        Dim authData = AuthenticatorData(&H1, 1)
        ' The signature covers the authenticator data followed by the SHA-256 of the client data
        ' JSON, using PKCS#1 v1.5 with SHA-256 to match alg -257 in the registered key.
        Dim assertion As New AuthenticatorAssertionRawResponse With {.Id = credentialId, .RawId = credentialId, .Type = "public-key",
            .Response = New AuthenticatorAssertionRawResponse.AssertionResponse With {.AuthenticatorData = B64(authData), .ClientDataJson = B64(clientJson),
                .Signature = B64(signer.SignData(authData.Concat(SHA256.Create().ComputeHash(clientJson)).ToArray(), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))}}
        Return JObject.Parse(service.MakeAssertion(assertion))
    End Function

    <Fact>
    Public Sub AnAuthenticatorIsRegisteredAndSignsIn()
        ' The request object supplies the session. The service writes the login token into that
        ' session, and the last assertion compares against it.
        Dim request As New PanelRequest("TalriRelService.asmx/makeAssertion")
        request.Session("Locale") = "1|en-us|en-us|.|,|0,000.00"
        Dim service As New TalriRelService()
        Dim credentialId = Register(service, "ada@example.test")

        Dim verified = SignIn(service, "ada@example.test", Key)
        Assert.Equal("ok", verified("status").ToString())
        Assert.Equal(credentialId, verified("credentialId").ToString())
        Assert.Equal("ada@example.test", Decrypt(verified("secLogin").ToString()))
        ' The session's token under fido2.assert.logintoken must equal the encrypted token
        ' returned in secLoginToken.
        Assert.Equal(request.Session("fido2.assert.logintoken"), Decrypt(verified("secLoginToken").ToString()))
        Assert.False(String.IsNullOrEmpty(JObject.Parse(service.getPasswordlessMessageConstants())("loginSuccessTitle").ToString()))
    End Sub

    <Fact>
    Public Sub WithTheServiceUnreachableTheRegistrationIsRefused()
        Dim request As New PanelRequest("TalriRelService.asmx/makeAssertion")
        Dim service As New TalriRelService()
        ' Port 1 on loopback makes the options call fail to connect, so the error message is
        ' expected to start with ConnectFailure. The Finally restores the fixture's address for
        ' the other tests that share it.
        PasswordlessFixture.SetServiceUrl("http://127.0.0.1:1")
        Try
            Dim unreachable = JObject.Parse(service.MakeCredentialOptions(Encrypt("bob@example.test"), Encrypt("Bob"), "none", "", "preferred", "discouraged", Encrypt("Customer"), Encrypt("502")))
            Assert.Equal("error", unreachable("status").ToString())
            Assert.StartsWith("ConnectFailure", unreachable("errorMessage").ToString())
        Finally
            PasswordlessFixture.SetServiceUrl(_panel.Url)
        End Try
    End Sub

End Class
