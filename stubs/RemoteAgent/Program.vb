' Remote agent stand-in: this program stands in for the remote provisioning servers the panel commands (the
' Hyper-V hosts of the VPS module, and the Active Directory, Exchange, Skype for Business, SharePoint, CRM, RDS
' and spam-filter servers), which can't be had on this machine. The panel's RendaVik.TalriRel.RemoteServer
' client code sends it JSON requests over HTTP; it keeps the objects it is told to create, change, list and
' remove (virtual machines, network adapters, files, jobs, mailboxes, directory users, …) in a JSON file and
' answers from them. It has no canned answers.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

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
''' "RemoteAgent listening on 127.0.0.1:PORT" (the listening loop is stubs/HttpStandIn's).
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

        Return HttpStandIn.ServeRequests("RemoteAgent", port.Value, parentPid, AddressOf Serve)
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
        HttpStandIn.Reply(context, status, "application/json; charset=utf-8", answer.ToJsonString())
    End Sub

End Module
