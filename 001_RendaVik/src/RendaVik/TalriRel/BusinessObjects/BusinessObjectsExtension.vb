Imports System.Runtime.CompilerServices

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Helpers of the business layer the web tier calls on any object.
    ''' </summary>
    Public Module BusinessObjectsExtension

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
