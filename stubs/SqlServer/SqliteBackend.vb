' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.Data
Imports System.Globalization
Imports System.IO
Imports Microsoft.Data.Sqlite

''' <summary>
''' How a statement changed the session's transaction.
''' </summary>
Public Enum TransactionChange
    None
    Began
    Committed
    RolledBack
End Enum

''' <summary>
''' What one statement gave: a result set (Columns and Rows) or a row count, and any change of transaction.
''' </summary>
Public Class StatementResult
    Public Columns As List(Of ResultColumn)
    Public Rows As New List(Of Object())
    Public RowCount As Long
    Public HasCount As Boolean
    ''' <summary>The DONE token's CurCmd: 0xC1 SELECT, 0xC3 INSERT, 0xC4 DELETE, 0xC5 UPDATE.</summary>
    Public CurCmd As UShort
    Public Transaction As TransactionChange
    ''' <summary>False for statements that send no DONE of their own (SET, USE).</summary>
    Public SendsDone As Boolean = True
End Class

''' <summary>
''' One client session's SQLite connection: runs translated statements, keeps the transaction count
''' (T-SQL nesting) and SET NOCOUNT, and finds each result column's declared type.
''' </summary>
Public Class SqliteBackend
    Implements IDisposable

    Private ReadOnly _connection As SqliteConnection
    Private _tranCount As Integer
    Private ReadOnly _savepoints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>SET NOCOUNT ON: DONE tokens carry no row count.</summary>
    Public NoCount As Boolean

    ''' <summary>Declared column types by table (shared by all sessions; cleared by DDL).</summary>
    Private Shared ReadOnly DeclaredTypes As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    ''' <summary>Each result column's base table and column, by statement text (cleared by DDL).</summary>
    Private Shared ReadOnly Origins As New Dictionary(Of String, (Table As String, Column As String)())
    Private Shared ReadOnly CacheLock As New Object

    Public Sub New(path As String)
        _connection = New SqliteConnection(ConnectionString(path))
        _connection.Open()
        RunText("PRAGMA foreign_keys = ON")
    End Sub

    ''' <summary>The SQLite connection string for a database file.</summary>
    Public Shared Function ConnectionString(path As String) As String
        Return New SqliteConnectionStringBuilder With {.DataSource = path, .Pooling = False, .DefaultTimeout = 25}.ToString()
    End Function

    Public ReadOnly Property InTransaction As Boolean
        Get
            Return _tranCount > 0
        End Get
    End Property

#Region "Statements"

    ''' <summary>
    ''' Runs one translated statement with the values of its @variables (names compared without case).
    ''' Throws TdsException for an error the client should see.
    ''' </summary>
    Public Function Execute(statement As TranslatedStatement, values As IDictionary(Of String, Object)) As StatementResult
        Dim result As New StatementResult
        Select Case statement.Kind
            Case StatementKind.Ignore
                result.SendsDone = False
            Case StatementKind.NoCount
                NoCount = statement.Flag
                result.SendsDone = False
            Case StatementKind.BeginTran
                result.Transaction = BeginTransaction()
            Case StatementKind.CommitTran
                result.Transaction = CommitTransaction()
            Case StatementKind.RollbackTran
                result.Transaction = RollbackTransaction(statement.Name)
            Case StatementKind.SaveTran
                SaveTransaction(statement.Name)
            Case StatementKind.ExecProc
                Throw New TdsException(2812, $"Could not find stored procedure '{statement.Name}'.")
            Case StatementKind.Unsupported
                Throw New TdsException(50000, $"The SQL Server stand-in does not run {statement.Verb} blocks; add a rule to TSqlTranslator when the data layer needs one.")
            Case Else
                RunQuery(statement, values, result)
        End Select
        Return result
    End Function

    Private Sub RunQuery(statement As TranslatedStatement, values As IDictionary(Of String, Object), result As StatementResult)
        Try
            Using cmd = _connection.CreateCommand()
                cmd.CommandText = statement.Sql
                For Each name In statement.Variables
                    Dim value As Object = Nothing
                    If values Is Nothing OrElse Not values.TryGetValue(name, value) Then
                        Throw New TdsException(137, $"Must declare the scalar variable ""{name}"".", 15)
                    End If
                    cmd.Parameters.AddWithValue(name, ToSqliteValue(value))
                Next
                Using reader = cmd.ExecuteReader()
                    If reader.FieldCount > 0 Then
                        Dim origin = ColumnOrigins(statement.Sql, reader)
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            result.Rows.Add(row)
                        End While
                        result.Columns = New List(Of ResultColumn)
                        For i = 0 To reader.FieldCount - 1
                            Dim ordinal = i
                            result.Columns.Add(ResultColumn.Choose(reader.GetName(i), DeclaredType(origin(i).Table, origin(i).Column),
                                                                   result.Rows.Select(Function(r) r(ordinal)).ToList()))
                        Next
                        result.RowCount = result.Rows.Count
                        result.CurCmd = &HC1
                        result.HasCount = Not NoCount
                    End If
                    Select Case statement.Verb
                        Case "INSERT", "UPDATE", "DELETE", "REPLACE"
                            If reader.FieldCount = 0 Then result.RowCount = reader.RecordsAffected
                            result.CurCmd = If(statement.Verb = "DELETE", &HC4US, If(statement.Verb = "UPDATE", &HC5US, &HC3US))
                            result.HasCount = Not NoCount
                        Case "CREATE", "ALTER", "DROP"
                            ClearSchemaCaches()
                    End Select
                End Using
            End Using
        Catch ex As SqliteException
            NoticeLostTransaction()
            Throw TdsException.FromSqlite(ex)
        End Try
    End Sub

    ''' <summary>A parameter value as SQLite keeps it: dates as 'yyyy-MM-dd HH:mm:ss.fff', bits as 0/1, decimals as REAL.</summary>
    Public Shared Function ToSqliteValue(value As Object) As Object
        If value Is Nothing Then Return DBNull.Value
        If TypeOf value Is DateTime Then Return CDate(value).ToString(ResultColumn.StoredDateFormat, CultureInfo.InvariantCulture)
        If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
        If TypeOf value Is Decimal Then Return CDbl(CDec(value))
        Return value
    End Function

    ''' <summary>Runs SQLite text that gives no rows (transaction control, pragmas).</summary>
    Private Sub RunText(sql As String)
        Try
            Using cmd = _connection.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            NoticeLostTransaction()
            Throw TdsException.FromSqlite(ex)
        End Try
    End Sub

#End Region

#Region "Transactions"

    ''' <summary>BEGIN TRAN: the outermost one begins a SQLite transaction. IMMEDIATE takes the write lock at once
    ''' (waiting for another writer), so a transaction that reads and then writes never fails to upgrade its snapshot.</summary>
    Public Function BeginTransaction() As TransactionChange
        If _tranCount = 0 Then RunText("BEGIN IMMEDIATE")
        _tranCount += 1
        If _tranCount > 1 Then Return TransactionChange.None
        Return TransactionChange.Began
    End Function

    ''' <summary>COMMIT: the outermost one commits.</summary>
    Public Function CommitTransaction() As TransactionChange
        If _tranCount = 0 Then Throw New TdsException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        _tranCount -= 1
        If _tranCount > 0 Then Return TransactionChange.None
        _savepoints.Clear()
        RunText("COMMIT")
        Return TransactionChange.Committed
    End Function

    ''' <summary>ROLLBACK: to a savepoint when one has the name given, else the whole transaction.</summary>
    Public Function RollbackTransaction(Optional name As String = Nothing) As TransactionChange
        If Not String.IsNullOrEmpty(name) AndAlso _savepoints.Contains(name) Then
            RunText($"ROLLBACK TO ""{name.Replace("""", "")}""")
            Return TransactionChange.None
        End If
        If _tranCount = 0 Then Throw New TdsException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        _tranCount = 0
        _savepoints.Clear()
        RunText("ROLLBACK")
        Return TransactionChange.RolledBack
    End Function

    ''' <summary>SAVE TRAN name.</summary>
    Public Sub SaveTransaction(name As String)
        If _tranCount = 0 Then Throw New TdsException(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
        RunText($"SAVEPOINT ""{name.Replace("""", "")}""")
        _savepoints.Add(name)
    End Sub

    ''' <summary>
    ''' Reset connection (a pooled connection taken again): rolls back an open transaction and resets SET options.
    ''' </summary>
    Public Function Reset(keepTransaction As Boolean) As TransactionChange
        NoCount = False
        If keepTransaction OrElse _tranCount = 0 Then Return TransactionChange.None
        Return RollbackTransaction()
    End Function

    ''' <summary>After an error SQLite may have ended the transaction itself; keep the count true to it.</summary>
    Private Sub NoticeLostTransaction()
        If _tranCount > 0 AndAlso _connection.Handle IsNot Nothing AndAlso SQLitePCL.raw.sqlite3_get_autocommit(_connection.Handle) <> 0 Then
            _tranCount = 0
            _savepoints.Clear()
        End If
    End Sub

#End Region

#Region "Declared types"

    ''' <summary>The base table and column of each result column (Nothing for expressions).</summary>
    Private Shared Function ColumnOrigins(sql As String, reader As SqliteDataReader) As (Table As String, Column As String)()
        SyncLock CacheLock
            Dim cached As (Table As String, Column As String)() = Nothing
            If Origins.TryGetValue(sql, cached) Then Return cached
        End SyncLock
        Dim result(reader.FieldCount - 1) As (Table As String, Column As String)
        Dim schema = reader.GetSchemaTable()
        For Each row As DataRow In schema.Rows
            Dim i = CInt(row("ColumnOrdinal"))
            If Not TypeOf row("BaseTableName") Is String OrElse Not TypeOf row("BaseColumnName") Is String Then Continue For
            result(i) = (CStr(row("BaseTableName")), CStr(row("BaseColumnName")))
        Next
        SyncLock CacheLock
            Origins(sql) = result
        End SyncLock
        Return result
    End Function

    ''' <summary>A column's type as its table declares it, e.g. "DECIMAL(18,2)" (Nothing when unknown).</summary>
    Private Function DeclaredType(table As String, column As String) As String
        If String.IsNullOrEmpty(table) OrElse String.IsNullOrEmpty(column) Then Return Nothing
        Dim columns As Dictionary(Of String, String) = Nothing
        SyncLock CacheLock
            If Not DeclaredTypes.TryGetValue(table, columns) Then
                columns = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Using cmd = _connection.CreateCommand()
                    cmd.CommandText = "SELECT name, type FROM pragma_table_info(@table)"
                    cmd.Parameters.AddWithValue("@table", table)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            columns(reader.GetString(0)) = reader.GetString(1)
                        End While
                    End Using
                End Using
                DeclaredTypes(table) = columns
            End If
        End SyncLock
        Dim declared As String = Nothing
        Return If(columns.TryGetValue(column, declared), declared, Nothing)
    End Function

    Private Shared Sub ClearSchemaCaches()
        SyncLock CacheLock
            DeclaredTypes.Clear()
            Origins.Clear()
        End SyncLock
    End Sub

#End Region

#Region "Loading a script"

    ''' <summary>
    ''' Runs a T-SQL script (batches separated by GO lines) into a new database file. The file appears only
    ''' when the whole script ran; an error names the statement and leaves no file.
    ''' </summary>
    Public Shared Sub LoadScript(scriptPath As String, databasePath As String)
        Dim temporary = databasePath & ".loading"
        DeleteDatabase(temporary)
        Try
            Using backend As New SqliteBackend(temporary)
                For Each batch In SqlTokenizer.SplitBatches(File.ReadAllText(scriptPath))
                    For Each tokens In SqlTokenizer.SplitStatements(SqlTokenizer.Tokenize(batch))
                        Dim statement = TSqlTranslator.Translate(tokens)
                        Try
                            backend.Execute(statement, Nothing)
                        Catch ex As TdsException
                            Throw New InvalidDataException($"{scriptPath}: error {ex.Number}: {ex.Message}{Environment.NewLine}in: {String.Concat(tokens.Select(Function(t) t.Text)).Trim()}{Environment.NewLine}as SQLite: {statement.Sql}", ex)
                        End Try
                    Next
                Next
                If backend.InTransaction Then backend.CommitTransaction()
            End Using
            File.Move(temporary, databasePath)
        Finally
            DeleteDatabase(temporary)
        End Try
    End Sub

    ''' <summary>Deletes a database file with its journal files.</summary>
    Public Shared Sub DeleteDatabase(path As String)
        For Each suffix In {"", "-journal", "-wal", "-shm"}
            If File.Exists(path & suffix) Then File.Delete(path & suffix)
        Next
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _connection.Dispose()
    End Sub

End Class
