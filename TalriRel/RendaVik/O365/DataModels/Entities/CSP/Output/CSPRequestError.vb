Namespace RendaVik.O365.DataModels.Entities.CSP.Output

    ''' <summary>
    ''' Why a REST request (to Microsoft's partner services, KeyCloak, the FIDO2 service…) failed: the
    ''' error code the service gave (or the HTTP status, or why it could not be reached) and its
    ''' description. A request that succeeded leaves no error.
    ''' </summary>
    <Serializable()>
    Public Class CSPRequestError

        ''' <summary>
        ''' The error's code.
        ''' </summary>
        Public Property Code As String = String.Empty

        ''' <summary>
        ''' What went wrong, in the service's words.
        ''' </summary>
        Public Property Description As String = String.Empty

    End Class

End Namespace
