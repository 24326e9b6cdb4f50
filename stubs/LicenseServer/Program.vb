' Licence-activation server stand-in: this program stands in for the vendor's licence-activation server,
' which the panel calls (DBCore.LicenseV2.ActivateLicenseViaWrapper, appSetting "LicenseServerURL") to
' activate or switch a licence. That server can't be had, so this one refuses every activation: each
' request gets HTTP 403 and a short plain-text message. It makes no key and grants no licence.
'
' Usage: dotnet LicenseServer.dll <port>      (listens on http://127.0.0.1:<port>/, every path)

Imports System.Net
Imports System.Text
Imports System.Threading

Module Program

    ''' <summary>
    ''' The answer to every activation request.
    ''' </summary>
    Public Const RefusalMessage As String = "Licence activation refused: this licence server activates no installation."

    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) OrElse port <= 0 OrElse port > 65535 Then
            Console.Error.WriteLine("Usage: LicenseServer <port>")
            Return 2
        End If

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Licence server stand-in listening on http://127.0.0.1:" & port & "/ (refuses every activation)")

        Dim stopping As New ManualResetEventSlim(False)
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                                e.Cancel = True
                                                stopping.Set()
                                            End Sub
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(sender, e) stopping.Set()

        Dim worker As New Thread(Sub() Serve(listener)) With {.IsBackground = True}
        worker.Start()
        stopping.Wait()
        Try
            listener.Stop()
        Catch ex As ObjectDisposedException
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Answers requests until the listener stops.
    ''' </summary>
    Private Sub Serve(listener As HttpListener)
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Return
            Catch ex As InvalidOperationException
                Return
            End Try
            Try
                Refuse(context)
            Catch ex As Exception
                Console.Error.WriteLine("Request failed: " & ex.Message)
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Reads the request (so the client's upload completes) and refuses it.
    ''' </summary>
    Private Sub Refuse(context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim size As Long = 0
        If request.HasEntityBody Then
            Dim buffer(8191) As Byte
            Dim n As Integer
            Do
                n = request.InputStream.Read(buffer, 0, buffer.Length)
                size += n
            Loop While n > 0
        End If
        Console.WriteLine(DateTime.Now.ToString("s") & " " & request.HttpMethod & " " & request.Url.AbsolutePath & " (" & size & " bytes) -> 403 refused")

        Dim body As Byte() = Encoding.UTF8.GetBytes(RefusalMessage)
        Dim response As HttpListenerResponse = context.Response
        response.StatusCode = 403
        response.StatusDescription = "Forbidden"
        response.ContentType = "text/plain; charset=utf-8"
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
        response.Close()
    End Sub

End Module
