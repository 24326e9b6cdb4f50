' FIDO2 stand-in: this program stands in for the passwordless (FIDO2 / WebAuthn) sign-in service the panel calls at
' appSetting PasswordlessAuthAppUrl (TalriRelService.PasswordlessAndDashboard: MakeCredentialOptions, MakeCredential, AssertionOptions,
' MakeAssertion), which can't be had on this machine. As a WebAuthn relying party it hands out registration and
' sign-in options with fresh challenges, verifies a new credential (client data, authenticator data, the credential's
' public key; attestation format "none") and keeps it in a JSON file, and verifies sign-ins: the client data, the
' authenticator data and the signature with the stored public key (ES256 or RS256), and the signature counter.
'   POST /makeCredentialOptions?username&displayName&attType&authType&residentKey&userVerification&accountType&accountId&rp
'   POST /makeCredential     {"attestationResponse", "options", "browserInfo", "rp"}
'   POST /assertionOptions?username&userVerification&rp
'   POST /makeAssertion      {"assertionResponse", "options", "rp"}
' Answers are JSON with "status" ("ok" or "error") and "errorMessage"; a malformed request gets HTTP 400. The HTTP front
' is the one the small stand-ins share (stubs/HttpStandIn).

Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' The stand-in's calls and relying-party checks.
''' </summary>
''' <remarks>
''' Usage: Fido2 --port N --data FILE [--parent-pid N]. --port 0 takes any free port; FILE keeps the registered
''' credentials (made when missing). The first line on standard output is "Fido2 listening on 127.0.0.1:PORT".
''' </remarks>
Public Module Program

    Private ReadOnly Challenges As New HashSet(Of String)
    Private _storePath As String
    Private _credentials As JsonArray

    Public Function Main(args As String()) As Integer
        Return HttpStandIn.Run("Fido2", args, AddressOf Load, AddressOf Handle)
    End Function

    Private Sub Load(given As String)
        If given Is Nothing Then Throw New ArgumentException("--data FILE (the credentials' store) is needed")
        _storePath = given
        _credentials = If(File.Exists(_storePath), JsonNode.Parse(File.ReadAllText(_storePath)).AsArray(), New JsonArray())
    End Sub

    ''' <summary>Answers one call (the front serves one at a time); a malformed request is refused with HTTP 400.</summary>
    Private Function Handle(request As HttpListenerRequest) As JsonNode
        If request.HttpMethod <> "POST" Then Throw New StandInError(405, "MethodNotAllowed", "Send requests with POST.")
        Dim body As String
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim query = request.QueryString
        Try
            Select Case request.Url.AbsolutePath.TrimEnd("/"c).Split("/"c).Last()
                Case "makeCredentialOptions" : Return CredentialOptions(query)
                Case "makeCredential" : Return MakeCredential(JsonNode.Parse(body).AsObject())
                Case "assertionOptions" : Return AssertionOptions(query)
                Case "makeAssertion" : Return MakeAssertion(JsonNode.Parse(body).AsObject())
                Case Else : Throw New StandInError(404, "NotFound", $"No such call: {request.Url.AbsolutePath}")
            End Select
        Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ArgumentException OrElse
                                   TypeOf ex Is NullReferenceException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidDataException OrElse TypeOf ex Is InvalidCastException
            Throw New StandInError(400, "InvalidRequest", ex.Message)
        End Try
    End Function

