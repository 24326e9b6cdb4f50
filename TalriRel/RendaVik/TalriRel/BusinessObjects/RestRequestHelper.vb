Imports System.Net
Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Output

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Sends a REST request to an outside service (KeyCloak, the FIDO2 service, Microsoft's partner
    ''' services) and returns its answer.
    ''' </summary>
    Public Class RestRequestHelper

        ''' <summary>
        ''' Sends the request and returns the answer's text. When the service answers with an error
        ''' status or cannot be reached, RequestError holds the reason (its Code is the error code the
        ''' service gave, else the HTTP status, else why the service could not be reached) and the
        ''' text returned is the service's answer, if any; otherwise RequestError is Nothing.
        ''' </summary>
        ''' <param name="Method">The HTTP method ("GET", "POST"…).</param>
        ''' <param name="Body">The request's body, or empty for none.</param>
        ''' <param name="Headers">The request's headers ("Content-Type" and "Accept" included).</param>
        Public Shared Function ProcessRestRequest(ByVal Url As String, ByVal Method As String, ByVal Body As String,
                                                  ByVal Headers As Dictionary(Of String, String), ByRef RequestError As CSPRequestError) As String
            RequestError = Nothing
            Try
                Return DBCore.JsonHttp.Send(Url, Method, Body, Headers)
            Catch ex As DBCore.JsonHttp.RefusedException
                RequestError = ErrorOf(ex.StatusCode, ex.StatusDescription, ex.Body)
                Return ex.Body
            Catch ex As InvalidOperationException When TypeOf ex.InnerException Is WebException
                Dim cause As WebException = CType(ex.InnerException, WebException)
                RequestError = New CSPRequestError With {.Code = cause.Status.ToString(), .Description = cause.Message}
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' The error an error answer describes: its JSON "code" and "description" (Microsoft's
        ''' services), "error" and "error_description" (OpenID Connect) or "message"; else the HTTP
        ''' status and the answer's text.
        ''' </summary>
        Private Shared Function ErrorOf(ByVal StatusCode As Integer, ByVal StatusDescription As String, ByVal Answer As String) As CSPRequestError
            Dim result As New CSPRequestError With {.Code = StatusCode.ToString(), .Description = If(String.IsNullOrWhiteSpace(Answer), StatusDescription, Answer.Trim())}
            Try
                Dim json As JObject = JObject.Parse(Answer)
                Dim code As JToken = If(json("code"), json("error"))
                Dim description As JToken = If(If(json("description"), json("error_description")), json("message"))
                If code IsNot Nothing AndAlso code.Type <> JTokenType.Null AndAlso code.Type <> JTokenType.Object Then result.Code = code.ToString()
                If description IsNot Nothing AndAlso description.Type <> JTokenType.Null Then result.Description = description.ToString()
            Catch ex As Newtonsoft.Json.JsonReaderException
            End Try
            Return result
        End Function

    End Class

End Namespace
