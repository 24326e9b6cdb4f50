Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer, built with the tests) on a free port of 127.0.0.1 with a
''' fresh database file, optionally made from a T-SQL script, and stops it and deletes the file on Dispose.
''' A fixture inherits it and passes the script to the constructor, e.g. MyBase.New(RepoPath("TalriRel/App_Data/….sql")).
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _standIn As StandInProcess

    ''' <summary>The stand-in's SQLite database file.</summary>
    Public ReadOnly Property DatabasePath As String

    ''' <summary>A SqlClient connection string to the stand-in.</summary>
    Public ReadOnly Property ConnectionString As String

    ''' <summary>Starts the stand-in with a database made from the T-SQL script given (Nothing: empty).</summary>
    Protected Sub New(schemaScript As String)
        DatabasePath = Path.Combine(Path.GetTempPath(), "talrirel-test-" & Guid.NewGuid().ToString("N") & ".db")
        Dim arguments = $"--db ""{DatabasePath}"""
        If schemaScript IsNot Nothing Then arguments &= $" --load ""{Path.GetFullPath(schemaScript)}"""
        Try
            _standIn = New StandInProcess("SQL Server stand-in", StandInProcess.BuiltDll("SqlServer", "TALRIREL_SQLSERVER_DLL"), arguments)
        Catch
            DeleteDatabase()
            Throw
        End Try
        ConnectionString = $"Server=127.0.0.1,{Port};Database=TalriRel;User ID=sa;Password=StandIn-1;Pooling=true"
    End Sub

    ''' <summary>The port the stand-in listens on.</summary>
    Public ReadOnly Property Port As Integer
        Get
            Return _standIn.Port
        End Get
    End Property

    ''' <summary>Stops the stand-in and deletes its database file.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SqlConnection.ClearPool(New SqlConnection(ConnectionString))
        _standIn.Dispose()
        DeleteDatabase()
    End Sub

    Private Sub DeleteDatabase()
        For Each suffix In {"", "-wal", "-shm", "-journal"}
            Try
                File.Delete(DatabasePath & suffix)
            Catch ex As IOException
            End Try
        Next
    End Sub

End Class
