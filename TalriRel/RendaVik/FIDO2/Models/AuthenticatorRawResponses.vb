Imports Newtonsoft.Json

Namespace RendaVik.FIDO2.Models

    ''' <summary>
    ''' A public-key credential as the browser's WebAuthn API returns it, with its binary fields in
    ''' base64url text. The panel passes it on to the passwordless sign-in service unchanged.
    ''' </summary>
    Public MustInherit Class AuthenticatorRawResponse

        <JsonProperty("id")>
        Public Property Id As String

        <JsonProperty("rawId")>
        Public Property RawId As String

        ''' <summary>
        ''' "public-key".
        ''' </summary>
        <JsonProperty("type")>
        Public Property Type As String

    End Class

    ''' <summary>
    ''' The credential a browser created when an authenticator was registered.
    ''' </summary>
    Public Class AuthenticatorAttestationRawResponse
        Inherits AuthenticatorRawResponse

        <JsonProperty("response")>
        Public Property Response As AttestationResponse

        Public Class AttestationResponse

            <JsonProperty("attestationObject")>
            Public Property AttestationObject As String

            <JsonProperty("clientDataJSON")>
            Public Property ClientDataJson As String

        End Class

    End Class

    ''' <summary>
    ''' The assertion a browser made when the user signed in with an authenticator.
    ''' </summary>
    Public Class AuthenticatorAssertionRawResponse
        Inherits AuthenticatorRawResponse

        <JsonProperty("response")>
        Public Property Response As AssertionResponse

        Public Class AssertionResponse

            <JsonProperty("authenticatorData")>
            Public Property AuthenticatorData As String

            <JsonProperty("signature")>
            Public Property Signature As String

            <JsonProperty("clientDataJSON")>
            Public Property ClientDataJson As String

            <JsonProperty("userHandle")>
            Public Property UserHandle As String

        End Class

    End Class

End Namespace
