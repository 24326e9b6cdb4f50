' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

''' <summary>
''' What the stand-in does with a statement.
''' </summary>
Public Enum StatementKind
    ''' <summary>Handed on to SQLite.</summary>
    Query
    ''' <summary>Accepted and skipped: SET options, USE, PRINT.</summary>
    Ignore
    ''' <summary>SET NOCOUNT ON (Flag True) or OFF.</summary>
    NoCount
    BeginTran
    CommitTran
    RollbackTran
    SaveTran
    ''' <summary>EXEC name: there are no stored procedures in SQLite.</summary>
    ExecProc
    ''' <summary>A T-SQL form the stand-in does not run (BEGIN ... END blocks).</summary>
    Unsupported
End Enum

''' <summary>
''' One T-SQL statement, translated for SQLite.
''' </summary>
Public Class TranslatedStatement
    Public Kind As StatementKind
    ''' <summary>The SQLite text (Query).</summary>
    Public Sql As String
    ''' <summary>The first word, upper-case: SELECT, INSERT, CREATE...</summary>
    Public Verb As String = ""
    ''' <summary>A savepoint or procedure name.</summary>
    Public Name As String
    Public Flag As Boolean
    ''' <summary>The @variables the statement names, spelled as in the text.</summary>
    Public Variables As New List(Of String)
End Class

''' <summary>
''' Translates the T-SQL forms the data layer uses into SQLite's dialect. Each form is one small rule
''' over the statement's tokens; add a rule here when the data layer needs another form.
''' </summary>
''' <remarks>
''' Forms: GETDATE(), GETUTCDATE(), SYSDATETIME(), CURRENT_TIMESTAMP, SCOPE_IDENTITY(), @@IDENTITY, @@ROWCOUNT,
''' NEWID(), ISNULL(, LEN(, + beside a string literal, SELECT TOP n / TOP (n), the dbo. prefix, N'...', (MAX) lengths, table hints
''' WITH (NOLOCK), CLUSTERED, ON [PRIMARY], INSERT without INTO, DELETE without FROM, and in CREATE TABLE: IDENTITY(1,1) primary keys and
''' case-insensitive text columns. Statements: SET (ignored, NOCOUNT kept), USE, PRINT, BEGIN TRAN,
''' COMMIT, ROLLBACK, SAVE TRAN, EXEC.
''' </remarks>
Public Class TSqlTranslator

#Region "Tables"

    ''' <summary>Functions called with () that become a SQLite expression.</summary>
    Private Shared ReadOnly Functions As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"GETDATE", "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"},
        {"SYSDATETIME", "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"},
        {"GETUTCDATE", "(strftime('%Y-%m-%d %H:%M:%f','now'))"},
        {"SYSUTCDATETIME", "(strftime('%Y-%m-%d %H:%M:%f','now'))"},
        {"SCOPE_IDENTITY", "last_insert_rowid()"},
        {"NEWID", "(upper(hex(randomblob(4))||'-'||hex(randomblob(2))||'-'||hex(randomblob(2))||'-'||hex(randomblob(2))||'-'||hex(randomblob(6))))"}
    }

    ''' <summary>Functions renamed, arguments kept.</summary>
    Private Shared ReadOnly Renames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"ISNULL", "IFNULL"},
        {"LEN", "LENGTH"}
    }

    ''' <summary>System variables.</summary>
    Private Shared ReadOnly SystemVariables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"@@IDENTITY", "last_insert_rowid()"},
        {"@@ROWCOUNT", "changes()"}
    }

    ''' <summary>Words that open a WITH (...) of table hints or index options, dropped whole.</summary>
    Private Shared ReadOnly HintWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "READUNCOMMITTED", "READCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "PAGLOCK", "TABLOCK", "TABLOCKX", "XLOCK", "READPAST", "SERIALIZABLE",
        "PAD_INDEX", "STATISTICS_NORECOMPUTE", "IGNORE_DUP_KEY", "ALLOW_ROW_LOCKS", "ALLOW_PAGE_LOCKS", "FILLFACTOR", "OPTIMIZE_FOR_SEQUENTIAL_KEY", "DATA_COMPRESSION", "SORT_IN_TEMPDB", "ONLINE", "DROP_EXISTING"
    }

    ''' <summary>Column types whose values compare without regard to case, as under SQL Server's default collation.</summary>
    Private Shared ReadOnly TextTypes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NVARCHAR", "VARCHAR", "NCHAR", "CHAR", "NTEXT", "TEXT", "SYSNAME", "UNIQUEIDENTIFIER"
    }

#End Region

#Region "Translate"

    ''' <summary>
    ''' Translates one statement (its tokens, as SqlTokenizer.SplitStatements gives them).
    ''' </summary>
    Public Shared Function Translate(statement As List(Of SqlToken)) As TranslatedStatement
        Dim t = New List(Of SqlToken)(statement)
        Dim result As New TranslatedStatement With {.Kind = StatementKind.Query}
        Dim first = NextSig(t, -1)
        If first < 0 Then
            result.Kind = StatementKind.Ignore
            Return result
        End If
        result.Verb = t(first).Text.ToUpperInvariant()
        Dim second = NextSig(t, first)
        Dim secondWord = If(second < 0, "", t(second).Text.ToUpperInvariant())

        Select Case result.Verb
            Case "SET"
                result.Kind = If(secondWord = "NOCOUNT", StatementKind.NoCount, StatementKind.Ignore)
                Dim valueAt = If(second < 0, -1, NextSig(t, second))
                result.Flag = valueAt > 0 AndAlso t(valueAt).IsWord("ON")
                Return result
            Case "USE", "PRINT"
                result.Kind = StatementKind.Ignore
                Return result
            Case "BEGIN"
                result.Kind = If(secondWord = "TRAN" OrElse secondWord = "TRANSACTION", StatementKind.BeginTran, StatementKind.Unsupported)
                Return result
            Case "COMMIT", "ROLLBACK", "SAVE"
                result.Kind = If(result.Verb = "COMMIT", StatementKind.CommitTran, If(result.Verb = "ROLLBACK", StatementKind.RollbackTran, StatementKind.SaveTran))
                Dim nameAt = If(secondWord = "TRAN" OrElse secondWord = "TRANSACTION" OrElse secondWord = "WORK", NextSig(t, second), second)
                If nameAt >= 0 Then result.Name = t(nameAt).Name
                Return result
            Case "EXEC", "EXECUTE"
                result.Kind = StatementKind.ExecProc
                RemoveDbo(t)
                Dim nameAt = NextSig(t, NextSig(t, -1))
                result.Name = If(nameAt < 0, "", t(nameAt).Name)
                Return result
        End Select

        For Each x In t
            If x.Kind = SqlTokenKind.Variable AndAlso Not x.Text.StartsWith("@@") AndAlso
               Not result.Variables.Exists(Function(v) String.Equals(v, x.Text, StringComparison.OrdinalIgnoreCase)) Then
                result.Variables.Add(x.Text)
            End If
        Next
        RemoveDbo(t)
        AddOptionalKeyword(t, first)
        RewriteFunctions(t)
        RewriteMax(t)
        RewriteConcatenation(t)
        RemoveStorageClauses(t)
        RewriteTop(t)
        If result.Verb = "CREATE" AndAlso secondWord = "TABLE" Then RewriteCreateTable(t)

        result.Sql = String.Concat(t.Select(Function(x) x.Text)).Trim()
        Return result
    End Function

