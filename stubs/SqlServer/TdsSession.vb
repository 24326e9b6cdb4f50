' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One client connection: reads TDS messages, answers PRELOGIN, LOGIN7, SQL batches, RPCs,
''' transaction-manager requests and attention, and runs the statements on its own SQLite connection.
''' </summary>
Public Class TdsSession

#Region "Constants"

    Private Const PacketSize As Integer = 4096
    Private Const HeaderSize As Integer = 8

    Private Const TypeSqlBatch As Byte = &H1
    Private Const TypeRpc As Byte = &H3
    Private Const TypeReply As Byte = &H4
    Private Const TypeAttention As Byte = &H6
    Private Const TypeTransaction As Byte = &HE
    Private Const TypeLogin7 As Byte = &H10
    Private Const TypePrelogin As Byte = &H12

    Private Const StatusEndOfMessage As Byte = &H1
    Private Const StatusResetConnection As Byte = &H8
    Private Const StatusResetConnectionSkipTran As Byte = &H10

#End Region

    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _databasePath As String
    Private ReadOnly _id As Integer
    Private _backend As SqliteBackend
    Private _descriptor As Long
    Private Shared _nextDescriptor As Long

    Public Sub New(client As TcpClient, databasePath As String, id As Integer)
        _client = client
        _stream = client.GetStream()
        _databasePath = databasePath
        _id = id
    End Sub

    ''' <summary>
    ''' Serves the connection until the client closes it.
    ''' </summary>
    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim payload = ReadMessage(type, status)
                If payload Is Nothing Then Exit Do
                Dim response As New TdsWriter
                If (status And (StatusResetConnection Or StatusResetConnectionSkipTran)) <> 0 AndAlso _backend IsNot Nothing Then
                    WriteTransactionChange(response, _backend.Reset((status And StatusResetConnectionSkipTran) <> 0))
                End If
                Select Case type
                    Case TypePrelogin : Prelogin(response)
                    Case TypeLogin7 : Login(payload, response)
                    Case TypeSqlBatch : Batch(payload, response)
                    Case TypeRpc : Rpc(payload, response)
                    Case TypeTransaction : TransactionRequest(payload, response)
                    Case TypeAttention : response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneAttention, 0, 0)
                    Case Else
                        response.WriteError(50000, 16, $"The SQL Server stand-in does not handle TDS packets of type 0x{type:X2}.")
                        response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
                End Select
                SendMessage(response.ToArray())
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            ' the client went away
        Catch ex As Exception
            Program.Log($"[c{_id}] connection ended by an error: {ex}")
        Finally
            _backend?.Dispose()
            _client.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>Reads one message (one or more packets); Nothing when the client has closed the connection.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim payload As New MemoryStream
        Dim first = True
        Do
            Dim header = ReadExact(HeaderSize)
            If header Is Nothing Then Return Nothing
            If first Then
                type = header(0)
                status = header(1)
                first = False
            End If
            Dim length = (CInt(header(2)) << 8) Or header(3)
            Dim body = ReadExact(length - HeaderSize)
            If body Is Nothing Then Return Nothing
            payload.Write(body, 0, body.Length)
            If (header(1) And StatusEndOfMessage) <> 0 Then Return payload.ToArray()
        Loop
    End Function

    Private Function ReadExact(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim read = 0
        While read < count
            Dim n = _stream.Read(buffer, read, count - read)
            If n = 0 Then Return Nothing
            read += n
        End While
        Return buffer
    End Function

    ''' <summary>Sends a reply, split into packets of the negotiated size.</summary>
    Private Sub SendMessage(payload As Byte())
        Dim chunk = PacketSize - HeaderSize
        Dim offset = 0
        Dim packetId As Byte = 1
        Do
            Dim n = Math.Min(chunk, payload.Length - offset)
            Dim last = offset + n >= payload.Length
            Dim packet(HeaderSize + n - 1) As Byte
            packet(0) = TypeReply
            packet(1) = If(last, StatusEndOfMessage, CByte(0))
            packet(2) = CByte((HeaderSize + n) >> 8)
            packet(3) = CByte((HeaderSize + n) And &HFF)
            packet(4) = 0
            packet(5) = CByte(50 + _id Mod 200)   ' SPID
            packet(6) = packetId
            Array.Copy(payload, offset, packet, HeaderSize, n)
            _stream.Write(packet, 0, packet.Length)
            offset += n
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

#End Region

