Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' A stand-in of stubs/ (a net10.0 program built with the tests) run with dotnet on a free port of 127.0.0.1:
''' started with "--port 0 --parent-pid &lt;this process&gt;" and the arguments given, it names its port in its
''' first line ("… listening on 127.0.0.1:PORT"); Dispose stops it.
''' </summary>
Public NotInheritable Class StandInProcess
    Implements IDisposable

    Private ReadOnly _name As String
    Private ReadOnly _process As Process
    Private ReadOnly _output As New StringBuilder
    Private ReadOnly _listening As New ManualResetEventSlim(False)
    Private _disposed As Boolean

    ''' <summary>The port the stand-in listens on.</summary>
    Public ReadOnly Property Port As Integer

    ''' <summary>Starts the program (the path of its dll) and waits until it accepts connections.</summary>
    Public Sub New(name As String, dll As String, arguments As String)
        _name = name
        Dim dotnet = Environment.GetEnvironmentVariable("DOTNET_HOST_PATH")
        If String.IsNullOrEmpty(dotnet) OrElse Not File.Exists(dotnet) Then dotnet = "dotnet"
        Dim info As New ProcessStartInfo(dotnet, $"""{dll}"" --port 0 --parent-pid {Process.GetCurrentProcess().Id} {arguments}") With {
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
                Throw New InvalidOperationException($"The {name} {why}:{Environment.NewLine}{Output}")
            End If
        End While
        WaitUntilAccepting()
    End Sub

    Private Sub OnOutput(sender As Object, e As DataReceivedEventArgs)
        If e.Data Is Nothing Then Return
        SyncLock _output
            _output.AppendLine(e.Data)
        End SyncLock
        Dim m = Regex.Match(e.Data, "listening on 127\.0\.0\.1:(\d+)")
        If m.Success AndAlso Not _listening.IsSet Then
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
        Dispose()
        Throw New InvalidOperationException($"The {_name} does not accept connections on port {Port}.")
    End Sub

    ''' <summary>What the stand-in wrote to standard output and standard error so far.</summary>
    Public ReadOnly Property Output As String
        Get
            SyncLock _output
                Return _output.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Waits up to 10 s for the text to appear in the output (which is read as it comes); False when it did not.</summary>
    Public Function WaitForOutput(text As String) As Boolean
        Dim deadline = DateTime.UtcNow.AddSeconds(10)
        While Not Output.Contains(text)
            If DateTime.UtcNow > deadline Then Return False
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>Stops the stand-in.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _disposed Then Return
        _disposed = True
        Try
            If Not _process.HasExited Then _process.Kill()
            _process.WaitForExit(10000)
        Catch ex As InvalidOperationException
            ' it has ended already
        End Try
        _process.Dispose()
    End Sub

    ''' <summary>The built stand-in stubs/&lt;name&gt;/bin/&lt;the tests' configuration&gt;/net10.0/&lt;name&gt;.dll
    ''' (the environment variable given, if set, overrides it).</summary>
    Public Shared Function BuiltDll(name As String, Optional overrideVariable As String = Nothing) As String
        Dim given = If(overrideVariable Is Nothing, Nothing, Environment.GetEnvironmentVariable(overrideVariable))
        If Not String.IsNullOrEmpty(given) Then Return given
        Dim configuration = New DirectoryInfo(TestDirectory).Parent.Name
        For Each candidate In {configuration, "Debug", "Release"}
            Dim dll = RepoPath($"stubs/{name}/bin/{candidate}/net10.0/{name}.dll")
            If File.Exists(dll) Then Return dll
        Next
        Throw New FileNotFoundException($"The {name} stand-in is not built: dotnet build stubs/{name} -c {configuration}")
    End Function

End Class
