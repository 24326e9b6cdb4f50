' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' An error the client receives as an ERROR token, with SQL Server's number and class.
''' </summary>
Public Class TdsException
    Inherits Exception

    Public ReadOnly Number As Integer
    Public ReadOnly ErrorClass As Byte

    Public Sub New(number As Integer, message As String, Optional errorClass As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.ErrorClass = errorClass
    End Sub

#Region "SQLite errors"

    ''' <summary>SQLite's messages and the SQL Server error each stands for.</summary>
    Private Shared ReadOnly Mappings As (Pattern As Regex, Number As Integer, ErrorClass As Byte, Message As String)() = {
        (New Regex("^no such table: (?:main\.)?(.+)$"), 208, 16, "Invalid object name '$1'."),
        (New Regex("^no such column: (.+)$"), 207, 16, "Invalid column name '$1'."),
        (New Regex("^(?:UNIQUE|PRIMARY KEY) constraint failed: (\w+)\.(.+)$"), 2627, 14, "Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key in object 'dbo.$1' ($2)."),
        (New Regex("^NOT NULL constraint failed: (\w+)\.(\w+)$"), 515, 16, "Cannot insert the value NULL into column '$2', table 'dbo.$1'; column does not allow nulls."),
        (New Regex("^FOREIGN KEY constraint failed"), 547, 16, "The statement conflicted with a FOREIGN KEY constraint."),
        (New Regex("^CHECK constraint failed: (.+)$"), 547, 16, "The statement conflicted with the CHECK constraint '$1'."),
        (New Regex("^near ""(.*)"": syntax error$"), 102, 15, "Incorrect syntax near '$1'."),
        (New Regex("^(?:table|index|view) (\S+) already exists$"), 2714, 16, "There is already an object named '$1' in the database."),
        (New Regex("^no such function: (.+)$"), 195, 15, "'$1' is not a recognized built-in function name."),
        (New Regex("^database is locked"), 1222, 16, "Lock request time out period exceeded (another connection holds the database's write lock).")
    }

    ''' <summary>
    ''' The SQL Server error for a SQLite error (50000 with SQLite's message when none fits).
    ''' </summary>
    Public Shared Function FromSqlite(ex As SqliteException) As TdsException
        Dim m = Regex.Match(ex.Message, "^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline)
        Dim text = If(m.Success, m.Groups(1).Value, ex.Message)
        For Each map In Mappings
            Dim hit = map.Pattern.Match(text)
            If hit.Success Then Return New TdsException(map.Number, hit.Result(map.Message), map.ErrorClass)
        Next
        Return New TdsException(50000, text)
    End Function

#End Region

End Class
