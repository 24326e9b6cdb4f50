' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.Globalization
Imports System.Numerics
Imports System.Text

''' <summary>
''' One RPC request: a procedure (by name, or sp_executesql by ProcID 10) and its parameters.
''' </summary>
Public Class RpcRequest
    Public ProcName As String
    Public Parameters As New List(Of RpcParameter)
End Class

''' <summary>
''' One RPC parameter with its value decoded to a .NET value (Nothing for NULL).
''' </summary>
Public Class RpcParameter
    Public Name As String
    Public Status As Byte
    Public Value As Object
End Class

''' <summary>
''' Reads the little-endian values of a request's payload, and decodes RPC requests and their typed parameters.
''' </summary>
Public Class TdsReader
    Private ReadOnly _bytes As Byte()
    Public Position As Integer

    Public Sub New(bytes As Byte())
        _bytes = bytes
    End Sub

#Region "Values"

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Position >= _bytes.Length
        End Get
    End Property

    Public Function ReadByte() As Byte
        Position += 1
        Return _bytes(Position - 1)
    End Function

    Public Function ReadBytes(count As Integer) As Byte()
        Dim result = _bytes.AsSpan(Position, count).ToArray()
        Position += count
        Return result
    End Function

    Public Function ReadUInt16() As UShort
        Return BitConverter.ToUInt16(ReadBytes(2), 0)
    End Function

    Public Function ReadInt32() As Integer
        Return BitConverter.ToInt32(ReadBytes(4), 0)
    End Function

    Public Function ReadUInt32() As UInteger
        Return BitConverter.ToUInt32(ReadBytes(4), 0)
    End Function

    Public Function ReadUInt64() As ULong
        Return BitConverter.ToUInt64(ReadBytes(8), 0)
    End Function

    Public Function ReadBVarChar() As String
        Return Encoding.Unicode.GetString(ReadBytes(2 * ReadByte()))
    End Function

    ''' <summary>The rest of the payload as UTF-16 text (the text of a SQL batch).</summary>
    Public Function ReadRestAsText() As String
        Return Encoding.Unicode.GetString(ReadBytes(_bytes.Length - Position))
    End Function

    ''' <summary>Skips ALL_HEADERS (transaction descriptor, trace activity) at the start of a request.</summary>
    Public Sub SkipAllHeaders()
        Dim total = BitConverter.ToUInt32(_bytes, Position)
        If total >= 4 AndAlso Position + total <= _bytes.Length Then Position += CInt(total)
    End Sub

#End Region

#Region "RPC"

    ''' <summary>
    ''' Reads the RPC requests of a message (usually one; several are separated by 0xFF or 0x80).
    ''' </summary>
    Public Function ReadRpcRequests() As List(Of RpcRequest)
        Dim requests As New List(Of RpcRequest)
        SkipAllHeaders()
        While Not AtEnd
            Dim request As New RpcRequest
            Dim nameLength = ReadUInt16()
            If nameLength = &HFFFF Then
                Dim procId = ReadUInt16()
                ' A ProcID other than 10 only becomes a name here, which the session then reports
                ' as a missing procedure, whereas SQL Server runs its other built-in ProcIDs, such
                ' as sp_prepare and sp_execute.
                request.ProcName = If(procId = 10, "sp_executesql", "ProcID " & procId.ToString(CultureInfo.InvariantCulture))
            Else
                request.ProcName = Encoding.Unicode.GetString(ReadBytes(2 * nameLength))
            End If
            ' The option flags are read and dropped, so a request for no metadata or for
            ' recompilation changes nothing here, unlike SQL Server, which honours them.
            ReadUInt16() ' option flags
            While Not AtEnd AndAlso _bytes(Position) <> &HFF AndAlso _bytes(Position) <> &H80
                Dim p As New RpcParameter With {.Name = ReadBVarChar(), .Status = ReadByte()}
                p.Value = ReadTypedValue()
                request.Parameters.Add(p)
            End While
            requests.Add(request)
            If Not AtEnd Then Position += 1
        End While
        Return requests
    End Function

    ''' <summary>
    ''' Reads a TYPE_INFO and the value that follows it; returns Nothing for NULL.
    ''' </summary>
    Private Function ReadTypedValue() As Object
        Dim type = ReadByte()
        Select Case type
            Case &H30 : Return CLng(ReadByte())                                  ' TINYINT
            Case &H32 : Return ReadByte() <> 0                                   ' BIT
            Case &H34 : Return CLng(BitConverter.ToInt16(ReadBytes(2), 0))       ' SMALLINT
            Case &H38 : Return CLng(ReadInt32())                                 ' INT
            Case &H7F : Return BitConverter.ToInt64(ReadBytes(8), 0)             ' BIGINT
            Case &H3B : Return CDbl(BitConverter.ToSingle(ReadBytes(4), 0))      ' REAL
            Case &H3E : Return BitConverter.ToDouble(ReadBytes(8), 0)            ' FLOAT
            Case &H3D : Return DecodeDateTime(ReadBytes(8))                      ' DATETIME
            Case &H3A : Return DecodeDateTime(ReadBytes(4))                      ' SMALLDATETIME
            Case &H3C : Return DecodeMoney(ReadBytes(8))                         ' MONEY
            Case &H7A : Return DecodeMoney(ReadBytes(4))                         ' SMALLMONEY
            Case &H1F : Return Nothing                                           ' NULL

            Case &H26, &H68, &H6D, &H6F, &H6E, &H24                              ' INTN BITN FLTN DATETIMN MONEYN GUID
                ReadByte()
                Dim length = ReadByte()
                If length = 0 Then Return Nothing
                Dim raw = ReadBytes(length)
                Select Case type
                    Case &H26
                        Select Case length
                            Case 1 : Return CLng(raw(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(raw, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(raw, 0))
                            Case Else : Return BitConverter.ToInt64(raw, 0)
                        End Select
                    Case &H68 : Return raw(0) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(raw, 0)), BitConverter.ToDouble(raw, 0))
                    Case &H6F : Return DecodeDateTime(raw)
                    Case &H6E : Return DecodeMoney(raw)
                    Case Else : Return New Guid(raw).ToString().ToUpperInvariant()
                End Select

            Case &H6A, &H6C                                                      ' DECIMALN NUMERICN
                ReadByte()
                ReadByte()
                Dim scale = ReadByte()
                Dim length = ReadByte()
                If length = 0 Then Return Nothing
                Dim sign = ReadByte()
                Return DecodeDecimal(ReadBytes(length - 1), sign = 1, scale)

            Case &H28                                                            ' DATEN
                Dim length = ReadByte()
                If length = 0 Then Return Nothing
                Return DecodeDate(ReadBytes(3))
            Case &H29, &H2A, &H2B                                                ' TIMEN DATETIME2N DATETIMEOFFSETN
                Dim scale = ReadByte()
                Dim length = ReadByte()
                If length = 0 Then Return Nothing
                Dim raw = ReadBytes(length)
                Dim timeLength = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim timeBytes(7) As Byte
                Array.Copy(raw, timeBytes, timeLength)
                Dim time = New TimeSpan(CLng(BitConverter.ToUInt64(timeBytes, 0) * 10 ^ (7 - scale)))
                If type = &H29 Then Return time.ToString("c", CultureInfo.InvariantCulture)
                Dim value = DecodeDate(raw.AsSpan(timeLength, 3).ToArray()).Add(time)
                ' A DATETIMEOFFSET comes back as the local clock time with its offset dropped,
                ' while SQL Server keeps the offset as part of the value.
                If type = &H2B Then value = value.AddMinutes(BitConverter.ToInt16(raw, timeLength + 3))
                Return value

            Case &HE7, &HA7, &HEF, &HAF                                          ' NVARCHAR VARCHAR NCHAR CHAR
                Dim maxLength = ReadUInt16()
                ' The five collation bytes are skipped, and VARCHAR and CHAR text is then read as
                ' Latin-1, whereas SQL Server decodes it with the code page of the collation that
                ' was sent.
                ReadBytes(5)
                Dim raw = If(maxLength = &HFFFF, ReadPlp(), ReadShortBytes())
                If raw Is Nothing Then Return Nothing
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(raw), Encoding.Latin1.GetString(raw))
            Case &HA5, &HAD                                                      ' VARBINARY BINARY
                Dim maxLength = ReadUInt16()
                Return If(maxLength = &HFFFF, ReadPlp(), ReadShortBytes())
            Case &H63, &H23, &H22                                                ' NTEXT TEXT IMAGE
                ReadUInt32()
                If type <> &H22 Then ReadBytes(5)
                Dim length = ReadInt32()
                If length = -1 Then Return Nothing
                Dim raw = ReadBytes(length)
                If type = &H22 Then Return raw
                Return If(type = &H63, Encoding.Unicode.GetString(raw), Encoding.Latin1.GetString(raw))
        End Select
        ' Any type not listed above, such as XML, SQL_VARIANT or a table-valued parameter, ends
        ' the request with this error, while SQL Server accepts those types.
        Throw New TdsException(8016, $"The incoming RPC has a parameter of a type the SQL Server stand-in does not read (0x{type:X2}).")
    End Function

    ''' <summary>A USHORTLEN value: 0xFFFF for NULL.</summary>
    Private Function ReadShortBytes() As Byte()
        Dim length = ReadUInt16()
        If length = &HFFFF Then Return Nothing
        Return ReadBytes(length)
    End Function

    ''' <summary>A PLP value: total length (all ones for NULL), then chunks until a zero-length one.</summary>
    Private Function ReadPlp() As Byte()
        If ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim result As New IO.MemoryStream
        Do
            Dim chunk = CInt(ReadUInt32())
            If chunk = 0 Then Exit Do
            result.Write(ReadBytes(chunk), 0, chunk)
        Loop
        Return result.ToArray()
    End Function

#End Region

#Region "Decoding"

    Private Shared ReadOnly SqlBaseDate As New DateTime(1900, 1, 1)

    ''' <summary>DATETIME (days, 1/300 s) or SMALLDATETIME (days, minutes).</summary>
    Public Shared Function DecodeDateTime(raw As Byte()) As DateTime
        If raw.Length = 4 Then
            Return SqlBaseDate.AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
        End If
        Dim days = BitConverter.ToInt32(raw, 0)
        Dim ticks = BitConverter.ToUInt32(raw, 4)
        Dim milliseconds = CLng(Math.Round(ticks * 10.0 / 3.0, MidpointRounding.AwayFromZero))
        Return SqlBaseDate.AddDays(days).AddMilliseconds(milliseconds)
    End Function

    Private Shared Function DecodeDate(raw As Byte()) As DateTime
        Return DateTime.MinValue.AddDays(CInt(raw(0)) Or (CInt(raw(1)) << 8) Or (CInt(raw(2)) << 16))
    End Function

    Private Shared Function DecodeMoney(raw As Byte()) As Decimal
        If raw.Length = 4 Then Return BitConverter.ToInt32(raw, 0) / 10000D
        Dim value = (CLng(BitConverter.ToInt32(raw, 0)) << 32) Or BitConverter.ToUInt32(raw, 4)
        Return value / 10000D
    End Function

    Private Shared Function DecodeDecimal(magnitude As Byte(), positive As Boolean, scale As Byte) As Decimal
        Dim n = New BigInteger(magnitude, isUnsigned:=True, isBigEndian:=False)
        If scale <= 28 AndAlso n < (BigInteger.One << 96) Then
            Dim bytes(11) As Byte
            Dim raw = n.ToByteArray(isUnsigned:=True, isBigEndian:=False)
            Array.Copy(raw, bytes, Math.Min(raw.Length, 12))
            Return New Decimal(BitConverter.ToInt32(bytes, 0), BitConverter.ToInt32(bytes, 4), BitConverter.ToInt32(bytes, 8), Not positive, scale)
        End If
        Dim value = CDec(n / BigInteger.Pow(10, Math.Max(0, scale - 28))) / CDec(BigInteger.Pow(10, Math.Min(CInt(scale), 28)))
        Return If(positive, value, -value)
    End Function

#End Region

End Class
