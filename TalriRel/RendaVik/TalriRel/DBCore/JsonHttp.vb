Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Sends requests to outside services (the licence-activation server, AvaTax, MimeCast, the remote agents; and,
    ''' through RestRequestHelper, KeyCloak, the FIDO2 service and Microsoft's partner services) and returns their answers.
    ''' </summary>
    Friend NotInheritable Class JsonHttp

        ''' <summary>
        ''' The service answered with an error status; Body is the text of its answer.
        ''' </summary>
        Friend Class RefusedException
            Inherits Exception

            Friend ReadOnly Property StatusCode As Integer
            Friend ReadOnly Property StatusDescription As String
            Friend ReadOnly Property Body As String

            Friend Sub New(ByVal StatusCode As Integer, ByVal StatusDescription As String, ByVal Body As String, ByVal Inner As Exception)
                MyBase.New(If(String.IsNullOrWhiteSpace(Body), StatusCode & " " & StatusDescription, Body.Trim()), Inner)
                Me.StatusCode = StatusCode
                Me.StatusDescription = StatusDescription
                Me.Body = If(Body, String.Empty)
            End Sub
        End Class

        Private Sub New()
        End Sub

        ''' <summary>
        ''' POSTs the JSON body and returns the answer's text. An error status throws RefusedException;
        ''' a service that cannot be reached throws InvalidOperationException.
        ''' </summary>
        ''' <param name="Authorization">The Authorization header, or Nothing.</param>
        Friend Shared Function Post(ByVal Url As String, ByVal Body As JObject, Optional ByVal Authorization As String = Nothing) As String
            Dim headers As New Dictionary(Of String, String) From {{"Content-Type", "application/json; charset=utf-8"}, {"Accept", "application/json, text/plain"}}
            If Not String.IsNullOrEmpty(Authorization) Then headers("Authorization") = Authorization
            Return Send(Url, "POST", Body.ToString(Newtonsoft.Json.Formatting.None), headers)
        End Function

        ''' <summary>
        ''' Sends a request (Method, default GET; the body, if any, as UTF-8; the headers, "Content-Type", "Accept"
        ''' and "User-Agent" included) and returns the answer's text. An error status throws RefusedException; a
        ''' service that cannot be reached throws InvalidOperationException, whose inner exception says why.
        ''' </summary>
        Friend Shared Function Send(ByVal Url As String, ByVal Method As String, ByVal Body As String, ByVal Headers As Dictionary(Of String, String)) As String
            Dim request As HttpWebRequest = CType(WebRequest.Create(Url.Trim()), HttpWebRequest)
            request.Method = If(String.IsNullOrWhiteSpace(Method), "GET", Method.Trim().ToUpperInvariant())
            request.Timeout = 60000
            If Headers IsNot Nothing Then
                For Each header As KeyValuePair(Of String, String) In Headers
                    Select Case header.Key.Trim().ToLowerInvariant()
                        Case "content-type" : request.ContentType = header.Value
                        Case "accept" : request.Accept = header.Value
                        Case "user-agent" : request.UserAgent = header.Value
                        Case Else : request.Headers(header.Key) = header.Value
                    End Select
                Next
            End If
            Try
                If Not String.IsNullOrEmpty(Body) OrElse request.Method = "POST" OrElse request.Method = "PUT" OrElse request.Method = "PATCH" Then
                    Dim payload As Byte() = System.Text.Encoding.UTF8.GetBytes(If(Body, String.Empty))
                    request.ContentLength = payload.Length
                    Using stream As Stream = request.GetRequestStream()
                        stream.Write(payload, 0, payload.Length)
                    End Using
                End If
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Return ReadBody(response)
                End Using
            Catch ex As WebException
                Dim failed As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                If failed Is Nothing Then
                    Throw New InvalidOperationException(Url & " could not be reached: " & ex.Message, ex)
                End If
                Using failed
                    Throw New RefusedException(CInt(failed.StatusCode), failed.StatusDescription, ReadBody(failed), ex)
                End Using
            End Try
        End Function

        Private Shared Function ReadBody(ByVal Response As HttpWebResponse) As String
            Using reader As New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

    End Class

End Namespace
