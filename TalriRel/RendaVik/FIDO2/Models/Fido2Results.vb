Imports Newtonsoft.Json

Namespace RendaVik.FIDO2.Models

    ''' <summary>
    ''' What every answer of the passwordless (FIDO2 / WebAuthn) sign-in service carries: "ok" or
    ''' "error" and, for an error, why. The answers themselves are passed on to the browser as the
    ''' service wrote them; these types stand for them where the panel answers in their place.
    ''' </summary>
    Public MustInherit Class Fido2Response

        <JsonProperty("status")>
        Public Property Status As String = String.Empty

        <JsonProperty("errorMessage")>
        Public Property ErrorMessage As String = String.Empty

    End Class

    ''' <summary>
    ''' The options for creating a credential (registering an authenticator).
    ''' </summary>
    Public Class CredentialCreateOptions
        Inherits Fido2Response
    End Class

    ''' <summary>
    ''' The options for asserting a credential (signing in with an authenticator).
    ''' </summary>
    Public Class AssertionOptions
        Inherits Fido2Response
    End Class

    ''' <summary>
    ''' The outcome of checking an assertion; "ok" means the user proved it holds the credential.
    ''' </summary>
    Public Class AssertionVerificationResult
        Inherits Fido2Response
    End Class

    ''' <summary>
    ''' The outcome of registering a credential, with the credential the service stored.
    ''' </summary>
    Public Class CredentialMakeResult
        Inherits Fido2Response

        <JsonProperty("result")>
        Public Property Result As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal Status As String, ByVal ErrorMessage As String, ByVal Result As Object)
            Me.Status = Status
            Me.ErrorMessage = ErrorMessage
            Me.Result = Result
        End Sub

    End Class

End Namespace
