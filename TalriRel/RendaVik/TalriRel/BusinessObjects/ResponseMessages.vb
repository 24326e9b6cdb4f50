Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The texts of the web methods' refusals, beside their response codes.
    ''' </summary>
    Public Class ResponseMessages

        ''' <summary>
        ''' The text of ResponseCodes.InvalidCredentials: the API header was missing or did not pass.
        ''' </summary>
        Public Const InvalidCredentials As String = "Invalid API credentials or client IP or API status is disabled."

    End Class

End Namespace
