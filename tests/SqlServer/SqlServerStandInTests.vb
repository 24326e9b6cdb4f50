Imports System.Data
Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' The SQL Server stand-in, through the real System.Data.SqlClient of Mono: typed result sets, parameters,
''' adapters, transactions, errors, pooled connections, attention and long text.
''' </summary>
Public Class SqlServerStandInTests
    Implements IClassFixture(Of SqlServerFixture)

    Private ReadOnly _server As SqlServerFixture

    Public Sub New(server As SqlServerFixture)
        _server = server
    End Sub

#Region "Helpers"

    Private Function Open() As SqlConnection
        Dim connection As New SqlConnection(_server.ConnectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>Runs T-SQL text with parameters given as name, value pairs; returns ExecuteScalar's value.</summary>
    Private Function Scalar(sql As String, ParamArray parameters As Object()) As Object
        Using connection = Open(), cmd As New SqlCommand(sql, connection)
            For i = 0 To parameters.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(parameters(i)), If(parameters(i + 1), DBNull.Value))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A table of every column type the data layer reads.</summary>
    Private Sub CreateTypedTable(name As String)
        Scalar($"CREATE TABLE dbo.[{name}] (
                    Id INT IDENTITY(1,1) NOT NULL, Qty INT NULL, Big BIGINT NULL, Flag BIT NULL, Stamp DATETIME NULL,
                    Amount DECIMAL(18,2) NULL, Ratio FLOAT NULL, Label NVARCHAR(50) NULL, Notes NVARCHAR(MAX) NULL,
                    CONSTRAINT PK_{name} PRIMARY KEY CLUSTERED (Id ASC))")
    End Sub

#End Region

