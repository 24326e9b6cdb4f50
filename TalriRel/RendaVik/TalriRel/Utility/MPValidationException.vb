Namespace RendaVik.TalriRel.Utility

    ''' <summary>
    ''' Raised when input given to the panel fails validation. The message is meant for the caller
    ''' (it reaches web-service clients as the fault text), so it never carries internal details.
    ''' </summary>
    Public Class MPValidationException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
