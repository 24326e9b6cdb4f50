Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Partial Public Class TalriRelService

    ''' <summary>
    ''' The text of a response code the web methods refuse a request with: for a failed credential check
    ''' (ValidateError and the other authentication codes) the API's reason; for any other code its name in
    ''' words ("OperationNotSupported": "Operation not supported").
    ''' </summary>
    Private Function GetMessage(ByVal Code As ResponseCodes) As String
        Select Case Code
            Case ResponseCodes.ValidateError, ResponseCodes.InvalidCredentials, ResponseCodes.AuthenticationFailed, ResponseCodes.InvalidAPICredentials
                Return RendaVik.TalriRel.BusinessObjects.ResponseMessages.InvalidCredentials
            Case Else
                Dim words As String = Text.RegularExpressions.Regex.Replace(Code.ToString().Replace("_", " "), "(?<=[a-z])(?=[A-Z])", " ")
                Return Char.ToUpperInvariant(words(0)) & words.Substring(1).ToLowerInvariant()
        End Select
    End Function

End Class
