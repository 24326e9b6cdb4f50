Imports System.Runtime.CompilerServices

Namespace RendaVik.FIDO2.Models

    ''' <summary>
    ''' The text a passwordless sign-in call reports for an exception.
    ''' </summary>
    Public Module ExceptionExtensions

        ''' <summary>
        ''' The exception's kind and message, followed by those of its inner exceptions ("kind: message → kind:
        ''' message").
        ''' </summary>
        <Extension()>
        Public Function FormatException(ByVal e As Exception) As String
            Dim parts As New List(Of String)
            Dim current As Exception = e
            While current IsNot Nothing
                parts.Add(current.GetType().Name & ": " & current.Message)
                current = current.InnerException
            End While
            Return String.Join(" → ", parts)
        End Function

    End Module

End Namespace
