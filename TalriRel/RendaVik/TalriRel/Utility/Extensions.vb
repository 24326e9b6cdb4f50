Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.Utility.Extensions

    ''' <summary>
    ''' Extension methods on framework types, in scope wherever RendaVik.TalriRel.Utility.Extensions
    ''' (or this module) is imported. Being module members, they can also be called as
    ''' CustomExtension.X(value).
    ''' </summary>
    Public Module CustomExtension

#Region "Ids"
        ' The receivers are spelled out (String, Integer) rather than generic: an extension
        ' method that applies to any type also applies to Me, and would capture the unqualified
        ' IsNumeric(x) and IsNull(x) calls inside classes.

        ''' <summary>
        ''' True for Nothing: the id was not given.
        ''' </summary>
        <Extension()>
        Public Function IsNull(ByVal value As String) As Boolean
            Return value Is Nothing
        End Function

        ''' <summary>
        ''' Always False: an Integer id is never null, so callers test its range as well.
        ''' </summary>
        <Extension()>
        Public Function IsNull(ByVal value As Integer) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' True when the text converts to a number, by the rules of Visual Basic's IsNumeric
        ''' (" 42 " and "1e3" do, "" and Nothing do not).
        ''' </summary>
        <Extension()>
        Public Function IsNumeric(ByVal value As String) As Boolean
            Return Information.IsNumeric(value)
        End Function

        ''' <summary>
        ''' Always True: an Integer is a number.
        ''' </summary>
        <Extension()>
        Public Function IsNumeric(ByVal value As Integer) As Boolean
            Return True
        End Function
#End Region

#Region "Text"
        ''' <summary>
        ''' String.Replace with a choice of case: with ignoreCase True, "MC-12".Replace("mc-", "", True)
        ''' gives "12". Nothing stays Nothing.
        ''' </summary>
        <Extension()>
        Public Function Replace(ByVal text As String, ByVal oldValue As String, ByVal newValue As String, ByVal ignoreCase As Boolean) As String
            If text Is Nothing OrElse String.IsNullOrEmpty(oldValue) Then Return text
            If Not ignoreCase Then Return text.Replace(oldValue, newValue)
            Dim replacement As String = If(newValue, String.Empty)
            Return Regex.Replace(text, Regex.Escape(oldValue), Function(m) replacement, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
        End Function

        ''' <summary>
        ''' The text between the first startText and the first endText after it, e.g.
        ''' "Format = A-B&lt;br/&gt;".InBetweenString("= ", "&lt;br/&gt;", False) gives "A-B". With
        ''' includeBounds True the two markers are kept. Empty when either marker is missing.
        ''' </summary>
        <Extension()>
        Public Function InBetweenString(ByVal text As String, ByVal startText As String, ByVal endText As String, ByVal includeBounds As Boolean) As String
            If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(startText) OrElse String.IsNullOrEmpty(endText) Then Return String.Empty
            Dim startAt As Integer = text.IndexOf(startText, StringComparison.Ordinal)
            If startAt < 0 Then Return String.Empty
            Dim innerStart As Integer = startAt + startText.Length
            Dim endAt As Integer = text.IndexOf(endText, innerStart, StringComparison.Ordinal)
            If endAt < 0 Then Return String.Empty
            If includeBounds Then Return text.Substring(startAt, endAt + endText.Length - startAt)
            Return text.Substring(innerStart, endAt - innerStart)
        End Function

        ''' <summary>
        ''' "true"/"false", "1"/"0", "yes"/"no" and "on"/"off", in any case and with surrounding
        ''' spaces. Anything else is False.
        ''' </summary>
        <Extension()>
        Public Function ToBoolean(ByVal text As String) As Boolean
            Select Case If(text, String.Empty).Trim().ToLowerInvariant()
                Case "true", "1", "yes", "on"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The number in the text, read with the current culture as Visual Basic's CDbl does (the
        ''' panel writes its amounts that way): "1234.5" under en-US, "1234,5" under de-DE. Nothing or
        ''' blank text is 0; text that is no number throws FormatException.
        ''' </summary>
        <Extension()>
        Public Function ToDouble(ByVal text As String) As Double
            If String.IsNullOrWhiteSpace(text) Then Return 0
            Return Double.Parse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The whole number in the text ("0042" gives 42). Nothing or blank text is 0; anything else
        ''' that is not a whole number throws FormatException.
        ''' </summary>
        <Extension()>
        Public Function ToInt32(ByVal text As String) As Integer
            If String.IsNullOrWhiteSpace(text) Then Return 0
            Return Integer.Parse(text.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The parts of a separated list, trimmed, without empty ones: "4, 8,,10".ToListOfString(","c)
        ''' gives 4, 8 and 10. Nothing gives an empty list.
        ''' </summary>
        <Extension()>
        Public Function ToListOfString(ByVal text As String, ByVal separator As Char) As List(Of String)
            Dim result As New List(Of String)
            If text Is Nothing Then Return result
            For Each part As String In text.Split(separator)
                If part.Trim().Length > 0 Then result.Add(part.Trim())
            Next
            Return result
        End Function

        ''' <summary>
        ''' The items joined with the separator, e.g. "PG1,PG2". Nothing gives "".
        ''' </summary>
        <Extension()>
        Public Function ToSeperatedString(ByVal items As IEnumerable(Of String), ByVal separator As Char) As String
            If items Is Nothing Then Return String.Empty
            Return String.Join(separator, items)
        End Function
#End Region

#Region "Data"
        ''' <summary>
        ''' Whether the reader's current result set has a column of that name (case ignored), so a
        ''' caller can read optional columns without catching IndexOutOfRangeException.
        ''' </summary>
        <Extension()>
        Public Function HasColumn(ByVal record As IDataRecord, ByVal columnName As String) As Boolean
            For i As Integer = 0 To record.FieldCount - 1
                If String.Equals(record.GetName(i), columnName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The text of a JSON value: "" for a missing token (Nothing) or a JSON null, the plain value
        ''' (written with the invariant culture) for strings, numbers, dates and booleans, and
        ''' compact JSON for objects and arrays.
        ''' </summary>
        <Extension()>
        Public Function ToNullSafeString(ByVal token As JToken) As String
            If token Is Nothing OrElse token.Type = JTokenType.Null OrElse token.Type = JTokenType.Undefined Then Return String.Empty
            Dim value As JValue = TryCast(token, JValue)
            If value IsNot Nothing Then
                If TypeOf value.Value Is Date Then Return CDate(value.Value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                Return Convert.ToString(value.Value, CultureInfo.InvariantCulture)
            End If
            Return token.ToString(Newtonsoft.Json.Formatting.None)
        End Function
#End Region

    End Module

End Namespace
