Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Connection plumbing of the data layer. Every DBCore class reaches the database through the
    ''' helpers here: each statement is plain T-SQL, and every value travels as a SqlParameter.
    ''' </summary>
    ''' <remarks>
    ''' Three ways to run a statement:
    ''' a function that returns a SqlDataReader opens its own connection and closes it with the reader
    ''' (CommandBehavior.CloseConnection); a function that returns a DataTable or DataSet fills it with a
    ''' SqlDataAdapter; a function that takes the caller's SqlCommand runs on that command's connection
    ''' and transaction, replacing its text and parameters.
    ''' </remarks>
    Public Class General

#Region "Connection"

        ''' <summary>
        ''' The name of the connection string in web.config.
        ''' </summary>
        Public Const ConnectionStringName As String = "TalriRel"

        ''' <summary>
        ''' The value of an appSetting the code cannot work without (What says what it is, e.g. "the SEPA gateway's
        ''' address"); a missing or blank one throws ConfigurationErrorsException.
        ''' </summary>
        Public Shared Function RequiredAppSetting(ByVal Name As String, ByVal What As String) As String
            Dim value As String = ConfigurationManager.AppSettings(Name)
            If String.IsNullOrWhiteSpace(value) Then
                Throw New ConfigurationErrorsException("The appSetting """ & Name & """ (" & What & ") is not set.")
            End If
            Return value
        End Function

        ''' <summary>
        ''' Returns a new, closed connection built from the "TalriRel" connection string.
        ''' </summary>
        Public Shared Function GetConnection() As SqlConnection
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(ConnectionStringName)
            If setting Is Nothing OrElse String.IsNullOrEmpty(setting.ConnectionString) Then
                Throw New ConfigurationErrorsException("The connection string """ & ConnectionStringName & """ is missing from web.config.")
            End If
            Return New SqlConnection(setting.ConnectionString)
        End Function

        ''' <summary>
        ''' Closes and disposes a connection. Nothing and already closed connections are accepted.
        ''' </summary>
        Public Shared Sub CloseConnection(ByVal Connection As SqlConnection)
            If Connection Is Nothing Then Return
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            Connection.Dispose()
        End Sub

#End Region

#Region "Parameters and values"

        ''' <summary>
        ''' A parameter whose value is the given value, or DBNull for Nothing.
        ''' </summary>
        Friend Shared Function Param(ByVal Name As String, ByVal Value As Object) As SqlParameter
            If Value Is Nothing Then
                Return New SqlParameter(Name, DBNull.Value)
            End If
            Return New SqlParameter(Name, Value)
        End Function

        ''' <summary>
        ''' An Integer from a caller's value ("12", 12, a session value). Blank text and Nothing give
        ''' the default; any other text that is not a number throws.
        ''' </summary>
        Friend Shared Function ToInt(ByVal Value As Object, Optional ByVal DefaultValue As Integer = 0) As Integer
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
            If TypeOf Value Is String AndAlso String.IsNullOrWhiteSpace(CStr(Value)) Then Return DefaultValue
            Return CInt(Value)
        End Function

        ''' <summary>
        ''' A Date from a caller's value: a Date, or text in the invariant or the current culture.
        ''' Nothing and blank text give Nothing (stored as NULL).
        ''' </summary>
        Friend Shared Function ToDate(ByVal Value As Object) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
            If TypeOf Value Is Date Then Return Value
            Dim text As String = CStr(Value).Trim()
            If text.Length = 0 Then Return Nothing
            Dim parsed As Date
            If Date.TryParse(text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) Then Return parsed
            Return Date.Parse(text)
        End Function

        ''' <summary>
        ''' Text from a column value; DBNull and Nothing give an empty string.
        ''' </summary>
        Friend Shared Function ToText(ByVal Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return String.Empty
            Return Value.ToString()
        End Function

#End Region

#Region "Commands"

        ''' <summary>
        ''' Prepares a command for a statement: the caller's command (its connection and transaction
        ''' are kept, its text and parameters replaced), or a new command on a new open connection.
        ''' </summary>
        Private Shared Function Prepare(ByVal Cmd As SqlCommand, ByVal Sql As String, ByVal Parameters() As SqlParameter) As SqlCommand
            Dim command As SqlCommand = Cmd
            If command Is Nothing Then
                Dim connection As SqlConnection = GetConnection()
                connection.Open()
                command = connection.CreateCommand()
            End If
            command.CommandType = CommandType.Text
            command.CommandText = Sql
            command.Parameters.Clear()
            If Parameters IsNot Nothing Then
                For Each p As SqlParameter In Parameters
                    command.Parameters.Add(p)
                Next
            End If
            Return command
        End Function

        ''' <summary>
        ''' Runs a query on the caller's command, or on its own connection when Cmd is Nothing (that
        ''' connection then closes with the reader).
        ''' </summary>
        Friend Shared Function ExecuteReader(ByVal Cmd As SqlCommand, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As SqlDataReader
            Dim command As SqlCommand = Prepare(Cmd, Sql, Parameters)
            If Cmd Is Nothing Then
                Try
                    Return command.ExecuteReader(CommandBehavior.CloseConnection)
                Catch
                    CloseConnection(command.Connection)
                    Throw
                End Try
            End If
            Return command.ExecuteReader()
        End Function

        ''' <summary>
        ''' Reads the row of a table by its integer key ("SELECT * FROM Table WHERE KeyColumn = @Id").
        ''' Table and KeyColumn are the data layer's own constant names, never caller text.
        ''' </summary>
        Friend Shared Function ReadRowById(ByVal Cmd As SqlCommand, ByVal Table As String, ByVal KeyColumn As String, ByVal Id As Object) As SqlDataReader
            Return ExecuteReader(Cmd, "SELECT * FROM " & Table & " WHERE " & KeyColumn & " = @Id", Param("@Id", ToInt(Id)))
        End Function

        ''' <summary>
        ''' Runs a query that must find a row. With no row the reader is closed and an exception
        ''' whose message contains "No record found" is thrown (callers test for that text).
        ''' </summary>
        Friend Shared Function ExecuteRequiredReader(ByVal Cmd As SqlCommand, ByVal What As String, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As SqlDataReader
            Return RequireRows(ExecuteReader(Cmd, Sql, Parameters), "No record found: " & What & ".")
        End Function

        ''' <summary>
        ''' Runs a query on its own connection that must find rows, for callers that test for "No records found":
        ''' with no row the reader is closed and an exception "No records found: What." is thrown.
        ''' </summary>
        Friend Shared Function ExecuteFoundReader(ByVal What As String, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As SqlDataReader
            Return RequireRows(ExecuteReader(Nothing, Sql, Parameters), "No records found: " & What & ".")
        End Function

        ''' <summary>
        ''' The reader when it has rows; else it is closed and a DataException with the message is thrown.
        ''' </summary>
        Private Shared Function RequireRows(ByVal Reader As SqlDataReader, ByVal Message As String) As SqlDataReader
            If Not Reader.HasRows Then
                Reader.Close()
                Throw New DataException(Message)
            End If
            Return Reader
        End Function

        ''' <summary>
        ''' Runs a statement and returns the first column of the first row, or Nothing (no row or NULL).
        ''' </summary>
        Friend Shared Function ExecuteScalar(ByVal Cmd As SqlCommand, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As Object
            Dim command As SqlCommand = Prepare(Cmd, Sql, Parameters)
            Try
                Dim value As Object = command.ExecuteScalar()
                If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
                Return value
            Finally
                If Cmd Is Nothing Then CloseConnection(command.Connection)
            End Try
        End Function

        ''' <summary>
        ''' Runs a statement and returns the number of rows it changed.
        ''' </summary>
        Friend Shared Function ExecuteNonQuery(ByVal Cmd As SqlCommand, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As Integer
            Dim command As SqlCommand = Prepare(Cmd, Sql, Parameters)
            Try
                Return command.ExecuteNonQuery()
            Finally
                If Cmd Is Nothing Then CloseConnection(command.Connection)
            End Try
        End Function

        ''' <summary>
        ''' Runs an INSERT followed by "SELECT CAST(SCOPE_IDENTITY() AS INT)" and returns the new id.
        ''' </summary>
        Friend Shared Function ExecuteInsert(ByVal Cmd As SqlCommand, ByVal InsertSql As String, ByVal ParamArray Parameters() As SqlParameter) As Integer
            Dim value As Object = ExecuteScalar(Cmd, InsertSql & "; SELECT CAST(SCOPE_IDENTITY() AS INT)", Parameters)
            If value Is Nothing Then Throw New DataException("The new row's id was not returned.")
            Return CInt(value)
        End Function

        ''' <summary>
        ''' Fills a new DataTable with a query's rows.
        ''' </summary>
        Friend Shared Function FillTable(ByVal Cmd As SqlCommand, ByVal TableName As String, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter) As DataTable
            Dim table As New DataTable(TableName)
            Dim command As SqlCommand = Prepare(Cmd, Sql, Parameters)
            Try
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
            Finally
                If Cmd Is Nothing Then CloseConnection(command.Connection)
            End Try
            Return table
        End Function

        ''' <summary>
        ''' Fills (or refills) the named table of a caller's DataSet with a query's rows.
        ''' </summary>
        Friend Shared Sub FillDataSet(ByVal Ds As DataSet, ByVal TableName As String, ByVal Cmd As SqlCommand, ByVal Sql As String, ByVal ParamArray Parameters() As SqlParameter)
            If Ds.Tables.Contains(TableName) Then Ds.Tables(TableName).Clear()
            Dim command As SqlCommand = Prepare(Cmd, Sql, Parameters)
            Try
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(Ds, TableName)
                End Using
            Finally
                If Cmd Is Nothing Then CloseConnection(command.Connection)
            End Try
        End Sub

        ''' <summary>
        ''' Reads every row of a reader into a list, one item made from each row, and closes the reader.
        ''' </summary>
        Friend Shared Function ReadList(Of T)(ByVal Reader As SqlDataReader, ByVal Make As Func(Of SqlDataReader, T)) As List(Of T)
            Dim items As New List(Of T)
            Using Reader
                While Reader.Read()
                    items.Add(Make(Reader))
                End While
            End Using
            Return items
        End Function

        ''' <summary>
        ''' Runs statements on one new connection in one transaction: committed when Work returns, rolled back
        ''' when it throws. Work runs every statement on the command it is given.
        ''' </summary>
        Friend Shared Sub InTransaction(ByVal Work As Action(Of SqlCommand))
            Using connection As SqlConnection = GetConnection()
                connection.Open()
                Using transaction As SqlTransaction = connection.BeginTransaction(), command As SqlCommand = connection.CreateCommand()
                    command.Transaction = transaction
                    Work(command)
                    transaction.Commit()
                End Using
            End Using
        End Sub

#End Region

    End Class

End Namespace
