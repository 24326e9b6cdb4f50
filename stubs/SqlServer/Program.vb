' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The SQL Server stand-in's entry point.
''' </summary>
''' <remarks>
''' Usage:
'''   SqlServer --db FILE --load SCRIPT            run a T-SQL script into a new database file, then exit
'''   SqlServer --db FILE --port N                 serve the database on 127.0.0.1:N (0: any free port)
'''   SqlServer --db FILE --load SCRIPT --port N   load when FILE does not exist yet, then serve
''' Options: --parent-pid N (exit when that process has ended), --verbose (log every statement).
''' When serving, the first line on standard output is "listening on 127.0.0.1:PORT".
''' </remarks>
Public Module Program

    Public Verbose As Boolean
    Private ReadOnly LogLock As New Object

    Public Function Main(args As String()) As Integer
        Dim port As Integer? = Nothing
        Dim database As String = Nothing, script As String = Nothing
        Dim parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Select Case args(i)
                    Case "--port" : i += 1 : port = Integer.Parse(args(i))
                    Case "--db" : i += 1 : database = Path.GetFullPath(args(i))
                    Case "--load" : i += 1 : script = Path.GetFullPath(args(i))
                    Case "--parent-pid" : i += 1 : parentPid = Integer.Parse(args(i))
                    Case "--verbose" : Verbose = True
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 1
            End While
            If database Is Nothing OrElse (port Is Nothing AndAlso script Is Nothing) Then Throw New ArgumentException("--db is needed, with --port and/or --load")
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
            Console.Error.WriteLine($"SqlServer: {ex.Message}")
            Console.Error.WriteLine("usage: SqlServer --db FILE [--load SCRIPT] [--port N] [--parent-pid N] [--verbose]")
            Return 2
        End Try

        If script IsNot Nothing Then
            If File.Exists(database) Then
                If port Is Nothing Then
                    Console.Error.WriteLine($"SqlServer: {database} exists already; --load makes a new database file only.")
                    Return 2
                End If
            Else
                Try
                    SqliteBackend.LoadScript(script, database)
                    Console.WriteLine($"loaded {script} into {database}")
                Catch ex As Exception When TypeOf ex Is InvalidDataException OrElse TypeOf ex Is IOException
                    Console.Error.WriteLine($"SqlServer: {ex.Message}")
                    Return 1
                End Try
            End If
        End If

        If port IsNot Nothing Then Serve(port.Value, database, parentPid)
        Return 0
    End Function

    ''' <summary>
    ''' Listens on 127.0.0.1 and serves each connection on its own thread, until the process is stopped.
    ''' </summary>
    Private Sub Serve(port As Integer, database As String, parentPid As Integer?)
        Using connection As New Microsoft.Data.Sqlite.SqliteConnection(SqliteBackend.ConnectionString(database))
            connection.Open()
            Using cmd = connection.CreateCommand()
                cmd.CommandText = "PRAGMA journal_mode = WAL"
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{CType(listener.LocalEndpoint, IPEndPoint).Port}, database {database}")
        Console.Out.Flush()
        If parentPid IsNot Nothing Then WatchParent(parentPid.Value)

        Dim count = 0
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            count += 1
            Dim session As New TdsSession(client, database, count)
            Dim thread As New Thread(AddressOf session.Run) With {.IsBackground = True, .Name = $"tds-{count}"}
            thread.Start()
        Loop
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
                Log($"parent process {pid} has ended; stopping")
                Environment.Exit(0)
            End Sub) With {.IsBackground = True}
        watcher.Start()
    End Sub

    ''' <summary>Writes a line to standard error.</summary>
    Public Sub Log(message As String)
        SyncLock LogLock
            Console.Error.WriteLine(message)
        End SyncLock
    End Sub

End Module
