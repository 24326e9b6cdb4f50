' SQL Server stand-in: this program stands in for Microsoft SQL Server, which can't be had on this machine.
' It speaks the part of TDS 7.4 that Mono's SqlClient uses and keeps the data in SQLite.

Imports System.Globalization
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The TDS types the stand-in sends in result sets.
''' </summary>
Public Enum TdsKind
    TinyInt      ' INTN 1
    SmallInt     ' INTN 2
    Int          ' INTN 4
    BigInt       ' INTN 8
    Bit          ' BITN
    DateTime     ' DATETIMN 8
    [Decimal]    ' DECIMALN, precision 38
    Float        ' FLTN 8
    NVarChar     ' NVARCHAR(4000)
    NVarCharMax  ' NVARCHAR(MAX), sent as PLP
    VarBinary    ' VARBINARY(8000)
    VarBinaryMax ' VARBINARY(MAX), sent as PLP
End Enum

''' <summary>
''' One column of a result set: its name and TDS type, chosen from the column's declared type in SQLite,
''' or from its values when it is an expression; and the encoding of its values.
''' </summary>
Public Class ResultColumn
    Public Name As String
    Public Kind As TdsKind
    Public Scale As Byte

    Private Shared ReadOnly SqlBaseDate As New DateTime(1900, 1, 1)
    Private Shared ReadOnly DatePattern As New Regex("^\d{4}-\d{2}-\d{2}[ T]\d{2}:\d{2}(:\d{2}(\.\d{1,7})?)?$")
    Private Shared ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm", "yyyy-MM-dd HH:mm:ss.FFFFFFFK", "yyyy-MM-ddTHH:mm:ss.FFFFFFFK"}

    ''' <summary>The text form in which dates are stored in SQLite.</summary>
    Public Const StoredDateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"

