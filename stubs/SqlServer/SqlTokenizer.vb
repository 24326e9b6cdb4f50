' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.Text

''' <summary>
''' The kinds of token the T-SQL tokenizer tells apart.
''' </summary>
Public Enum SqlTokenKind
    ''' <summary>Whitespace or a comment.</summary>
    Space
    ''' <summary>A keyword or a plain identifier.</summary>
    Word
    ''' <summary>A [bracketed] or "double-quoted" identifier.</summary>
    Quoted
    ''' <summary>A 'string literal' (an N prefix is dropped).</summary>
    Literal
    Number
    ''' <summary>A variable or parameter: @name, or a system function such as @@IDENTITY.</summary>
    Variable
    Symbol
    ''' <summary>Text put in by the translator, passed on as it is.</summary>
    Raw
End Enum

''' <summary>
''' One token of a T-SQL text.
''' </summary>
Public Class SqlToken
    Public Kind As SqlTokenKind
    Public Text As String

    Public Sub New(kind As SqlTokenKind, text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub

    ''' <summary>True when the token is the word (keyword) given, in any case.</summary>
    Public Function IsWord(ParamArray words As String()) As Boolean
        If Kind <> SqlTokenKind.Word Then Return False
        For Each w In words
            If String.Equals(Text, w, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>True when the token is the symbol given.</summary>
    Public Function IsSymbol(symbol As String) As Boolean
        Return Kind = SqlTokenKind.Symbol AndAlso Text = symbol
    End Function

    ''' <summary>The identifier without its brackets or quotes.</summary>
    Public ReadOnly Property Name As String
        Get
            If Kind = SqlTokenKind.Quoted Then Return Text.Substring(1, Text.Length - 2)
            Return Text
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>
''' Splits T-SQL text into tokens, batches (GO) and statements.
''' </summary>
Public Class SqlTokenizer

#Region "Tokens"

    ''' <summary>
    ''' Splits a T-SQL text into tokens; the tokens' texts joined give back the text (less the N of N'...').
    ''' </summary>
    Public Shared Function Tokenize(sql As String) As List(Of SqlToken)
        Dim tokens As New List(Of SqlToken)
        Dim i = 0
        Dim n = sql.Length
        While i < n
            Dim c = sql(i)
            Dim start = i
            If Char.IsWhiteSpace(c) Then
                While i < n AndAlso Char.IsWhiteSpace(sql(i)) : i += 1 : End While
                tokens.Add(New SqlToken(SqlTokenKind.Space, sql.Substring(start, i - start)))
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf(0) : i += 1 : End While
                tokens.Add(New SqlToken(SqlTokenKind.Space, sql.Substring(start, i - start)))
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim close = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(close < 0, n, close + 2)
                tokens.Add(New SqlToken(SqlTokenKind.Space, sql.Substring(start, i - start)))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1 : start = i
                i = SkipQuoted(sql, i, "'"c)
                tokens.Add(New SqlToken(SqlTokenKind.Literal, sql.Substring(start, i - start)))
            ElseIf c = "["c Then
                i = SkipQuoted(sql, i, "]"c)
                tokens.Add(New SqlToken(SqlTokenKind.Quoted, sql.Substring(start, i - start)))
            ElseIf c = """"c Then
                i = SkipQuoted(sql, i, """"c)
                tokens.Add(New SqlToken(SqlTokenKind.Quoted, sql.Substring(start, i - start)))
            ElseIf c = "@"c Then
                i += 1
                While i < n AndAlso (IsWordChar(sql(i)) OrElse sql(i) = "@"c) : i += 1 : End While
                tokens.Add(New SqlToken(SqlTokenKind.Variable, sql.Substring(start, i - start)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                tokens.Add(New SqlToken(SqlTokenKind.Number, sql.Substring(start, i - start)))
            ElseIf IsWordChar(c) Then
                While i < n AndAlso IsWordChar(sql(i)) : i += 1 : End While
                tokens.Add(New SqlToken(SqlTokenKind.Word, sql.Substring(start, i - start)))
            Else
                i += 1
                tokens.Add(New SqlToken(SqlTokenKind.Symbol, c.ToString()))
            End If
        End While
        Return tokens
    End Function

    Private Shared Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c
    End Function

    ''' <summary>Skips a quoted run that starts at i; a doubled closing quote stands for itself.</summary>
    Private Shared Function SkipQuoted(sql As String, i As Integer, closing As Char) As Integer
        i += 1
        While i < sql.Length
            If sql(i) = closing Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = closing Then
                    i += 2
                    Continue While
                End If
                Return i + 1
            End If
            i += 1
        End While
        Return i
    End Function

#End Region

#Region "Batches and statements"

    ''' <summary>
    ''' Splits a script into batches at lines that hold only GO.
    ''' </summary>
    Public Shared Function SplitBatches(script As String) As List(Of String)
        Dim batches As New List(Of String)
        Dim current As New StringBuilder
        For Each line In script.Replace(vbCrLf, vbLf).Split(vbLf(0))
            If line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                batches.Add(current.ToString())
                current.Clear()
            Else
                current.Append(line).Append(vbLf)
            End If
        Next
        batches.Add(current.ToString())
        Return batches
    End Function

    ''' <summary>
    ''' Splits a batch into statements: at semicolons, and where T-SQL lets a new statement begin without one
    ''' (e.g. "INSERT ... VALUES (...) SELECT SCOPE_IDENTITY()").
    ''' </summary>
    Public Shared Function SplitStatements(tokens As List(Of SqlToken)) As List(Of List(Of SqlToken))
        Dim statements As New List(Of List(Of SqlToken))
        Dim current As New List(Of SqlToken)
        Dim depth = 0
        Dim first As SqlToken = Nothing      ' the statement's first word
        Dim previous As SqlToken = Nothing   ' the last token that is not space
        Dim sawSelect = False, sawSet = False, sawValues = False

        For Each t In tokens
            If t.Kind = SqlTokenKind.Space Then
                current.Add(t)
                Continue For
            End If
            If depth = 0 AndAlso t.IsSymbol(";") Then
                statements.Add(current)
                current = New List(Of SqlToken)
                first = Nothing : previous = Nothing : sawSelect = False : sawSet = False : sawValues = False
                Continue For
            End If
            If depth = 0 AndAlso first IsNot Nothing AndAlso StartsStatement(t, first, previous, sawSelect, sawSet, sawValues) Then
                statements.Add(current)
                current = New List(Of SqlToken)
                first = Nothing : sawSelect = False : sawSet = False : sawValues = False
            End If
            If t.IsSymbol("(") Then depth += 1
            If t.IsSymbol(")") AndAlso depth > 0 Then depth -= 1
            If depth = 0 AndAlso t.IsWord("SELECT") Then sawSelect = True
            If depth = 0 AndAlso t.IsWord("SET") Then sawSet = True
            If depth = 0 AndAlso t.IsWord("VALUES") Then sawValues = True
            If first Is Nothing Then first = t
            previous = t
            current.Add(t)
        Next
        statements.Add(current)
        statements.RemoveAll(Function(s) s.TrueForAll(Function(t) t.Kind = SqlTokenKind.Space))
        Return statements
    End Function

    ''' <summary>
    ''' Whether a word at the top level begins a new statement, given the statement so far.
    ''' </summary>
    Private Shared Function StartsStatement(t As SqlToken, first As SqlToken, previous As SqlToken, sawSelect As Boolean, sawSet As Boolean, sawValues As Boolean) As Boolean
        If t.Kind <> SqlTokenKind.Word Then Return False
        Select Case t.Text.ToUpperInvariant()
            Case "INSERT", "CREATE", "DROP", "ALTER", "TRUNCATE", "DECLARE", "EXEC", "EXECUTE", "USE", "PRINT", "BEGIN", "COMMIT", "ROLLBACK", "SAVE"
                Return True
            Case "UPDATE", "DELETE"
                Return Not previous.IsWord("ON", "FOR", "AFTER", "OF")
            Case "SET"
                If previous.IsWord("DELETE", "UPDATE") Then Return False           ' ON DELETE SET NULL
                Return Not (first.IsWord("UPDATE") AndAlso Not sawSet)              ' UPDATE t SET ...
            Case "SELECT"
                If previous.IsWord("UNION", "ALL", "EXCEPT", "INTERSECT", "AS") Then Return False
                If first.IsWord("INSERT") AndAlso Not sawSelect AndAlso Not sawValues Then Return False  ' INSERT ... SELECT
                If first.IsWord("WITH") AndAlso Not sawSelect Then Return False                          ' WITH cte AS (...) SELECT
                Return True
        End Select
        Return False
    End Function

#End Region

End Class
