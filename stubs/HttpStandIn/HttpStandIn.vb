' The HTTP front the stand-ins share: each of them compiles this file in. For the small JSON stand-ins
' (DomainRegistrar, IPToCountry, CSPCatalogue, Fido2, MimeCast) it parses the common arguments, listens on 127.0.0.1, hands
' every request to the stand-in's own handler and writes its JSON answer; the others (RemoteAgent, KeyCloak,
' PaymentGateways) take its listening loop and its way of answering.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json.Nodes
Imports System.Threading

''' <summary>
''' An answer that is an HTTP error: its status and a JSON body {"code": …, "description": …}.
''' </summary>
Public Class StandInError
    Inherits Exception

    Public ReadOnly Property Status As Integer
    Public ReadOnly Property Code As String

    Public Sub New(status As Integer, code As String, description As String)
        MyBase.New(description)
        Me.Status = status
        Me.Code = code
    End Sub
End Class

''' <summary>
''' Runs a stand-in: "--port N [--data FILE] [--parent-pid N]"; --port 0 takes a free port. The first line on
''' standard output is "&lt;name&gt; listening on 127.0.0.1:PORT". --parent-pid ends the stand-in when that
''' process ends.
''' </summary>
Public Module HttpStandIn

    Private ReadOnly Lock As New Object

    ''' <summary>
    ''' Parses the arguments, loads the data (load gets the --data file, or Nothing) and serves requests
    ''' with handle until the process is stopped. Returns the exit code.
    ''' </summary>
    Public Function Run(name As String, args As String(), load As Action(Of String), handle As Func(Of HttpListenerRequest, JsonNode)) As Integer
        Dim port As Integer? = Nothing
        Dim dataPath As String = Nothing
        Dim parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Select Case args(i)
                    Case "--port" : i += 1 : port = Integer.Parse(args(i))
                    Case "--data" : i += 1 : dataPath = Path.GetFullPath(args(i))
                    Case "--parent-pid" : i += 1 : parentPid = Integer.Parse(args(i))
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 1
            End While
            If port Is Nothing Then Throw New ArgumentException("--port is needed")
            load(dataPath)
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is IOException
            Console.Error.WriteLine($"{name}: {ex.Message}")
            Console.Error.WriteLine($"usage: {name} --port N [--data FILE] [--parent-pid N]")
            Return 2
        End Try

        Return ServeRequests(name, port.Value, parentPid, Sub(context) Serve(context, handle))
    End Function

    ''' <summary>
    ''' Listens on 127.0.0.1:port (0: a free port), writes "&lt;name&gt; listening on 127.0.0.1:PORT" as the first
    ''' line on standard output, ends the program when the process parentPid ends, and hands every request to serve
    ''' on a thread of its own until the process is stopped. Returns the exit code. The stand-ins with their own
    ''' arguments and answers (RemoteAgent, KeyCloak, PaymentGateways) call it from their Main.
    ''' </summary>
    Public Function ServeRequests(name As String, port As Integer, parentPid As Integer?, serve As Action(Of HttpListenerContext)) As Integer
        Dim chosenPort As Integer
        Dim listener = Listen(port, chosenPort)
        Console.WriteLine($"{name} listening on 127.0.0.1:{chosenPort}")
        Console.Out.Flush()
        If parentPid IsNot Nothing Then WatchParent(parentPid.Value)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Return 0
            End Try
            ThreadPool.QueueUserWorkItem(Sub(state) serve(context))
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

    Private Sub Serve(context As HttpListenerContext, handle As Func(Of HttpListenerRequest, JsonNode))
        Dim status = 200
        Dim answer As JsonNode
        Try
            SyncLock Lock
                answer = handle(context.Request)
            End SyncLock
        Catch ex As StandInError
            status = ex.Status
            answer = New JsonObject From {{"code", ex.Code}, {"description", ex.Message}}
        Catch ex As Exception
            status = 500
            answer = New JsonObject From {{"code", "InternalError"}, {"description", ex.Message}}
        End Try
        Reply(context, status, "application/json; charset=utf-8", answer.ToJsonString())
    End Sub

    ''' <summary>
    ''' Logs the request with its status and sends the answer text; a client that went away is let go.
    ''' </summary>
    Public Sub Reply(context As HttpListenerContext, status As Integer, contentType As String, text As String)
        Console.WriteLine($"{DateTime.Now:s} {context.Request.HttpMethod} {context.Request.Url.PathAndQuery} -> {status}")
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

    ''' <summary>
    ''' The data file given with --data, else the one shipped beside the program.
    ''' </summary>
    Public Function DataFile(given As String, shipped As String) As String
        Return If(given, Path.Combine(AppContext.BaseDirectory, shipped))
    End Function

End Module
