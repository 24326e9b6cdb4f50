Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' POSTs JSON to an outside service (the licence-activation server, AvaTax) and returns its answer.
    ''' </summary>
    Friend NotInheritable Class JsonHttp

        ''' <summary>
        ''' The service answered with an error status; Body is the text of its answer.
        ''' </summary>
        Friend Class RefusedException
            Inherits Exception

            Friend ReadOnly Property StatusCode As Integer
            Friend ReadOnly Property Body As String

            Friend Sub New(ByVal StatusCode As Integer, ByVal StatusDescription As String, ByVal Body As String, ByVal Inner As Exception)
                MyBase.New(If(String.IsNullOrWhiteSpace(Body), StatusCode & " " & StatusDescription, Body.Trim()), Inner)
                Me.StatusCode = StatusCode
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
            Dim payload As Byte() = System.Text.Encoding.UTF8.GetBytes(Body.ToString(Newtonsoft.Json.Formatting.None))
            Dim request As HttpWebRequest = CType(WebRequest.Create(Url.Trim()), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            request.Accept = "application/json, text/plain"
            request.Timeout = 60000
            If Not String.IsNullOrEmpty(Authorization) Then request.Headers(HttpRequestHeader.Authorization) = Authorization
            request.ContentLength = payload.Length
            Try
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(payload, 0, payload.Length)
                End Using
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