#End Region

#Region "Rules"

    ''' <summary>dbo.Table and [dbo].[Table] → Table.</summary>
    Private Shared Sub RemoveDbo(t As List(Of SqlToken))
        Dim i = 0
        While i < t.Count
            Dim dot = NextSig(t, i)
            If (t(i).Kind = SqlTokenKind.Word OrElse t(i).Kind = SqlTokenKind.Quoted) AndAlso
               String.Equals(t(i).Name, "dbo", StringComparison.OrdinalIgnoreCase) AndAlso dot > 0 AndAlso t(dot).IsSymbol(".") Then
                t.RemoveRange(i, dot - i + 1)
            Else
                i += 1
            End If
        End While
    End Sub

    ''' <summary>INSERT t (...) → INSERT INTO t (...); DELETE t WHERE ... → DELETE FROM t WHERE ... (T-SQL may leave them out).</summary>
    Private Shared Sub AddOptionalKeyword(t As List(Of SqlToken), first As Integer)
        Dim n = NextSig(t, first)
        If n < 0 Then Return
        If t(first).IsWord("INSERT") AndAlso Not t(n).IsWord("INTO") Then
            t.Insert(n, New SqlToken(SqlTokenKind.Raw, "INTO "))
        ElseIf t(first).IsWord("DELETE") AndAlso Not t.Exists(Function(x) x.IsWord("FROM")) Then
            t.Insert(n, New SqlToken(SqlTokenKind.Raw, "FROM "))
        End If
    End Sub

    ''' <summary>GETDATE() and the like, ISNULL( and LEN(, @@IDENTITY and @@ROWCOUNT.</summary>
    Private Shared Sub RewriteFunctions(t As List(Of SqlToken))
        Dim i = 0
        While i < t.Count
            Dim x = t(i)
            Dim open = NextSig(t, i)
            Dim isCall = open > 0 AndAlso t(open).IsSymbol("(")
            If x.Kind = SqlTokenKind.Word AndAlso isCall AndAlso Functions.ContainsKey(x.Text) Then
                Dim close = NextSig(t, open)
                If close > 0 AndAlso t(close).IsSymbol(")") Then
                    t(i) = New SqlToken(SqlTokenKind.Raw, Functions(x.Text))
                    t.RemoveRange(i + 1, close - i)
                End If
            ElseIf x.Kind = SqlTokenKind.Word AndAlso isCall AndAlso Renames.ContainsKey(x.Text) Then
                t(i) = New SqlToken(SqlTokenKind.Raw, Renames(x.Text))
            ElseIf x.IsWord("CURRENT_TIMESTAMP") Then
                t(i) = New SqlToken(SqlTokenKind.Raw, Functions("GETDATE"))
            ElseIf x.Kind = SqlTokenKind.Variable AndAlso SystemVariables.ContainsKey(x.Text) Then
                t(i) = New SqlToken(SqlTokenKind.Raw, SystemVariables(x.Text))
            End If
            i += 1
        End While
    End Sub

    ''' <summary>NVARCHAR(MAX) → NVARCHAR(2147483647): SQLite wants a number, and the length tells the type mapping it is MAX.</summary>
    Private Shared Sub RewriteMax(t As List(Of SqlToken))
        For i = 0 To t.Count - 1
            If t(i).IsWord("MAX") AndAlso PrevSig(t, i) >= 0 AndAlso t(PrevSig(t, i)).IsSymbol("(") AndAlso
               NextSig(t, i) > 0 AndAlso t(NextSig(t, i)).IsSymbol(")") Then
                t(i) = New SqlToken(SqlTokenKind.Number, "2147483647")
            End If
        Next
    End Sub

    ''' <summary>'a' + x and x + 'a' → 'a' || x: a + beside a string literal joins text (not other + forms).</summary>
    Private Shared Sub RewriteConcatenation(t As List(Of SqlToken))
        For i = 0 To t.Count - 1
            If Not t(i).IsSymbol("+") Then Continue For
            Dim before = PrevSig(t, i)
            Dim after = NextSig(t, i)
            If (before >= 0 AndAlso t(before).Kind = SqlTokenKind.Literal) OrElse (after > 0 AndAlso t(after).Kind = SqlTokenKind.Literal) Then
                t(i) = New SqlToken(SqlTokenKind.Raw, "||")
            End If
        Next
    End Sub

    ''' <summary>Drops what only SQL Server's storage understands: WITH (NOLOCK) and index options, CLUSTERED,
    ''' ON [PRIMARY], TEXTIMAGE_ON [PRIMARY], INCLUDE (...) of an index.</summary>
    Private Shared Sub RemoveStorageClauses(t As List(Of SqlToken))
        Dim i = 0
        While i < t.Count
            Dim x = t(i)
            Dim n = NextSig(t, i)
            If x.IsWord("CLUSTERED", "NONCLUSTERED") Then
                t.RemoveAt(i)
                Continue While
            End If
            If x.IsWord("WITH", "INCLUDE") AndAlso n > 0 AndAlso t(n).IsSymbol("(") Then
                Dim inner = NextSig(t, n)
                If x.IsWord("INCLUDE") OrElse (inner > 0 AndAlso t(inner).Kind = SqlTokenKind.Word AndAlso HintWords.Contains(t(inner).Text)) Then
                    t.RemoveRange(i, MatchingClose(t, n) - i + 1)
                    Continue While
                End If
            End If
            If x.IsWord("ON", "TEXTIMAGE_ON") AndAlso n > 0 AndAlso String.Equals(t(n).Name, "PRIMARY", StringComparison.OrdinalIgnoreCase) AndAlso
               Not (NextSig(t, n) > 0 AndAlso t(NextSig(t, n)).IsWord("KEY")) Then
                t.RemoveRange(i, n - i + 1)
                Continue While
            End If
            i += 1
        End While
    End Sub

    ''' <summary>SELECT TOP n ... / SELECT TOP (n) ... → SELECT ... LIMIT n, at the end of the SELECT
    ''' (the statement's end, or the parenthesis that closes a subquery).</summary>
    Private Shared Sub RewriteTop(t As List(Of SqlToken))
        Dim i = 0
        While i < t.Count
            Dim before = PrevSig(t, i)
            Dim arg = NextSig(t, i)
            If t(i).IsWord("TOP") AndAlso before >= 0 AndAlso t(before).IsWord("SELECT", "DISTINCT", "ALL") AndAlso arg > 0 Then
                Dim argEnd = If(t(arg).IsSymbol("("), MatchingClose(t, arg), arg)
                Dim limit = " LIMIT " & String.Concat(t.GetRange(arg, argEnd - arg + 1).Select(Function(x) x.Text)) & " "
                Dim depth = 0
                Dim at = -1
                For j = argEnd + 1 To t.Count - 1
                    If t(j).IsSymbol("(") Then depth += 1
                    If t(j).IsSymbol(")") Then
                        If depth = 0 Then at = j : Exit For
                        depth -= 1
                    End If
                Next
                If at < 0 Then at = PrevSig(t, t.Count) + 1
                t.Insert(at, New SqlToken(SqlTokenKind.Raw, limit))
                t.RemoveRange(i, argEnd - i + 1)
            Else
                i += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' CREATE TABLE: an IDENTITY column that is the primary key (inline, or by a table constraint on that column
    ''' alone) becomes "INTEGER PRIMARY KEY AUTOINCREMENT"; other IDENTITY clauses are dropped; text columns
    ''' compare without regard to case (COLLATE NOCASE). Other columns keep their declared types.
    ''' </summary>
    Private Shared Sub RewriteCreateTable(t As List(Of SqlToken))
        Dim open = t.FindIndex(Function(x) x.IsSymbol("("))
        If open < 0 Then Return
        Dim close = MatchingClose(t, open)
        Dim items As New List(Of List(Of SqlToken)) From {New List(Of SqlToken)}
        Dim depth = 0
        For i = open + 1 To close - 1
            If t(i).IsSymbol("(") Then depth += 1
            If t(i).IsSymbol(")") Then depth -= 1
            If depth = 0 AndAlso t(i).IsSymbol(",") Then
                items.Add(New List(Of SqlToken))
            Else
                items(items.Count - 1).Add(t(i))
            End If
        Next

        Dim identity = items.FirstOrDefault(Function(it) IsColumn(it) AndAlso it.Exists(Function(x) x.IsWord("IDENTITY")))
        Dim pkItem = items.FirstOrDefault(Function(it) Not IsColumn(it) AndAlso HasPrimaryKey(it))
        If identity IsNot Nothing Then
            Dim nameAt = NextSig(identity, -1)
            Dim name = identity(nameAt)
            Dim pkColumns = If(pkItem Is Nothing, New List(Of String), KeyColumns(pkItem))
            If HasPrimaryKey(identity) OrElse (pkColumns.Count = 1 AndAlso String.Equals(pkColumns(0), name.Name, StringComparison.OrdinalIgnoreCase)) Then
                identity.RemoveRange(nameAt + 1, identity.Count - nameAt - 1)
                identity.Add(New SqlToken(SqlTokenKind.Raw, " INTEGER PRIMARY KEY AUTOINCREMENT"))
                If Not HasPrimaryKey(identity) AndAlso pkItem IsNot Nothing Then items.Remove(pkItem)
            Else
                Dim at = identity.FindIndex(Function(x) x.IsWord("IDENTITY"))
                Dim n = NextSig(identity, at)
                identity.RemoveRange(at, If(n > 0 AndAlso identity(n).IsSymbol("("), MatchingClose(identity, n), at) - at + 1)
            End If
        End If
        For Each it In items
            If IsColumn(it) AndAlso it IsNot identity Then SetTextCollation(it)
        Next

        Dim rebuilt = t.GetRange(0, open + 1)
        For k = 0 To items.Count - 1
            If k > 0 Then rebuilt.Add(New SqlToken(SqlTokenKind.Symbol, ","))
            rebuilt.AddRange(items(k))
        Next
        rebuilt.AddRange(t.GetRange(close, t.Count - close))
        t.Clear()
        t.AddRange(rebuilt)
    End Sub

    ''' <summary>A column definition (not a table constraint).</summary>
    Private Shared Function IsColumn(item As List(Of SqlToken)) As Boolean
        Dim f = NextSig(item, -1)
        Return f >= 0 AndAlso (item(f).Kind = SqlTokenKind.Quoted OrElse
            (item(f).Kind = SqlTokenKind.Word AndAlso Not item(f).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX")))
    End Function

    Private Shared Function HasPrimaryKey(item As List(Of SqlToken)) As Boolean
        Dim p = item.FindIndex(Function(x) x.IsWord("PRIMARY"))
        Return p >= 0 AndAlso NextSig(item, p) > 0 AndAlso item(NextSig(item, p)).IsWord("KEY")
    End Function

    ''' <summary>The columns named in a table constraint's parentheses.</summary>
    Private Shared Function KeyColumns(item As List(Of SqlToken)) As List(Of String)
        Dim open = item.FindIndex(Function(x) x.IsSymbol("("))
        If open < 0 Then Return New List(Of String)
        Return item.GetRange(open, MatchingClose(item, open) - open).
            Where(Function(x) (x.Kind = SqlTokenKind.Word OrElse x.Kind = SqlTokenKind.Quoted) AndAlso Not x.IsWord("ASC", "DESC")).
            Select(Function(x) x.Name).ToList()
    End Function

    ''' <summary>The type keeps its plain name ([nvarchar] → nvarchar); a text column gets COLLATE NOCASE.</summary>
    Private Shared Sub SetTextCollation(item As List(Of SqlToken))
        Dim typeAt = NextSig(item, NextSig(item, -1))
        If typeAt < 0 Then Return
        If item(typeAt).Kind = SqlTokenKind.Quoted Then item(typeAt) = New SqlToken(SqlTokenKind.Word, item(typeAt).Name)
        If Not TextTypes.Contains(item(typeAt).Text) Then Return
        Dim collate = item.FindIndex(Function(x) x.IsWord("COLLATE"))
        If collate >= 0 Then
            Dim nameAt = NextSig(item, collate)
            item(nameAt) = New SqlToken(SqlTokenKind.Word, If(item(nameAt).Text.ToUpperInvariant().Contains("_CI"), "NOCASE", "BINARY"))
            Return
        End If
        Dim after = typeAt
        Dim n = NextSig(item, typeAt)
        If n > 0 AndAlso item(n).IsSymbol("(") Then after = MatchingClose(item, n)
        item.Insert(after + 1, New SqlToken(SqlTokenKind.Raw, " COLLATE NOCASE"))
    End Sub

#End Region

#Region "Token helpers"

    ''' <summary>The index of the next token after i that is not space, or -1.</summary>
    Public Shared Function NextSig(t As List(Of SqlToken), i As Integer) As Integer
        For j = i + 1 To t.Count - 1
            If t(j).Kind <> SqlTokenKind.Space Then Return j
        Next
        Return -1
    End Function

    ''' <summary>The index of the last token before i that is not space, or -1.</summary>
    Public Shared Function PrevSig(t As List(Of SqlToken), i As Integer) As Integer
        For j = i - 1 To 0 Step -1
            If t(j).Kind <> SqlTokenKind.Space Then Return j
        Next
        Return -1
    End Function

    ''' <summary>The index of the ")" that closes the "(" at open (or the last token).</summary>
    Public Shared Function MatchingClose(t As List(Of SqlToken), open As Integer) As Integer
        Dim depth = 0
        For j = open To t.Count - 1
            If t(j).IsSymbol("(") Then depth += 1
            If t(j).IsSymbol(")") Then
                depth -= 1
                If depth = 0 Then Return j
            End If
        Next
        Return t.Count - 1
    End Function

#End Region

End Class