#Region "Choosing the type"

    ''' <summary>
    ''' Chooses the TDS type of a column from its declared type (Nothing for an expression) and its values.
    ''' </summary>
    Public Shared Function Choose(name As String, declared As String, values As List(Of Object)) As ResultColumn
        Dim c As New ResultColumn With {.Name = name}
        Dim present = values.Where(Function(v) v IsNot DBNull.Value).ToList()
        If String.IsNullOrWhiteSpace(declared) Then
            ' An expression column with no rows, or only NULLs, comes out as INT here, since
            ' TrueForAll holds on an empty list; SQL Server types such a column from the
            ' expression itself.
            ChooseFromValues(c, present)
            Return c
        End If

        Dim m = Regex.Match(declared.Trim(), "^\[?([A-Za-z_ ]+?)\]?\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\))?$")
        Dim baseType = m.Groups(1).Value.ToUpperInvariant()
        Dim size = If(m.Groups(2).Success, Long.Parse(m.Groups(2).Value), 0L)
        Select Case baseType
            Case "TINYINT" : c.Kind = WidestInteger(TdsKind.TinyInt, present)
            Case "SMALLINT" : c.Kind = WidestInteger(TdsKind.SmallInt, present)
            Case "INT", "INTEGER", "MEDIUMINT" : c.Kind = WidestInteger(TdsKind.Int, present)
            Case "BIGINT" : c.Kind = TdsKind.BigInt
            Case "BIT", "BOOLEAN" : c.Kind = TdsKind.Bit
            ' DATE, SMALLDATETIME, DATETIME2 and DATETIMEOFFSET all go out as DATETIME here, where
            ' SQL Server sends each of them as its own TDS type.
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2", "DATETIMEOFFSET" : c.Kind = TdsKind.DateTime
            Case "DECIMAL", "NUMERIC"
                c.Kind = TdsKind.Decimal
                c.Scale = If(m.Groups(3).Success, CByte(m.Groups(3).Value), CByte(0))
            ' MONEY and SMALLMONEY are sent as DECIMAL with scale 4, not as the MONEYN type that
            ' SQL Server sends.
            Case "MONEY", "SMALLMONEY"
                c.Kind = TdsKind.Decimal
                c.Scale = 4
            ' REAL is sent as an 8-byte FLOAT here; SQL Server sends it as a 4-byte FLTN.
            Case "FLOAT", "REAL", "DOUBLE", "DOUBLE PRECISION" : c.Kind = TdsKind.Float
            Case "VARBINARY", "BINARY", "IMAGE", "BLOB"
                c.Kind = If(baseType = "IMAGE" OrElse baseType = "BLOB" OrElse size > 8000 OrElse present.Exists(Function(v) TypeOf v Is Byte() AndAlso CType(v, Byte()).Length > 8000), TdsKind.VarBinaryMax, TdsKind.VarBinary)
            Case Else
                ' CHAR, VARCHAR and every other type not matched above go out as NVARCHAR, with a
                ' TYPE_INFO length of 8000 bytes whatever the declared size; SQL Server sends
                ' VARCHAR as its own type, with the declared length.
                c.Kind = If(baseType = "TEXT" OrElse baseType = "NTEXT" OrElse baseType = "XML" OrElse size > 4000 OrElse HasLongText(present), TdsKind.NVarCharMax, TdsKind.NVarChar)
        End Select
        Return c
    End Function

    ''' <summary>An expression's type, from the storage classes of its values.</summary>
    Private Shared Sub ChooseFromValues(c As ResultColumn, present As List(Of Object))
        If present.TrueForAll(Function(v) TypeOf v Is Long) Then
            c.Kind = WidestInteger(TdsKind.Int, present)
        ElseIf present.TrueForAll(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
            c.Kind = TdsKind.Float
        ElseIf present.TrueForAll(Function(v) TypeOf v Is String AndAlso DatePattern.IsMatch(CStr(v))) Then
            c.Kind = TdsKind.DateTime
        ElseIf present.TrueForAll(Function(v) TypeOf v Is Byte()) Then
            c.Kind = If(present.Exists(Function(v) CType(v, Byte()).Length > 8000), TdsKind.VarBinaryMax, TdsKind.VarBinary)
        Else
            c.Kind = If(HasLongText(present), TdsKind.NVarCharMax, TdsKind.NVarChar)
        End If
    End Sub

    ''' <summary>The declared integer type, or a wider one when a stored value does not fit it.</summary>
    Private Shared Function WidestInteger(kind As TdsKind, present As List(Of Object)) As TdsKind
        ' A stored value outside the declared range widens the column here (300 in a TINYINT
        ' column gives SMALLINT), whereas SQL Server reports the declared type.
        For Each v In present
            If Not TypeOf v Is Long Then Continue For
            Dim n = CLng(v)
            If kind = TdsKind.TinyInt AndAlso (n < 0 OrElse n > 255) Then kind = TdsKind.SmallInt
            If kind = TdsKind.SmallInt AndAlso (n < Short.MinValue OrElse n > Short.MaxValue) Then kind = TdsKind.Int
            If kind = TdsKind.Int AndAlso (n < Integer.MinValue OrElse n > Integer.MaxValue) Then kind = TdsKind.BigInt
        Next
        Return kind
    End Function

    Private Shared Function HasLongText(present As List(Of Object)) As Boolean
        Return present.Exists(Function(v) TypeOf v Is String AndAlso CStr(v).Length > 4000)
    End Function

#End Region

#Region "Encoding"

    ''' <summary>TYPE_INFO of the column in COLMETADATA.</summary>
    Public Sub WriteTypeInfo(w As TdsWriter)
        Select Case Kind
            Case TdsKind.TinyInt, TdsKind.SmallInt, TdsKind.Int, TdsKind.BigInt
                w.WriteByte(&H26)
                w.WriteByte(IntegerSize)
            Case TdsKind.Bit
                w.WriteByte(&H68) : w.WriteByte(1)
            Case TdsKind.DateTime
                w.WriteByte(&H6F) : w.WriteByte(8)
            Case TdsKind.Decimal
                ' The precision here is 38 whatever the column declares; SQL Server sends the
                ' declared precision, e.g. 18 for DECIMAL(18,2).
                w.WriteByte(&H6A) : w.WriteByte(17) : w.WriteByte(38) : w.WriteByte(Scale)
            Case TdsKind.Float
                w.WriteByte(&H6D) : w.WriteByte(8)
            Case TdsKind.NVarChar, TdsKind.NVarCharMax
                w.WriteByte(&HE7)
                w.WriteUInt16(If(Kind = TdsKind.NVarChar, CUShort(8000), UShort.MaxValue))
                w.WriteBytes(TdsWriter.Collation)
            Case TdsKind.VarBinary, TdsKind.VarBinaryMax
                w.WriteByte(&HA5)
                w.WriteUInt16(If(Kind = TdsKind.VarBinary, CUShort(8000), UShort.MaxValue))
        End Select
    End Sub

    Private ReadOnly Property IntegerSize As Byte
        Get
            Select Case Kind
                Case TdsKind.TinyInt : Return 1
                Case TdsKind.SmallInt : Return 2
                Case TdsKind.Int : Return 4
                Case Else : Return 8
            End Select
        End Get
    End Property

    ''' <summary>One value of the column in a ROW, converted from what SQLite stored.</summary>
    Public Sub WriteValue(w As TdsWriter, value As Object)
        Dim isNull = value Is Nothing OrElse value Is DBNull.Value
        Select Case Kind
            Case TdsKind.TinyInt, TdsKind.SmallInt, TdsKind.Int, TdsKind.BigInt
                If isNull Then w.WriteByte(0) : Return
                Dim n = Convert(Of Long)(value, "int")
                w.WriteByte(IntegerSize)
                Select Case IntegerSize
                    Case 1 : w.WriteByte(CByte(n))
                    Case 2 : w.WriteInt16(CShort(n))
                    Case 4 : w.WriteInt32(CInt(n))
                    Case Else : w.WriteInt64(n)
                End Select
            Case TdsKind.Bit
                If isNull Then w.WriteByte(0) : Return
                w.WriteByte(1)
                w.WriteByte(If(Convert(Of Long)(value, "bit") <> 0, CByte(1), CByte(0)))
            Case TdsKind.DateTime
                If isNull Then w.WriteByte(0) : Return
                WriteDateTime(w, ParseDate(value))
            Case TdsKind.Decimal
                If isNull Then w.WriteByte(0) : Return
                WriteDecimal(w, Convert(Of Decimal)(value, "decimal"), Scale)
            Case TdsKind.Float
                If isNull Then w.WriteByte(0) : Return
                w.WriteByte(8)
                w.WriteBytes(BitConverter.GetBytes(Convert(Of Double)(value, "float")))
            Case TdsKind.NVarChar
                If isNull Then w.WriteUInt16(UShort.MaxValue) : Return
                Dim bytes = Encoding.Unicode.GetBytes(AsText(value))
                w.WriteUInt16(CUShort(bytes.Length))
                w.WriteBytes(bytes)
            Case TdsKind.VarBinary
                If isNull Then w.WriteUInt16(UShort.MaxValue) : Return
                Dim bytes = AsBytes(value)
                w.WriteUInt16(CUShort(bytes.Length))
                w.WriteBytes(bytes)
            Case TdsKind.NVarCharMax, TdsKind.VarBinaryMax
                If isNull Then w.WriteUInt64(ULong.MaxValue) : Return
                WritePlp(w, If(Kind = TdsKind.NVarCharMax, Encoding.Unicode.GetBytes(AsText(value)), AsBytes(value)))
        End Select
    End Sub

    ''' <summary>A PLP value: total length, chunks of at most 8000 bytes, a zero-length terminator.</summary>
    Private Shared Sub WritePlp(w As TdsWriter, bytes As Byte())
        w.WriteUInt64(CULng(bytes.Length))
        For offset = 0 To bytes.Length - 1 Step 8000
            Dim n = Math.Min(8000, bytes.Length - offset)
            w.WriteUInt32(CUInt(n))
            w.WriteBytes(bytes.AsSpan(offset, n).ToArray())
        Next
        w.WriteUInt32(0)
    End Sub

    ''' <summary>DATETIME: days since 1900-01-01 and 1/300 seconds since midnight.</summary>
    Public Shared Sub WriteDateTime(w As TdsWriter, value As DateTime)
        If value.Year < 1753 Then Throw New TdsException(242, $"The conversion of a nvarchar data type to a datetime data type resulted in an out-of-range value ({value:yyyy-MM-dd}).")
        Dim days = CInt((value.Date - SqlBaseDate).TotalDays)
        Dim ticks = CLng(Math.Round(value.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond, MidpointRounding.AwayFromZero))
        If ticks >= 300L * 86400 Then days += 1 : ticks -= 300L * 86400
        w.WriteByte(8)
        w.WriteInt32(days)
        w.WriteUInt32(CUInt(ticks))
    End Sub

    ''' <summary>DECIMALN value: length 17, sign (1 = positive), 16-byte magnitude at the column's scale.</summary>
    Public Shared Sub WriteDecimal(w As TdsWriter, value As Decimal, scale As Byte)
        Dim rounded = Math.Round(value, Math.Min(CInt(scale), 28), MidpointRounding.AwayFromZero)
        Dim bits = Decimal.GetBits(rounded)
        Dim magnitude = New BigInteger(CUInt(bits(0))) + (New BigInteger(CUInt(bits(1))) << 32) + (New BigInteger(CUInt(bits(2))) << 64)
        Dim valueScale = (bits(3) >> 16) And &HFF
        magnitude *= BigInteger.Pow(10, scale - valueScale)
        Dim raw = magnitude.ToByteArray(isUnsigned:=True, isBigEndian:=False)
        Dim bytes(15) As Byte
        Array.Copy(raw, bytes, Math.Min(raw.Length, 16))
        w.WriteByte(17)
        w.WriteByte(If(rounded < 0, CByte(0), CByte(1)))
        w.WriteBytes(bytes)
    End Sub

#End Region

#Region "Conversions"

    Private Shared Function Convert(Of T)(value As Object, typeName As String) As T
        Try
            Return CType(System.Convert.ChangeType(value, GetType(T), CultureInfo.InvariantCulture), T)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Throw New TdsException(245, $"Conversion failed when converting the value '{value}' to data type {typeName}.")
        End Try
    End Function

    ''' <summary>A stored date ('yyyy-MM-dd HH:mm:ss.fff' and the like) as a DateTime.</summary>
    Public Shared Function ParseDate(value As Object) As DateTime
        Dim text = TryCast(value, String)
        Dim result As DateTime
        If text IsNot Nothing AndAlso (DateTime.TryParseExact(text.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) OrElse
                                       DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, result)) Then
            Return result
        End If
        Throw New TdsException(241, $"Conversion failed when converting date and/or time from character string '{value}'.")
    End Function

    Private Shared Function AsText(value As Object) As String
        If TypeOf value Is Byte() Then Return Encoding.UTF8.GetString(CType(value, Byte()))
        Return System.Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function AsBytes(value As Object) As Byte()
        If TypeOf value Is Byte() Then Return CType(value, Byte())
        Return Encoding.UTF8.GetBytes(AsText(value))
    End Function

#End Region

End Class
