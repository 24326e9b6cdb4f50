Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer, built with the tests) on a free port of 127.0.0.1 with a
''' fresh database file, optionally made from a T-SQL script, and stops it and deletes the file on Dispose.
''' Use it through IClassFixture(Of SqlServerFixture) or a collection fixture; a fixture with a schema
''' inherits it and passes the script to the constructor, e.g. MyBase.New(RepoPath("001_RendaVik/src/App_Data/….sql")).
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _process As Process
    Private ReadOnly _output As New StringBuilder
    Private ReadOnly _listening As New ManualResetEventSlim(False)

    ''' <summary>The port the stand-in listens on.</summary>
    Public ReadOnly Property Port As Integer

    ''' <summary>The stand-in's SQLite database file.</summary>
    Public ReadOnly Property DatabasePath As String

    ''' <summary>A SqlClient connection string to the stand-in.</summary>
    Public ReadOnly Property ConnectionString As String

#Region "Start and stop"

    ''' <summary>Starts the stand-in with an empty database.</summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>Starts the stand-in with a database made from the T-SQL script given (Nothing: empty).
    ''' Protected: xunit wants one public constructor, so a fixture with a schema inherits this class.</summary>
    Protected Sub New(schemaScript As String)
        DatabasePath = Path.Combine(Path.GetTempPath(), "talrirel-test-" & Guid.NewGuid().ToString("N") & ".db")
        Dim arguments = $"""{StandInPath()}"" --port 0 --db ""{DatabasePath}"" --parent-pid {Process.GetCurrentProcess().Id}"
        If schemaScript IsNot Nothing Then arguments &= $" --load ""{Path.GetFullPath(schemaScript)}"""

        Dim dotnet = Environment.GetEnvironmentVariable("DOTNET_HOST_PATH")
        If String.IsNullOrEmpty(dotnet) OrElse Not File.Exists(dotnet) Then dotnet = "dotnet"
        Dim info As New ProcessStartInfo(dotnet, arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
        _process = New Process With {.StartInfo = info}
        AddHandler _process.OutputDataReceived, AddressOf OnOutput
        AddHandler _process.ErrorDataReceived, AddressOf OnOutput
        _process.Start()
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()

        Dim deadline = DateTime.UtcNow.AddSeconds(60)
        While Not _listening.Wait(100)
            If _process.HasExited OrElse DateTime.UtcNow > deadline Then
                Dim why = If(_process.HasExited, $"exited with code {_process.ExitCode}", "did not start listening within 60 s")
                Dispose()
                Throw New InvalidOperationException($"The SQL Server stand-in {why}:{Environment.NewLine}{Output}")
            End If
        End While
        WaitUntilAccepting()
        ConnectionString = $"Server=127.0.0.1,{Port};Database=TalriRel;User ID=sa;Password=StandIn-1;Pooling=true"
    End Sub

    Private Sub OnOutput(sender As Object, e As DataReceivedEventArgs)
        If e.Data Is Nothing Then Return
        SyncLock _output
            _output.AppendLine(e.Data)
        End SyncLock
        Dim m = Regex.Match(e.Data, "^listening on 127\.0\.0\.1:(\d+)")
        If m.Success Then
            _Port = Integer.Parse(m.Groups(1).Value)
            _listening.Set()
        End If
    End Sub

    Private Sub WaitUntilAccepting()
        For attempt = 1 To 50
            Try
                Using client As New TcpClient()
                    client.Connect("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException($"The SQL Server stand-in does not accept connections on port {Port}.")
    End Sub

    ''' <summary>What the stand-in wrote to standard output and standard error so far (its errors name the statement).</summary>
    Public ReadOnly Property Output As String
        Get
            SyncLock _output
                Return _output.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Stops the stand-in and deletes its database file.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If ConnectionString IsNot Nothing Then SqlConnection.ClearPool(New SqlConnection(ConnectionString))
        Try
            If Not _process.HasExited Then _process.Kill()
            _process.WaitForExit(10000)
        Catch ex As InvalidOperationException
            ' it has ended already
        End Try
        _process.Dispose()
        For Each suffix In {"", "-wal", "-shm", "-journal"}
            Try
                File.Delete(DatabasePath & suffix)
            Catch ex As IOException
            End Try
        Next
    End Sub

#End Region

#Region "Paths"

    ''' <summary>The folder of the test assembly (not a shadow copy).</summary>
    Public Shared ReadOnly Property TestDirectory As String
        Get
            Return Path.GetDirectoryName(New Uri(GetType(SqlServerFixture).Assembly.CodeBase).LocalPath)
        End Get
    End Property

    ''' <summary>The root of the checkout: the first folder above the tests that holds stubs/SqlServer.</summary>
    Public Shared ReadOnly Property RepoRoot As String
        Get
            Dim folder = New DirectoryInfo(TestDirectory)
            While folder IsNot Nothing
                If File.Exists(Path.Combine(folder.FullName, "stubs", "SqlServer", "SqlServer.vbproj")) Then Return folder.FullName
                folder = folder.Parent
            End While
            Throw New DirectoryNotFoundException($"No checkout with stubs/SqlServer above {TestDirectory}.")
        End Get
    End Property

    ''' <summary>A path inside the checkout, from a relative path with forward slashes.</summary>
    Public Shared Function RepoPath(relative As String) As String
        Return Path.Combine(RepoRoot, relative.Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    ''' <summary>The built stand-in: stubs/SqlServer/bin/&lt;the tests' configuration&gt;/net10.0/SqlServer.dll
    ''' (TALRIREL_SQLSERVER_DLL overrides it).</summary>
    Private Shared Function StandInPath() As String
        Dim given = Environment.GetEnvironmentVariable("TALRIREL_SQLSERVER_DLL")
        If Not String.IsNullOrEmpty(given) Then Return given
        Dim configuration = New DirectoryInfo(TestDirectory).Parent.Name
        For Each candidate In {configuration, "Debug", "Release"}
            Dim dll = RepoPath($"stubs/SqlServer/bin/{candidate}/net10.0/SqlServer.dll")
            If File.Exists(dll) Then Return dll
        Next
        Throw New FileNotFoundException($"The SQL Server stand-in is not built: dotnet build stubs/SqlServer -c {configuration}")
    End Function

#End Region

End Class
