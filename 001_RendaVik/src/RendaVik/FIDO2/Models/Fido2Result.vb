Imports Newtonsoft.Json

Namespace RendaVik.FIDO2.Models

    ''' <summary>
    ''' What every answer of the passwordless (FIDO2 / WebAuthn) sign-in service carries: "ok" or "error" and, for
    ''' an error, why. The panel's pages read these two first.
    ''' </summary>
    Public MustInherit Class Fido2Result

        ''' <summary>
        ''' "ok", or "error" when the request failed.
        ''' </summary>
        <JsonProperty("status")>
        Public Property Status As String = "ok"

        ''' <summary>
        ''' Why the request failed; empty when it did not.
        ''' </summary>
        <JsonProperty("errorMessage")>
        Public Property ErrorMessage As String = String.Empty

    End Class

    ''' <summary>
    ''' The options a browser creates a new credential (registers an authenticator) with; the panel builds one itself
    ''' only to report an error, the options themselves come from the service as JSON.
    ''' </summary>
    Public Class CredentialCreateOptions
        Inherits Fido2Result
    End Class

    ''' <summary>
    ''' The options a browser signs in with an authenticator with (the challenge and the allowed credentials); the
    ''' panel builds one itself only to report an error.
    ''' </summary>
    Public Class AssertionOptions
        Inherits Fido2Result
    End Class

    ''' <summary>
    ''' The service's verdict on a sign-in with an authenticator (an assertion).
    ''' </summary>
    Public Class AssertionVerificationResult
        Inherits Fido2Result
    End Class

    ''' <summary>
    ''' The service's verdict on a new credential: the stored credential when it was registered.
    ''' </summary>
    Public Class CredentialMakeResult
        Inherits Fido2Result

        ''' <summary>
        ''' The registered credential as the service describes it; Nothing for an error.
        ''' </summary>
        <JsonProperty("result")>
        Public Property Result As Object

        Public Sub New(ByVal status As String, ByVal errorMessage As String, ByVal result As Object)
            Me.Status = status
            Me.ErrorMessage = errorMessage
            Me.Result = result
        End Sub

    End Class

End Namespace
