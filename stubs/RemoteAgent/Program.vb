' Remote agent stand-in: this program stands in for the remote provisioning servers the panel commands (the
' Hyper-V hosts of the VPS module, and the Active Directory, Exchange, Skype for Business, SharePoint, CRM, RDS
' and spam-filter servers), which can't be had on this machine. The panel's RendaVik.TalriRel.RemoteServer
' client code sends it JSON requests over HTTP; it keeps the objects it is told to create, change, list and
' remove (virtual machines, network adapters, files, jobs, mailboxes, directory users, …) in a JSON file and
' answers from them. It has no canned answers.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Threading

''' <summary>
''' The agent's entry point and HTTP front.
''' </summary>
''' <remarks>
''' Usage:
'''   RemoteAgent --port N --store FILE [--files DIR] [--version V] [--parent-pid N]
''' --port 0 takes any free port. --store is the JSON file the objects are kept in (made when missing).
''' --files is the folder that holds the servers' files (default: FILE.files beside the store).
''' --version sets the version of the server software the agent reports (kept in the store).
''' --parent-pid ends the agent when that process ends. The first line on standard output is
''' "listening on 127.0.0.1:PORT, store FILE".
''' Protocol: POST http://127.0.0.1:PORT/OPERATION with a JSON object; the answer is a JSON object, or on
''' failure an HTTP error status with {"error": "message"}. Operations: see Agent.
''' </remarks>
Public Module Program

    Private ReadOnly Lock As New Object
    Private _agent As Agent

    Public Function Main(args As String()) As Integer
        Dim port As Integer? = Nothing
        Dim storePath As String = Nothing, filesRoot As String = Nothing, version As String = Nothing
        Dim parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Select Case args(i)
                    Case "--port" : i += 1 : port = Integer.Parse(args(i))
                    Case "--store" : i += 1 : storePath = Path.GetFullPath(args(i))
                    Case "--files" : i += 1 : filesRoot = Path.GetFullPath(args(i))
                    Case "--version" : i += 1 : version = args(i)
                    Case "--parent-pid" : i += 1 : parentPid = Integer.Parse(args(i))
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 1
            End While
            If port Is Nothing OrElse storePath Is Nothing Then Throw New ArgumentException("--port and --store are needed")
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
            Console.Error.WriteLine($"RemoteAgent: {ex.Message}")
            Console.Error.WriteLine("usage: RemoteAgent --port N --store FILE [--files DIR] [--version V] [--parent-pid N]")
            Return 2
        End Try
        If filesRoot Is Nothing Then filesRoot = storePath & ".files"

        Dim store As ObjectStore
        Try
            store = New ObjectStore(storePath)
        Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is InvalidDataException OrElse TypeOf ex Is InvalidOperationException
            Console.Error.WriteLine($"RemoteAgent: {storePath} cannot be read: {ex.Message}")
            Return 1
        End Try
        _agent = New Agent(store, filesRoot)
        If version IsNot Nothing Then SetVersion(version)

        Dim listener = Listen(port.Value)
        Console.WriteLine($"listening on 127.0.0.1:{CurrentPort}, store {storePath}")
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

    Private CurrentPort As Integer

    ''' <summary>
    ''' Starts listening on 127.0.0.1; port 0 takes a free port.
    ''' </summary>
    Private Function Listen(port As Integer) As HttpListener
        Dim attempts = If(port = 0, 20, 1)
        For attempt = 1 To attempts
            Dim chosen = port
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
                CurrentPort = chosen
                Return listener
            Catch ex As HttpListenerException When attempt < attempts
                listener.Close()
            End Try
        Next
        Throw New InvalidOperationException("no free port")
    End Function

    ''' <summary>
    ''' Records the version of the server software the agent reports.
    ''' </summary>
    Private Sub SetVersion(version As String)
        Dim fields As New JsonObject From {{"version", version}}
        SyncLock Lock
            Try
                _agent.Run("change", New JsonObject From {{"kind", "agent"}, {"id", "self"}, {"fields", fields}})
            Catch ex As AgentException When ex.Status = 404
                _agent.Run("create", New JsonObject From {{"kind", "agent"}, {"id", "self"}, {"fields", fields.DeepClone()}})
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Answers one request: the path names the operation, the body is its JSON object.
    ''' </summary>
    Private Sub Serve(context As HttpListenerContext)
        Dim status = 200
        Dim answer As JsonObject
        Dim operation = context.Request.Url.AbsolutePath.Trim("/"c)
        Try
            If context.Request.HttpMethod <> "POST" AndAlso Not (context.Request.HttpMethod = "GET" AndAlso operation.Equals("info", StringComparison.OrdinalIgnoreCase)) Then
                Throw New AgentException(405, "Send requests with POST.")
            End If
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Dim request As JsonObject
            If body.Trim().Length = 0 Then
                request = New JsonObject
            Else
                request = TryCast(JsonNode.Parse(body), JsonObject)
                If request Is Nothing Then Throw New AgentException(400, "The request body must be a JSON object.")
            End If
            SyncLock Lock
                answer = _agent.Run(operation, request)
            End SyncLock
        Catch ex As AgentException
            status = ex.Status
            answer = New JsonObject From {{"error", ex.Message}}
        Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            status = 400
            answer = New JsonObject From {{"error", "The request is not valid JSON for this operation: " & ex.Message}}
        Catch ex As Exception
            status = 500
            answer = New JsonObject From {{"error", ex.Message}}
        End Try
        If status >= 400 Then Console.Error.WriteLine($"{operation}: {status} {answer("error")}")
        Try
            Dim bytes = Encoding.UTF8.GetBytes(answer.ToJsonString())
            context.Response.StatusCode = status
            context.Response.ContentType = "application/json; charset=utf-8"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            ' The client went away.
        End Try
    End Sub

    ''' <summary>Ends the program when the process that started it has ended (no stand-in is left behind).</summary>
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
                Console.Error.WriteLine($"parent process {pid} has ended; stopping")
                Environment.Exit(0)
            End Sub) With {.IsBackground = True}
        watcher.Start()
    End Sub

End Module