#Region "Login"

    ''' <summary>PRELOGIN: VERSION, ENCRYPTION = not supported (no TLS follows), INSTOPT, THREADID, MARS off.</summary>
    Private Sub Prelogin(response As TdsWriter)
        Dim options = {(Token:=CByte(0), Data:=New Byte() {12, 0, &H7, &HD0, 0, 0}),
                       (Token:=CByte(1), Data:=New Byte() {2}),
                       (Token:=CByte(2), Data:=New Byte() {0}),
                       (Token:=CByte(3), Data:=New Byte() {}),
                       (Token:=CByte(4), Data:=New Byte() {0})}
        Dim offset = options.Length * 5 + 1
        For Each o In options
            response.WriteByte(o.Token)
            response.WriteByte(CByte(offset >> 8)) : response.WriteByte(CByte(offset And &HFF))
            response.WriteByte(0) : response.WriteByte(CByte(o.Data.Length))
            offset += o.Data.Length
        Next
        response.WriteByte(&HFF)
        For Each o In options
            response.WriteBytes(o.Data)
        Next
    End Sub

    ''' <summary>LOGIN7: any SQL login is accepted; the session opens its SQLite connection.</summary>
    Private Sub Login(payload As Byte(), response As TdsWriter)
        Dim databaseOffset = BitConverter.ToUInt16(payload, 68)
        Dim databaseLength = BitConverter.ToUInt16(payload, 70)
        Dim database = Encoding.Unicode.GetString(payload, databaseOffset, databaseLength * 2)
        If database = "" Then database = "master"
        ' Every database name opens the same SQLite file, so all databases share one set of
        ' tables, unlike SQL Server, where each database has its own objects.
        _backend = New SqliteBackend(_databasePath)

        response.WriteEnvChange(1, database, "master")
        response.WriteEnvChange(7, TdsWriter.Collation, New Byte() {})
        response.WriteEnvChange(2, "us_english", "")
        ' Old and new packet size are both this fixed value, whatever size the client asked for in
        ' LOGIN7, while SQL Server switches to the size the client requests.
        response.WriteEnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        response.WriteLoginAck()
        response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
    End Sub

#End Region