#Region "Result sets and parameters"

    <Fact>
    Public Sub ReaderGivesTypedValuesAndNulls()
        CreateTypedTable("Typed")
        Scalar("INSERT INTO Typed (Qty, Big, Flag, Stamp, Amount, Ratio, Label) VALUES (42, 5000000000, 1, '2024-02-29 13:45:30.500', 12.34, 0.25, N'Grüße')
                INSERT INTO Typed (Label) VALUES (NULL)")

        Using connection = Open(), cmd As New SqlCommand("SELECT TOP 5 Id, Qty, Big, Flag, Stamp, Amount, Ratio, Label, ISNULL(Label, N'none') AS Shown, GETDATE() AS Now FROM [dbo].[Typed] ORDER BY Id", connection)
            Using reader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(1, reader.GetInt32(0))
                Assert.Equal(42, reader.GetInt32(1))
                Assert.Equal(5000000000L, reader.GetInt64(2))
                Assert.True(reader.GetBoolean(3))
                Assert.Equal(New DateTime(2024, 2, 29, 13, 45, 30, 500), reader.GetDateTime(4))
                Assert.Equal("12.34", reader.GetDecimal(5).ToString(Globalization.CultureInfo.InvariantCulture))
                Assert.Equal(0.25, reader.GetDouble(6))
                Assert.Equal("Grüße", reader.GetString(7))
                Assert.InRange(reader.GetDateTime(9), DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))

                Assert.True(reader.Read())
                For i = 1 To 7
                    Assert.True(reader.IsDBNull(i), $"column {i}")
                Next
                Assert.Equal("none", reader.GetString(8))
                Assert.False(reader.Read())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ParametersRoundTripThroughInsertAndSelect()
        CreateTypedTable("Params")
        Dim stamp = New DateTime(2023, 12, 31, 23, 59, 58, 997)
        Dim id = CInt(Scalar("INSERT INTO Params (Qty, Big, Flag, Stamp, Amount, Ratio, Label, Notes) VALUES (@qty, @big, @flag, @stamp, @amount, @ratio, @label, @notes)
                              SELECT SCOPE_IDENTITY()",
                             "@qty", 7, "@big", Long.MaxValue, "@flag", True, "@stamp", stamp, "@amount", 12.34D, "@ratio", 1.5, "@label", "O'Brien", "@notes", Nothing))
        Assert.True(id > 0)

        Using connection = Open(), cmd As New SqlCommand("SELECT Qty, Big, Flag, Stamp, Amount, Ratio, Label, Notes FROM Params WHERE Id = @ID AND Label = @label", connection)
            cmd.Parameters.Add("@id", SqlDbType.Int).Value = id
            cmd.Parameters.Add("@label", SqlDbType.NVarChar, 50).Value = "o'brien"
            Using reader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(7, reader.GetInt32(0))
                Assert.Equal(Long.MaxValue, reader.GetInt64(1))
                Assert.True(reader.GetBoolean(2))
                Assert.Equal(stamp, reader.GetDateTime(3))
                Assert.Equal(12.34D, reader.GetDecimal(4))
                Assert.Equal(1.5, reader.GetDouble(5))
                Assert.Equal("O'Brien", reader.GetString(6))
                Assert.True(reader.IsDBNull(7))
            End Using
            cmd.CommandText = "UPDATE Params SET Amount = Amount + @add WHERE Id = @id"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@id", id)
            cmd.Parameters.AddWithValue("@add", 0.66D)
            Assert.Equal(1, cmd.ExecuteNonQuery())
        End Using
        Assert.Equal(13D, CDec(Scalar("SELECT Amount FROM Params WHERE Id = @id", "@id", id)))
    End Sub

    <Fact>
    Public Sub LongTextRoundTripsAsNVarCharMax()
        CreateTypedTable("Long")
        Dim text = String.Concat(Enumerable.Range(0, 8000).Select(Function(i) $"{i:0000}é"))   ' 40,000 characters: more than a u16 length and a packet hold
        Dim id = CInt(Scalar("INSERT INTO Long (Notes, Label) VALUES (@notes, N'short'); SELECT CAST(SCOPE_IDENTITY() AS INT)", "@notes", text))

        Assert.Equal(text, CStr(Scalar("SELECT Notes FROM Long WHERE Id = @id", "@id", id)))
        Assert.Equal(text.Length, CInt(Scalar("SELECT LEN(Notes) FROM Long WHERE Id = @id", "@id", id)))
        Using connection = Open(), adapter As New SqlDataAdapter("SELECT Label, Notes, Notes || '!' AS Shouted FROM Long", connection)
            Dim table As New DataTable
            adapter.Fill(table)
            Assert.Equal("short", CStr(table.Rows(0)("Label")))
            Assert.Equal(text & "!", CStr(table.Rows(0)("Shouted")))
        End Using
    End Sub

    <Fact>
    Public Sub AdapterFillsTableAndTwoResultSets()
        CreateTypedTable("Filled")
        For i = 1 To 5
            Scalar("INSERT INTO Filled (Qty, Amount, Label) VALUES (@i, @amount, @label)", "@i", i, "@amount", i * 1.5D, "@label", $"row {i}")
        Next
        Using connection = Open()
            Dim table As New DataTable
            Using adapter As New SqlDataAdapter("SELECT Id, Qty, Amount, Label FROM Filled WHERE Qty > @min ORDER BY Qty", connection)
                adapter.SelectCommand.Parameters.AddWithValue("@min", 1)
                Assert.Equal(4, adapter.Fill(table))
            End Using
            Assert.Equal(GetType(Integer), table.Columns("Id").DataType)
            Assert.Equal(GetType(Decimal), table.Columns("Amount").DataType)
            Assert.Equal(7.5D, CDec(table.Rows(3)("Amount")))

            Dim data As New DataSet
            Using adapter As New SqlDataAdapter("SET NOCOUNT ON; SELECT COUNT(*) AS N FROM Filled; SELECT Label FROM Filled WHERE Qty <= 2", connection)
                adapter.Fill(data)
            End Using
            Assert.Equal(2, data.Tables.Count)
            Assert.Equal(5, CInt(data.Tables(0).Rows(0)("N")))
            Assert.Equal(2, data.Tables(1).Rows.Count)
        End Using
    End Sub

#End Region

