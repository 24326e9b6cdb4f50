Namespace RendaVik.TalriRel.BusinessObjects.O365

    ''' <summary>
    ''' The parameters the Microsoft 365 pages hand to their script services (O365Svc): the values
    ''' joined by "|" and encrypted (Utility.Encrypt), the first value being the session id of the
    ''' page that made them, so that only that session can use them.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' The separator of the values in the decrypted text.
        ''' </summary>
        Public Const ParameterSeparator As Char = "|"c

        ''' <summary>
        ''' The values of encrypted parameters, in order. Text that is not such ciphertext throws.
        ''' </summary>
        Public Shared Function GetListOfParametersFromEncryptedString(ByVal EncryptedParameters As String) As List(Of String)
            Return Utility.Utility.Decrypt(EncryptedParameters).Split(ParameterSeparator).ToList()
        End Function

        ''' <summary>
        ''' True when the session id carried by the parameters is the caller's session id.
        ''' </summary>
        Public Shared Function IsAuthenticate(ByVal ParameterSessionId As Object, ByVal SessionId As Object) As Boolean
            Dim carried As String = If(ParameterSessionId Is Nothing, String.Empty, ParameterSessionId.ToString())
            Dim current As String = If(SessionId Is Nothing, String.Empty, SessionId.ToString())
            Return carried.Length > 0 AndAlso String.Equals(carried, current, StringComparison.Ordinal)
        End Function

    End Class

End Namespace
