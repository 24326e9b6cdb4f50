' Payment-gateway stand-in: this program stands in for the payment gateways the panel's pay pages work with,
' which can't be had on this machine: PayPal (express checkout), Stripe (checkout), Razorpay (checkout), the
' SEPA direct-debit eMandate provider (DBCore.SEPA.SEPACore2019, appSetting SEPA2019ServiceURL) and EPG (which
' calls the panel back at checkout.aspx?callback_gw=epg). It serves the gateways' checkout scripts and keeps the
' payments and mandates it is asked to make in a JSON file. Every payment is answered unpaid or declined and
' every mandate refused by the debtor's bank: nothing here takes money. Only a test may set one paid, with
' POST /test/pay, and only when the stand-in was started with --allow-test-payments (start.sh never does).

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Threading

''' <summary>
''' The stand-in's entry point and HTTP front.
''' </summary>
''' <remarks>
''' Usage: PaymentGateways --port N [--store FILE] [--allow-test-payments] [--parent-pid N]
''' --port 0 takes a free port; the first line on standard output is "PaymentGateways listening on
''' 127.0.0.1:PORT". Requests and answers are JSON (the checkout scripts are JavaScript); a refused request
''' gets an HTTP error status and {"code": …, "description": …}. The paths: see Gateways.
''' </remarks>
Public Module Program

    Private ReadOnly Lock As New Object
    Private _gateways As Gateways

    Public Function Main(args As String()) As Integer
        Dim port As Integer? = Nothing
        Dim storePath As String = Nothing
        Dim allowTestPayments As Boolean = False
        Dim parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Select Case args(i)
                    Case "--port" : i += 1 : port = Integer.Parse(args(i))
                    Case "--store" : i += 1 : storePath = Path.GetFullPath(args(i))
                    Case "--allow-test-payments" : allowTestPayments = True
                    Case "--parent-pid" : i += 1 : parentPid = Integer.Parse(args(i))
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 1
            End While
            If port Is Nothing Then Throw New ArgumentException("--port is needed")
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
            Console.Error.WriteLine($"PaymentGateways: {ex.Message}")
            Console.Error.WriteLine("usage: PaymentGateways --port N [--store FILE] [--allow-test-payments] [--parent-pid N]")
            Return 2
        End Try

        _gateways = New Gateways(storePath, allowTestPayments, Path.Combine(AppContext.BaseDirectory, "scripts"))
        Dim chosen As Integer
        Dim listener = Listen(port.Value, chosen)
        Console.WriteLine($"PaymentGateways listening on 127.0.0.1:{chosen}")
        Console.Out.Flush()
        If parentPid IsNot Nothing Then WatchParent(parentPid.Value)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Return 0
            End Try
            ThreadPool.QueueUserWorkItem(Sub(state) Serve(context))
        Loop
    End Function

    Private Function Listen(port As Integer, ByRef chosen As Integer) As HttpListener
        Dim attempts = If(port = 0, 20, 1)
        For attempt = 1 To attempts
            chosen = port
            If chosen = 0 Then
                Dim probe As New TcpListener(IPAddress.Loopback, 0)
                probe.Start()
                chosen = CType(probe.LocalEndpoint, IPEndPoint).Port
                probe.Stop()
            End If
            Dim listener As New HttpListener()
            listener.Prefixes.Add($"http://127.0.0.1:{chosen}/")
            Try
                listener.Start()
                Return listener
            Catch ex As HttpListenerException When attempt < attempts
                listener.Close()
            End Try
        Next
        Throw New InvalidOperationException("no free port")
    End Function

    ''' <summary>
    ''' Answers one request: a checkout script, or a gateway's JSON answer.
    ''' </summary>
    Private Sub Serve(context As HttpListenerContext)
        Dim request = context.Request
        Dim status = 200
        Dim contentType = "application/json; charset=utf-8"
        Dim text As String
        Try
            Dim path = request.Url.AbsolutePath.TrimEnd("/"c)
            If request.HttpMethod = "GET" AndAlso path.EndsWith("/checkout.js", StringComparison.OrdinalIgnoreCase) Then
                contentType = "application/javascript; charset=utf-8"
                text = _gateways.Script(path, $"http://127.0.0.1:{request.Url.Port}")
            Else
                Dim body As JsonObject = New JsonObject
                If request.HasEntityBody Then
                    Dim raw As String
                    Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
                        raw = reader.ReadToEnd()
                    End Using
                    If raw.Trim().Length > 0 Then
                        body = TryCast(JsonNode.Parse(raw), JsonObject)
                        If body Is Nothing Then Throw New GatewayException(400, "invalid_request", "The request body must be a JSON object.")
                    End If
                End If
                SyncLock Lock
                    text = _gateways.Handle(request.HttpMethod, path, body).ToJsonString()
                End SyncLock
            End If
        Catch ex As GatewayException
            status = ex.Status
            text = New JsonObject From {{"code", ex.Code}, {"description", ex.Message}}.ToJsonString()
        Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            status = 400
            text = New JsonObject From {{"code", "invalid_request"}, {"description", ex.Message}}.ToJsonString()
        End Try
        Console.WriteLine($"{DateTime.Now:s} {request.HttpMethod} {request.Url.PathAndQuery} -> {status}")
        Try
            Dim bytes = Encoding.UTF8.GetBytes(text)
            context.Response.StatusCode = status
            context.Response.ContentType = contentType
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            ' The client went away.
        End Try
    End Sub

    ''' <summary>Ends the program when the process that started it has ended.</summary>
    Private Sub WatchParent(pid As Integer)
        Dim watcher As New Thread(
            Sub()
                Do
                    Thread.Sleep(1000)
                    Try
                        If Process.GetProcessById(pid).HasExited Then Exit Do
                    Catch ex As ArgumentException
                        Exit Do
                    End Try
                Loop
                Environment.Exit(0)
            End Sub) With {.IsBackground = True}
        watcher.Start()
    End Sub

End Module

''' <summary>
''' A refused request: its HTTP status, an error code and a description.
''' </summary>
Public Class GatewayException
    Inherits Exception

    Public ReadOnly Property Status As Integer
    Public ReadOnly Property Code As String

    Public Sub New(status As Integer, code As String, description As String)
        MyBase.New(description)
        Me.Status = status
        Me.Code = code
    End Sub
End Class
