Imports Newtonsoft.Json

Namespace RendaVik.FIDO2.Models

    ''' <summary>
    ''' A credential as the browser's WebAuthn call returns it (PublicKeyCredential), with its binary fields as
    ''' the page sends them: base64url text. The panel hands it on to the sign-in service under the WebAuthn names.
    ''' </summary>
    Public MustInherit Class AuthenticatorRawResponse

        ''' <summary>
        ''' The credential's id (base64url).
        ''' </summary>
        <JsonProperty("id")>
        Public Property Id As String

        ''' <summary>
        ''' The credential's id as bytes (base64url).
        ''' </summary>
        <JsonProperty("rawId")>
        Public Property RawId As String

        ''' <summary>
        ''' "public-key".
        ''' </summary>
        <JsonProperty("type")>
        Public Property Type As String = "public-key"

        ''' <summary>
        ''' The client extension results, if any.
        ''' </summary>
        <JsonProperty("extensions", NullValueHandling:=NullValueHandling.Ignore)>
        Public Property Extensions As Dictionary(Of String, Object)

    End Class

    ''' <summary>
    ''' A new credential (navigator.credentials.create): the authenticator's attestation.
    ''' </summary>
    Public Class AuthenticatorAttestationRawResponse
        Inherits AuthenticatorRawResponse

        <JsonProperty("response")>
        Public Property Response As AttestationResponse

        ''' <summary>
        ''' The attestation object (CBOR, base64url) and the client data the browser signed (JSON, base64url).
        ''' </summary>
        Public Class AttestationResponse

            <JsonProperty("attestationObject")>
            Public Property AttestationObject As String

            <JsonProperty("clientDataJSON")>
            Public Property ClientDataJSON As String

        End Class

    End Class

    ''' <summary>
    ''' A sign-in with a credential (navigator.credentials.get): the authenticator's signed assertion.
    ''' </summary>
    Public Class AuthenticatorAssertionRawResponse
        Inherits AuthenticatorRawResponse

        <JsonProperty("response")>
        Public Property Response As AssertionResponse

        ''' <summary>
        ''' The authenticator data, its signature over that data and the client data's hash, the client data (JSON)
        ''' and the user handle, each base64url.
        ''' </summary>
        Public Class AssertionResponse

            <JsonProperty("authenticatorData")>
            Public Property AuthenticatorData As String

            <JsonProperty("signature")>
            Public Property Signature As String

            <JsonProperty("clientDataJSON")>
            Public Property ClientDataJSON As String

            <JsonProperty("userHandle", NullValueHandling:=NullValueHandling.Ignore)>
            Public Property UserHandle As String

        End Class

    End Class

End Namespace
