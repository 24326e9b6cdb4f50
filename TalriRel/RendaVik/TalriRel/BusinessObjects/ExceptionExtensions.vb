Imports System.Runtime.CompilerServices

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' How the web tier words an error for the user.
    ''' </summary>
    Public Module ExceptionExtensions

        ''' <summary>
        ''' The text of an error for the user: its message followed by the messages of the errors that
        ''' caused it ("Request failed. Details: The remote name could not be resolved").
        ''' </summary>
        <Extension()>
        Public Function FormatException(ByVal Ex As Exception) As String
            If Ex Is Nothing Then Return String.Empty
            Dim text As New Text.StringBuilder(Ex.Message)
            Dim cause As Exception = Ex.InnerException
            While cause IsNot Nothing
                text.Append(" Details: ").Append(cause.Message)
                cause = cause.InnerException
            End While
            Return text.ToString()
        End Function

    End Module

End Namespace