#Region "Transactions, errors, sessions"

    <Fact>
    Public Sub TransactionsRollBackAndCommit()
        Scalar("CREATE TABLE Ledger (Id INT IDENTITY(1,1) PRIMARY KEY, Note NVARCHAR(20))")
        Using connection = Open()
            Using tx = connection.BeginTransaction()
                Assert.Equal(1, New SqlCommand("INSERT INTO Ledger (Note) VALUES ('undone')", connection, tx).ExecuteNonQuery())
                Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Ledger")))   ' another connection does not see it
                tx.Rollback()
            End Using
            Using tx = connection.BeginTransaction(IsolationLevel.Serializable)
                Dim cmd As New SqlCommand("INSERT INTO Ledger (Note) VALUES (@note)", connection, tx)
                cmd.Parameters.AddWithValue("@note", "kept")
                cmd.ExecuteNonQuery()
                tx.Commit()
            End Using
            Assert.Equal("kept", CStr(New SqlCommand("SELECT Note FROM Ledger", connection).ExecuteScalar()))
        End Using
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Ledger")))
    End Sub

    <Fact>
    Public Sub ConcurrentReadThenWriteTransactionsAllCommit()
        Scalar("CREATE TABLE Busy (Id INT IDENTITY(1,1) PRIMARY KEY, Worker INT, Seen INT)")
        Dim failures As New Concurrent.ConcurrentQueue(Of Exception)
        Dim workers = Enumerable.Range(1, 4).Select(Function(worker) New Threading.Thread(
            Sub()
                Try
                    For i = 1 To 10
                        Using connection = Open(), tx = connection.BeginTransaction()
                            Dim cmd As New SqlCommand("SELECT COUNT(*) FROM Busy WHERE Worker = @worker", connection, tx)
                            cmd.Parameters.AddWithValue("@worker", worker)
                            cmd.Parameters.AddWithValue("@seen", CInt(cmd.ExecuteScalar()))
                            cmd.CommandText = "INSERT INTO Busy (Worker, Seen) VALUES (@worker, @seen)"
                            cmd.ExecuteNonQuery()
                            tx.Commit()
                        End Using
                    Next
                Catch ex As Exception
                    failures.Enqueue(ex)
                End Try
            End Sub)).ToList()
        workers.ForEach(Sub(w) w.Start())
        workers.ForEach(Sub(w) w.Join())
        Assert.Empty(failures)
        Assert.Equal(40, CInt(Scalar("SELECT COUNT(*) FROM Busy")))
    End Sub

    <Fact>
    Public Sub ErrorsBecomeSqlExceptionsAndTheConnectionLivesOn()
        Using connection = Open()
            Dim missing = Assert.Throws(Of SqlException)(Sub() Call New SqlCommand("SELECT * FROM NoSuchTable", connection).ExecuteReader().Dispose())
            Assert.Equal(208, missing.Number)
            Assert.Contains("NoSuchTable", missing.Message)

            Dim cmd As New SqlCommand("SELECT Nope FROM Ledger2 WHERE Id = @id", connection)
            cmd.Parameters.AddWithValue("@id", 1)
            Assert.Throws(Of SqlException)(Sub() cmd.ExecuteScalar())

            Dim proc As New SqlCommand("dbo.usp_Missing", connection) With {.CommandType = CommandType.StoredProcedure}
            proc.Parameters.AddWithValue("@x", 1)
            Assert.Equal(2812, Assert.Throws(Of SqlException)(Sub() proc.ExecuteNonQuery()).Number)

            Assert.Equal(3, CInt(New SqlCommand("SELECT 1 + 2", connection).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub PooledConnectionIsResetWhenTakenAgain()
        Scalar("CREATE TABLE Pooled (Id INT IDENTITY(1,1) PRIMARY KEY, Note NVARCHAR(20))")
        Scalar("INSERT INTO Pooled (Note) VALUES ('seed')")
        Dim physical As Guid
        Using connection = Open()
            physical = connection.ClientConnectionId
            Assert.NotEqual(Guid.Empty, physical)
            Call New SqlCommand("SET NOCOUNT ON; BEGIN TRAN; INSERT INTO Pooled (Note) VALUES ('left open')", connection).ExecuteNonQuery()
        End Using
        Using connection = Open()
            Assert.Equal(physical, connection.ClientConnectionId)   ' the same session, taken from the pool
            Assert.Equal(1, CInt(New SqlCommand("SELECT COUNT(*) FROM Pooled", connection).ExecuteScalar()))
            Assert.Equal(1, New SqlCommand("UPDATE Pooled SET Note = 'counted'", connection).ExecuteNonQuery())   ' NOCOUNT is off again
            Using tx = connection.BeginTransaction()   ' and no transaction is left open
                tx.Commit()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CancelledReaderLeavesTheConnectionUsable()
        Using connection = Open()
            Dim cmd As New SqlCommand("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 20000) SELECT i, 'row ' || i FROM n", connection)
            Using reader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                cmd.Cancel()
            End Using
            Assert.Equal(2, CInt(New SqlCommand("SELECT 2", connection).ExecuteScalar()))
        End Using
    End Sub

#End Region

End Class