#Region "Requests"

    ''' <summary>SQL batch: ALL_HEADERS, then the text.</summary>
    Private Sub Batch(payload As Byte(), response As TdsWriter)
        Dim reader As New TdsReader(payload)
        reader.SkipAllHeaders()
        Dim sql = reader.ReadRestAsText()
        If RunStatements(sql, Nothing, TdsWriter.TokenDone, response) Then
            If response.HasDone Then response.EndWithLastDone() Else response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        Else
            response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
        End If
    End Sub

    ''' <summary>RPC: sp_executesql (statement, declaration, values); a named procedure is not found.</summary>
    Private Sub Rpc(payload As Byte(), response As TdsWriter)
        Dim requests As List(Of RpcRequest)
        Try
            requests = New TdsReader(payload).ReadRpcRequests()
        Catch ex As TdsException
            response.WriteError(ex.Number, ex.ErrorClass, ex.Message)
            response.WriteDone(TdsWriter.TokenDoneProc, TdsWriter.DoneError, 0, 0)
            Return
        End Try
        For k = 0 To requests.Count - 1
            Dim request = requests(k)
            Dim ok As Boolean
            If request.ProcName = "sp_executesql" AndAlso request.Parameters.Count > 0 Then
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' The second parameter, the declaration of the parameters, is skipped unparsed, so
                ' its types and OUTPUT markers have no effect, whereas SQL Server types the values
                ' by it.
                For Each p In request.Parameters.Skip(2)
                    values(If(p.Name.StartsWith("@"), p.Name, "@" & p.Name)) = p.Value
                Next
                ok = RunStatements(CStr(request.Parameters(0).Value), values, TdsWriter.TokenDoneInProc, response)
            Else
                Dim name = request.ProcName
                Program.Log($"[c{_id}] error 2812: stored procedure {name}")
                response.WriteError(2812, 16, $"Could not find stored procedure '{name}'.")
                ok = False
            End If
            ' No RETURNVALUE tokens are written, so OUTPUT parameters get no value back, unlike
            ' SQL Server, which sends each one's final value.
            response.WriteReturnStatus(If(ok, 0, -6))
            Dim more = If(k < requests.Count - 1, TdsWriter.DoneMore, TdsWriter.DoneFinal)
            response.WriteDone(TdsWriter.TokenDoneProc, more Or If(ok, TdsWriter.DoneFinal, TdsWriter.DoneError), &HE0, 0)
        Next
    End Sub

    ''' <summary>
    ''' Runs the statements of a text, writing each one's result set or count, ended by DONE (batch)
    ''' or DONEINPROC (RPC) with DONE_MORE. Stops at the first error, written as an ERROR token; returns False then.
    ''' </summary>
    Private Function RunStatements(sql As String, values As IDictionary(Of String, Object), doneToken As Byte, response As TdsWriter) As Boolean
        If _backend Is Nothing Then
            response.WriteError(18456, 14, "Login failed: no LOGIN7 was received.")
            Return False
        End If
        For Each tokens In SqlTokenizer.SplitStatements(SqlTokenizer.Tokenize(If(sql, "")))
            Dim statement = TSqlTranslator.Translate(tokens)
            If Program.Verbose Then Program.Log($"[c{_id}] {statement.Kind}: {If(statement.Sql, String.Concat(tokens.Select(Function(t) t.Text)).Trim())}")
            Try
                Dim result = ExecuteStatement(statement, values)
                Dim body As New TdsWriter
                If result.Columns IsNot Nothing Then
                    body.WriteColumnMetadata(result.Columns)
                    For Each row In result.Rows
                        body.WriteRow(result.Columns, row)
                    Next
                End If
                response.WriteBytes(body.ToArray())
                WriteTransactionChange(response, result.Transaction)
                If result.SendsDone Then
                    response.WriteDone(doneToken, TdsWriter.DoneMore Or If(result.HasCount, TdsWriter.DoneCount, TdsWriter.DoneFinal), result.CurCmd, result.RowCount)
                End If
            Catch ex As TdsException
                Program.Log($"[c{_id}] error {ex.Number}: {ex.Message} in: {String.Concat(tokens.Select(Function(t) t.Text)).Trim()}")
                response.WriteError(ex.Number, ex.ErrorClass, ex.Message)
                ' Every error ends the rest of the text here, while SQL Server, with XACT_ABORT
                ' off, ends only the failing statement for many errors, such as a duplicate key,
                ' and runs the statements after it.
                If doneToken = TdsWriter.TokenDoneInProc Then response.WriteDone(doneToken, TdsWriter.DoneMore Or TdsWriter.DoneError, 0, 0)
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>Runs a statement; an unforeseen failure becomes error 50000 rather than a broken connection.</summary>
    Private Function ExecuteStatement(statement As TranslatedStatement, values As IDictionary(Of String, Object)) As StatementResult
        Try
            Return _backend.Execute(statement, values)
        Catch ex As Exception When Not TypeOf ex Is TdsException
            Throw New TdsException(50000, $"SQL Server stand-in: {ex.Message}")
        End Try
    End Function

    ''' <summary>Transaction manager request: BEGIN (5), COMMIT (7), ROLLBACK (8), SAVE (9).</summary>
    Private Sub TransactionRequest(payload As Byte(), response As TdsWriter)
        Dim reader As New TdsReader(payload)
        reader.SkipAllHeaders()
        Dim request = reader.ReadUInt16()
        Try
            Select Case request
                Case 5
                    ' The isolation level is read and ignored, whereas SQL Server starts the
                    ' transaction at the level that was sent.
                    reader.ReadByte() ' isolation level
                    WriteTransactionChange(response, _backend.BeginTransaction())
                Case 7
                    WriteTransactionChange(response, _backend.CommitTransaction())
                Case 8
                    WriteTransactionChange(response, _backend.RollbackTransaction(ReadTransactionName(reader)))
                Case 9
                    _backend.SaveTransaction(ReadTransactionName(reader))
                Case Else
                    ' Other requests, such as enlisting in a distributed transaction, get this
                    ' error, while SQL Server supports them.
                    Throw New TdsException(50000, $"The SQL Server stand-in does not handle transaction-manager request {request}.")
            End Select
            response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        Catch ex As TdsException
            Program.Log($"[c{_id}] error {ex.Number}: {ex.Message}")
            response.WriteError(ex.Number, ex.ErrorClass, ex.Message)
            response.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
        End Try
    End Sub

    ''' <summary>A savepoint name in a transaction-manager request: a length in bytes, then UTF-16.</summary>
    Private Shared Function ReadTransactionName(reader As TdsReader) As String
        If reader.AtEnd Then Return ""
        Return Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte()))
    End Function

    ''' <summary>ENVCHANGE 8 (begin, new descriptor), 9 (commit) or 10 (rollback) with the 8-byte descriptor.</summary>
    Private Sub WriteTransactionChange(response As TdsWriter, change As TransactionChange)
        Select Case change
            Case TransactionChange.Began
                _descriptor = Threading.Interlocked.Increment(_nextDescriptor)
                response.WriteEnvChange(8, BitConverter.GetBytes(_descriptor), New Byte() {})
            Case TransactionChange.Committed, TransactionChange.RolledBack
                response.WriteEnvChange(If(change = TransactionChange.Committed, CByte(9), CByte(10)), New Byte() {}, BitConverter.GetBytes(_descriptor))
                _descriptor = 0
        End Select
    End Sub

#End Region

End Class