#Region "Registration"
    ''' <summary>The options for creating a credential: a new challenge, the relying party, the user and the keys accepted.</summary>
    Private Function CredentialOptions(query As Specialized.NameValueCollection) As JsonObject
        Dim user = Required(query, "username"), rp = Required(query, "rp")
        Dim existing As New JsonArray
        For Each credential In UserCredentials(user)
            existing.Add(New JsonObject From {{"type", "public-key"}, {"id", credential("credentialId").GetValue(Of String)()}})
        Next
        Dim selection As New JsonObject From {
            {"residentKey", If(query("residentKey"), "discouraged")}, {"requireResidentKey", query("residentKey") = "required"},
            {"userVerification", If(query("userVerification"), "preferred")}}
        If Not String.IsNullOrEmpty(query("authType")) Then selection("authenticatorAttachment") = query("authType")
        Return Ok(New JsonObject From {
            {"rp", New JsonObject From {{"id", rp}, {"name", rp}}},
            {"user", New JsonObject From {{"name", user}, {"id", UserHandle(user)}, {"displayName", If(query("displayName"), user)}}},
            {"challenge", NewChallenge()},
            {"pubKeyCredParams", New JsonArray(New JsonObject From {{"type", "public-key"}, {"alg", -7}}, New JsonObject From {{"type", "public-key"}, {"alg", -257}})},
            {"timeout", 60000}, {"attestation", If(query("attType"), "none")}, {"authenticatorSelection", selection},
            {"excludeCredentials", existing}, {"accountType", query("accountType")}, {"accountId", query("accountId")}})
    End Function

    ''' <summary>Verifies a new credential against the options it was created with and keeps it.</summary>
    Private Function MakeCredential(request As JsonObject) As JsonObject
        Dim options = request("options").AsObject(), attestation = request("attestationResponse").AsObject()
        Dim rp = request("rp").GetValue(Of String)()
        Dim failure = CheckClientData(attestation("response")("clientDataJSON"), "webauthn.create", options("challenge"), rp)
        If failure IsNot Nothing Then Return Refused(failure)
        Dim attestationObject = CType(New Cbor(FromBase64Url(attestation("response")("attestationObject").GetValue(Of String)())).Read(), Dictionary(Of Object, Object))
        If CStr(attestationObject("fmt")) <> "none" Then Return Refused($"Attestation format '{attestationObject("fmt")}' is not supported (only 'none').")
        Dim authData = CType(attestationObject("authData"), Byte())
        failure = CheckAuthenticatorData(authData, rp, options("authenticatorSelection")?("userVerification")?.GetValue(Of String)())
        If failure IsNot Nothing Then Return Refused(failure)
        If (authData(32) And &H40) = 0 Then Return Refused("The authenticator data holds no credential.")
        Dim idLength = authData(53) * 256 + authData(54)
        Dim credentialId = ToBase64Url(authData.Skip(55).Take(idLength).ToArray())
        If credentialId <> attestation("rawId").GetValue(Of String)() Then Return Refused("The credential id differs from the authenticator's.")
        If _credentials.Any(Function(c) c("credentialId").GetValue(Of String)() = credentialId) Then Return Refused("The credential is registered already.")
        Dim keyReader As New Cbor(authData, 55 + idLength)
        Dim key = CType(keyReader.Read(), Dictionary(Of Object, Object))
        Using PublicKey(key) ' the key must be one this service can verify with
        End Using
        Dim user = options("user")("name").GetValue(Of String)()
        Dim credential As New JsonObject From {
            {"credentialId", credentialId}, {"publicKey", ToBase64Url(authData.Skip(55 + idLength).Take(keyReader.Position - 55 - idLength).ToArray())},
            {"userName", user}, {"userHandle", options("user")("id").GetValue(Of String)()}, {"counter", SignCount(authData)},
            {"accountType", options("accountType")?.DeepClone()}, {"accountId", options("accountId")?.DeepClone()},
            {"browserInfo", request("browserInfo")?.DeepClone()}, {"registeredAt", DateTime.UtcNow.ToString("o")}}
        _credentials.Add(credential)
        File.WriteAllText(_storePath, _credentials.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
        Return Ok(New JsonObject From {{"result", New JsonObject From {
            {"credentialId", credentialId}, {"user", options("user").DeepClone()}, {"counter", SignCount(authData)}, {"credType", "none"}}}})
    End Function
#End Region

#Region "Sign-in"
    ''' <summary>The options for signing in: a new challenge and the user's credentials.</summary>
    Private Function AssertionOptions(query As Specialized.NameValueCollection) As JsonObject
        Dim user = Required(query, "username")
        Dim allowed As New JsonArray
        For Each credential In UserCredentials(user)
            allowed.Add(New JsonObject From {{"type", "public-key"}, {"id", credential("credentialId").GetValue(Of String)()}})
        Next
        If allowed.Count = 0 Then Return Refused($"No credential is registered for '{user}'.")
        Return Ok(New JsonObject From {
            {"challenge", NewChallenge()}, {"timeout", 60000}, {"rpId", Required(query, "rp")},
            {"allowCredentials", allowed}, {"userVerification", If(query("userVerification"), "preferred")}})
    End Function

    ''' <summary>Verifies a sign-in: client data, authenticator data, signature and counter.</summary>
    Private Function MakeAssertion(request As JsonObject) As JsonObject
        Dim options = request("options").AsObject(), assertion = request("assertionResponse").AsObject()
        Dim rp = request("rp").GetValue(Of String)()
        Dim id = assertion("rawId").GetValue(Of String)()
        If Not options("allowCredentials").AsArray().Any(Function(c) c("id").GetValue(Of String)() = id) Then Return Refused("The credential was not offered for this sign-in.")
        Dim credential = _credentials.FirstOrDefault(Function(c) c("credentialId").GetValue(Of String)() = id)
        If credential Is Nothing Then Return Refused("Unknown credential.")
        Dim response = assertion("response")
        Dim failure = CheckClientData(response("clientDataJSON"), "webauthn.get", options("challenge"), rp)
        If failure IsNot Nothing Then Return Refused(failure)
        Dim authData = FromBase64Url(response("authenticatorData").GetValue(Of String)())
        failure = CheckAuthenticatorData(authData, rp, options("userVerification")?.GetValue(Of String)())
        If failure IsNot Nothing Then Return Refused(failure)
        If response("userHandle") IsNot Nothing AndAlso response("userHandle").GetValue(Of String)() <> credential("userHandle").GetValue(Of String)() Then
            Return Refused("The user handle is not the credential's.")
        End If
        Dim signed = authData.Concat(SHA256.HashData(FromBase64Url(response("clientDataJSON").GetValue(Of String)()))).ToArray()
        Dim key = CType(New Cbor(FromBase64Url(credential("publicKey").GetValue(Of String)())).Read(), Dictionary(Of Object, Object))
        Dim signature = FromBase64Url(response("signature").GetValue(Of String)())
        Dim valid As Boolean
        Using verifier = PublicKey(key)
            If TypeOf verifier Is ECDsa Then
                valid = CType(verifier, ECDsa).VerifyData(signed, signature, HashAlgorithmName.SHA256, DSASignatureFormat.Rfc3279DerSequence)
            Else
                valid = CType(verifier, RSA).VerifyData(signed, signature, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            End If
        End Using
        If Not valid Then Return Refused("The signature does not verify.")
        Dim counter = SignCount(authData), stored = credential("counter").GetValue(Of Long)()
        If (counter > 0 OrElse stored > 0) AndAlso counter <= stored Then Return Refused("The signature counter did not increase: the authenticator may be cloned.")
        credential("counter") = counter
        File.WriteAllText(_storePath, _credentials.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
        Return Ok(New JsonObject From {{"credentialId", id}, {"counter", counter}, {"userName", credential("userName").DeepClone()}})
    End Function
#End Region

#Region "Checks"
    ''' <summary>Why the client data fails (Nothing when it passes): its type, the challenge (issued here, used once) and the origin's host.</summary>
    Private Function CheckClientData(encoded As JsonNode, type As String, challenge As JsonNode, rp As String) As String
        Dim clientData = JsonNode.Parse(FromBase64Url(encoded.GetValue(Of String)()))
        Dim expected = challenge.GetValue(Of String)()
        If clientData("type").GetValue(Of String)() <> type Then Return $"The client data is not of type {type}."
        If clientData("challenge").GetValue(Of String)() <> expected OrElse Not Challenges.Remove(expected) Then Return "The challenge was not issued here or was used already."
        If Not String.Equals(New Uri(clientData("origin").GetValue(Of String)()).Host, rp, StringComparison.OrdinalIgnoreCase) Then Return "The origin is not the relying party's."
        Return Nothing
    End Function

    ''' <summary>Why the authenticator data fails (Nothing when it passes): the relying party's hash and the user's presence and verification.</summary>
    Private Function CheckAuthenticatorData(authData As Byte(), rp As String, userVerification As String) As String
        If authData.Length < 37 Then Return "The authenticator data is too short."
        If Not authData.Take(32).SequenceEqual(SHA256.HashData(Encoding.UTF8.GetBytes(rp))) Then Return "The authenticator data is for another relying party."
        If (authData(32) And &H1) = 0 Then Return "The user was not present."
        If userVerification = "required" AndAlso (authData(32) And &H4) = 0 Then Return "The user was not verified."
        Return Nothing
    End Function

    Private Function SignCount(authData As Byte()) As Long
        Return (CLng(authData(33)) << 24) Or (CLng(authData(34)) << 16) Or (CLng(authData(35)) << 8) Or authData(36)
    End Function

    ''' <summary>The public key of a COSE key: EC2 P-256 (ES256) or RSA (RS256).</summary>
    Private Function PublicKey(key As Dictionary(Of Object, Object)) As AsymmetricAlgorithm
        Select Case CLng(key(1L))
            Case 2
                If CLng(key(3L)) <> -7 OrElse CLng(key(-1L)) <> 1 Then Throw New ArgumentException("Only ES256 on P-256 is supported for EC2 keys.")
                Return ECDsa.Create(New ECParameters With {.Curve = ECCurve.NamedCurves.nistP256, .Q = New ECPoint With {.X = key(-2L), .Y = key(-3L)}})
            Case 3
                If CLng(key(3L)) <> -257 Then Throw New ArgumentException("Only RS256 is supported for RSA keys.")
                Dim rsa = System.Security.Cryptography.RSA.Create()
                rsa.ImportParameters(New RSAParameters With {.Modulus = key(-1L), .Exponent = key(-2L)})
                Return rsa
            Case Else
                Throw New ArgumentException($"Unsupported key type {key(1L)}.")
        End Select
    End Function
#End Region

#Region "Helpers"
    Private Function UserCredentials(user As String) As IEnumerable(Of JsonNode)
        Return _credentials.Where(Function(c) String.Equals(c("userName").GetValue(Of String)(), user, StringComparison.OrdinalIgnoreCase)).ToList()
    End Function

    Private Function UserHandle(user As String) As String
        Return ToBase64Url(SHA256.HashData(Encoding.UTF8.GetBytes(user.ToLowerInvariant())))
    End Function

    Private Function NewChallenge() As String
        Dim challenge = ToBase64Url(RandomNumberGenerator.GetBytes(32))
        Challenges.Add(challenge)
        Return challenge
    End Function

    Private Function Required(query As Specialized.NameValueCollection, name As String) As String
        If String.IsNullOrEmpty(query(name)) Then Throw New ArgumentException($"'{name}' is missing.")
        Return query(name)
    End Function

    Private Function Ok(answer As JsonObject) As JsonObject
        answer("status") = "ok"
        answer("errorMessage") = ""
        Return answer
    End Function

    Private Function Refused(reason As String) As JsonObject
        Return New JsonObject From {{"status", "error"}, {"errorMessage", reason}}
    End Function

    Public Function ToBase64Url(bytes As Byte()) As String
        Return Convert.ToBase64String(bytes).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    Public Function FromBase64Url(text As String) As Byte()
        Dim s = text.Replace("-"c, "+"c).Replace("_"c, "/"c)
        Return Convert.FromBase64String(s.PadRight(s.Length + (4 - s.Length Mod 4) Mod 4, "="c))
    End Function

#End Region

End Module
