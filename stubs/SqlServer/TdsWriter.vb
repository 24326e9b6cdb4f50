' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.IO
Imports System.Text

''' <summary>
''' Builds the body of a TDS response: little-endian values and the tokens the stand-in sends.
''' </summary>
Public Class TdsWriter

#Region "Constants"

    Public Const TokenDone As Byte = &HFD
    Public Const TokenDoneProc As Byte = &HFE
    Public Const TokenDoneInProc As Byte = &HFF

    Public Const DoneFinal As UShort = &H0
    Public Const DoneMore As UShort = &H1
    Public Const DoneError As UShort = &H2
    Public Const DoneCount As UShort = &H10
    Public Const DoneAttention As UShort = &H20

    ''' <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

#End Region

    Private ReadOnly _buffer As New MemoryStream
    Private _lastDoneStatus As Integer = -1

#Region "Values"

    Public ReadOnly Property Length As Integer
        Get
            Return CInt(_buffer.Length)
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return _buffer.ToArray()
    End Function

    Public Sub WriteByte(value As Byte)
        _buffer.WriteByte(value)
    End Sub

    Public Sub WriteBytes(value As Byte())
        _buffer.Write(value, 0, value.Length)
    End Sub

    Public Sub WriteUInt16(value As UShort)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteInt16(value As Short)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteInt32(value As Integer)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteUInt32(value As UInteger)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteInt64(value As Long)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteUInt64(value As ULong)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    ''' <summary>B_VARCHAR: a length in characters (one byte), then UTF-16.</summary>
    Public Sub WriteBVarChar(value As String)
        If value.Length > 255 Then value = value.Substring(0, 255)
        WriteByte(CByte(value.Length))
        WriteBytes(Encoding.Unicode.GetBytes(value))
    End Sub

    ''' <summary>US_VARCHAR: a length in characters (two bytes), then UTF-16.</summary>
    Public Sub WriteUsVarChar(value As String)
        If value.Length > 4000 Then value = value.Substring(0, 4000)
        WriteUInt16(CUShort(value.Length))
        WriteBytes(Encoding.Unicode.GetBytes(value))
    End Sub

    ''' <summary>B_VARBYTE: a length (one byte), then the bytes.</summary>
    Public Sub WriteBVarByte(value As Byte())
        WriteByte(CByte(value.Length))
        WriteBytes(value)
    End Sub

#End Region

#Region "Tokens"

    ''' <summary>DONE, DONEPROC or DONEINPROC: status, current command, row count.</summary>
    Public Sub WriteDone(token As Byte, status As UShort, curCmd As UShort, rowCount As Long)
        WriteByte(token)
        _lastDoneStatus = Length
        WriteUInt16(status)
        WriteUInt16(curCmd)
        WriteUInt64(CULng(Math.Max(rowCount, 0)))
    End Sub

    ''' <summary>Whether a DONE token was written.</summary>
    Public ReadOnly Property HasDone As Boolean
        Get
            Return _lastDoneStatus >= 0
        End Get
    End Property

    ''' <summary>Clears the DONE_MORE bit of the last DONE token written: it ends the response.</summary>
    Public Sub EndWithLastDone()
        Dim bytes = _buffer.GetBuffer()
        bytes(_lastDoneStatus) = CByte(bytes(_lastDoneStatus) And Not DoneMore)
    End Sub

    ''' <summary>ERROR (0xAA): SqlClient turns it into a SqlException with this number and class.</summary>
    Public Sub WriteError(number As Integer, errorClass As Byte, message As String)
        Dim body As New TdsWriter
        body.WriteInt32(number)
        body.WriteByte(1)            ' state
        body.WriteByte(errorClass)
        body.WriteUsVarChar(message)
        body.WriteBVarChar("SqlServerStandIn")
        body.WriteBVarChar("")       ' procedure
        body.WriteInt32(1)           ' line
        WriteToken(&HAA, body)
    End Sub

    ''' <summary>ENVCHANGE (0xE3) with byte values (B_VARBYTE).</summary>
    Public Sub WriteEnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        Dim body As New TdsWriter
        body.WriteByte(type)
        body.WriteBVarByte(newValue)
        body.WriteBVarByte(oldValue)
        WriteToken(&HE3, body)
    End Sub

    ''' <summary>ENVCHANGE (0xE3) with text values (B_VARCHAR).</summary>
    Public Sub WriteEnvChange(type As Byte, newValue As String, oldValue As String)
        Dim body As New TdsWriter
        body.WriteByte(type)
        body.WriteBVarChar(newValue)
        body.WriteBVarChar(oldValue)
        WriteToken(&HE3, body)
    End Sub

    ''' <summary>LOGINACK (0xAD) for TDS 7.4.</summary>
    Public Sub WriteLoginAck()
        Dim body As New TdsWriter
        body.WriteByte(1)                                  ' SQL interface
        body.WriteBytes(New Byte() {&H74, &H0, &H0, &H4}) ' TDS 7.4
        body.WriteBVarChar("SQL Server stand-in")
        body.WriteBytes(New Byte() {12, 0, &H7, &HD0})    ' version 12.0.2000
        WriteToken(&HAD, body)
    End Sub

    ''' <summary>RETURNSTATUS (0x79).</summary>
    Public Sub WriteReturnStatus(value As Integer)
        WriteByte(&H79)
        WriteInt32(value)
    End Sub

    ''' <summary>COLMETADATA (0x81).</summary>
    Public Sub WriteColumnMetadata(columns As IList(Of ResultColumn))
        WriteByte(&H81)
        WriteUInt16(CUShort(columns.Count))
        For Each c In columns
            WriteUInt32(0)         ' user type
            WriteUInt16(&H9)       ' nullable, updateable unknown
            c.WriteTypeInfo(Me)
            WriteBVarChar(c.Name)
        Next
    End Sub

    ''' <summary>ROW (0xD1).</summary>
    Public Sub WriteRow(columns As IList(Of ResultColumn), values As Object())
        WriteByte(&HD1)
        For i = 0 To columns.Count - 1
            columns(i).WriteValue(Me, values(i))
        Next
    End Sub

    ''' <summary>A token with a two-byte length before its body.</summary>
    Private Sub WriteToken(token As Byte, body As TdsWriter)
        WriteByte(token)
        WriteUInt16(CUShort(body.Length))
        WriteBytes(body.ToArray())
    End Sub

#End Region

End Class
