Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.Utility.Extensions

Namespace RendaVik.TalriRel.Utility

    Partial Public Module Utility

#Region "Uploaded files"
        Private Const CsvExtension As String = ".csv"
        Private Const WorkbookExtension As String = ".xlsx"
        Private Const MaxUploadNameLength As Integer = 200

        ''' <summary>
        ''' The checks every uploaded import file passes before it is saved: a name, a usable file
        ''' name, and a format the panel can read (.csv or .xlsx). Returns the reason a file is
        ''' refused, or "" when it is fine.
        ''' </summary>
        Public Function CSVCommonChecks(ByVal fileName As String) As String
            If String.IsNullOrWhiteSpace(fileName) Then Return "No file was selected."
            Dim name As String = Path.GetFileName(ToLocalPath(fileName.Trim()))
            If name.Length = 0 OrElse name.Length > MaxUploadNameLength Then Return "The file name must have 1 to " & MaxUploadNameLength & " characters."
            If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return "The file name contains characters that are not allowed."
            Select Case Path.GetExtension(name).ToLowerInvariant()
                Case CsvExtension, WorkbookExtension
                    Return String.Empty
                Case ".xls"
                    Return "Excel 97-2003 workbooks (.xls) cannot be read: save the file as .xlsx or .csv."
                Case Else
                    Return "Only .csv and .xlsx files can be imported."
            End Select
        End Function

        ''' <summary>
        ''' A CSV file (RFC 4180: comma-separated, fields in double quotes may hold commas, quotes
        ''' written twice and line breaks) as a table of text columns. With isRowOneHeader the first
        ''' row names the columns; otherwise, and for blank names, they are Column1, Column2...
        ''' The file is read as UTF-8, or as Windows-1252 when it is not valid UTF-8.
        ''' </summary>
        Public Function csvToDataTable(ByVal filePath As String, ByVal isRowOneHeader As Boolean) As DataTable
            Dim localPath As String = ToLocalPath(filePath)
            Return RowsToTable(Path.GetFileNameWithoutExtension(localPath), ParseCsv(ReadText(localPath)), isRowOneHeader)
        End Function

        ''' <summary>
        ''' The first worksheet of an .xlsx workbook (or a .csv file) as a table; see
        ''' ExcelSheetsToDTInDataSet.
        ''' </summary>
        Public Function ExcelToDataTable(ByVal filePath As String, ByVal topRowAsHeader As Boolean) As DataTable
            Dim sheets As DataSet = ExcelSheetsToDTInDataSet(filePath, topRowAsHeader)
            If sheets.Tables.Count = 0 Then Throw New InvalidDataException("The workbook has no worksheets.")
            Return sheets.Tables(0)
        End Function

        ''' <summary>
        ''' Every worksheet of an .xlsx workbook as a table named after the sheet, its cells as the
        ''' text Excel shows (dates as yyyy-MM-dd). With topRowAsHeader the first row names the
        ''' columns. A .csv file gives one table. Other formats (.xls among them) throw
        ''' NotSupportedException.
        ''' </summary>
        Public Function ExcelSheetsToDTInDataSet(ByVal filePath As String, ByVal topRowAsHeader As Boolean) As DataSet
            Dim localPath As String = ToLocalPath(filePath)
            Dim result As New DataSet()
            Select Case Path.GetExtension(localPath).ToLowerInvariant()
                Case CsvExtension
                    result.Tables.Add(csvToDataTable(localPath, topRowAsHeader))
                Case WorkbookExtension
                    For Each sheet As KeyValuePair(Of String, List(Of List(Of String))) In XlsxReader.ReadSheets(localPath)
                        result.Tables.Add(RowsToTable(sheet.Key, sheet.Value, topRowAsHeader))
                    Next
                Case Else
                    Throw New NotSupportedException("'" & Path.GetFileName(localPath) & "' is not an .xlsx workbook or a .csv file.")
            End Select
            Return result
        End Function

        Private Function ReadText(ByVal filePath As String) As String
            Dim bytes As Byte() = File.ReadAllBytes(filePath)
            Try
                Using reader As New StreamReader(New MemoryStream(bytes), New UTF8Encoding(False, True), True)
                    Return reader.ReadToEnd()
                End Using
            Catch notUtf8 As DecoderFallbackException
                Return Encoding.GetEncoding(1252).GetString(bytes)
            End Try
        End Function

        ''' <summary>
        ''' The rows and fields of CSV text. Blank lines are skipped.
        ''' </summary>
        Private Function ParseCsv(ByVal text As String) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim row As New List(Of String)
            Dim field As New StringBuilder()
            Dim quoted As Boolean = False
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If quoted Then
                    If c = """"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                            field.Append(""""c)
                            i += 1
                        Else
                            quoted = False
                        End If
                    Else
                        field.Append(c)
                    End If
                ElseIf c = """"c Then
                    quoted = True
                ElseIf c = ","c Then
                    row.Add(field.ToString())
                    field.Clear()
                ElseIf c = vbCr OrElse c = vbLf Then
                    If c = vbCr AndAlso i + 1 < text.Length AndAlso text(i + 1) = vbLf Then i += 1
                    EndCsvRow(rows, row, field)
                    row = New List(Of String)
                Else
                    field.Append(c)
                End If
                i += 1
            End While
            EndCsvRow(rows, row, field)
            Return rows
        End Function

        Private Sub EndCsvRow(ByVal rows As List(Of List(Of String)), ByVal row As List(Of String), ByVal field As StringBuilder)
            row.Add(field.ToString())
            field.Clear()
            If row.Count > 1 OrElse row(0).Trim().Length > 0 Then rows.Add(row)
        End Sub

        ''' <summary>
        ''' Rows of text as a table with as many String columns as the longest row; short rows are
        ''' filled with "". Header names are trimmed and made unique ("Name", "Name_2").
        ''' </summary>
        Private Function RowsToTable(ByVal tableName As String, ByVal rows As List(Of List(Of String)), ByVal firstRowIsHeader As Boolean) As DataTable
            Dim table As New DataTable(tableName)
            Dim columnCount As Integer = If(rows.Count = 0, 0, rows.Max(Function(r) r.Count))
            Dim header As List(Of String) = If(firstRowIsHeader AndAlso rows.Count > 0, rows(0), New List(Of String))
            For i As Integer = 0 To columnCount - 1
                Dim name As String = If(i < header.Count, header(i).Trim(), String.Empty)
                If name.Length = 0 Then name = "Column" & (i + 1)
                Dim unique As String = name
                Dim suffix As Integer = 2
                While table.Columns.Contains(unique)
                    unique = name & "_" & suffix
                    suffix += 1
                End While
                table.Columns.Add(unique, GetType(String))
            Next
            For r As Integer = If(firstRowIsHeader, 1, 0) To rows.Count - 1
                Dim values(columnCount - 1) As Object
                For c As Integer = 0 To columnCount - 1
                    values(c) = If(c < rows(r).Count, rows(r)(c), String.Empty)
                Next
                table.Rows.Add(values)
            Next
            Return table
        End Function
#End Region

#Region "Files"
        ''' <summary>
        ''' Packs the files into a zip archive at zipPath (".zip" is added when missing), replacing
        ''' any archive already there. Each file is stored under its own name.
        ''' </summary>
        Public Sub CreateZipFile(ByVal files As String(), ByVal zipPath As String)
            Dim archivePath As String = ToLocalPath(zipPath)
            If Not archivePath.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then archivePath &= ".zip"
            Using output As New FileStream(archivePath, FileMode.Create, FileAccess.Write),
                  archive As New ZipArchive(output, ZipArchiveMode.Create)
                For Each file As String In files
                    Dim source As String = ToLocalPath(file)
                    Using input As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read),
                          entry As Stream = archive.CreateEntry(Path.GetFileName(source), CompressionLevel.Optimal).Open()
                        input.CopyTo(entry)
                    End Using
                Next
            End Using
        End Sub
#End Region

#Region "Conversions"
        ''' <summary>
        ''' The rows of a table as a JSON array of objects, one property per column.
        ''' </summary>
        Public Function GetJsonFromDataTable(ByVal table As DataTable) As String
            Return JsonConvert.SerializeObject(table)
        End Function

        ''' <summary>
        ''' The XML text of a document ("" for Nothing).
        ''' </summary>
        Public Function ConvertToString(ByVal document As XmlDocument) As String
            If document Is Nothing Then Return String.Empty
            Return document.OuterXml
        End Function

        ''' <summary>
        ''' "1" for a true flag, "0" otherwise; see ConvertIntegerToBool for what counts as true.
        ''' </summary>
        Public Function ConvertBoolToInteger(ByVal value As Object) As String
            Return If(IsTrueFlag(value), "1", "0")
        End Function

        ''' <summary>
        ''' A flag kept as text: "1" (any number other than 0), "True", "yes" or "on" is True;
        ''' "0", "False", "", Nothing and anything else is False.
        ''' </summary>
        Public Function ConvertIntegerToBool(ByVal value As String) As Boolean
            Return IsTrueFlag(value)
        End Function

        Private Function IsTrueFlag(ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            If TypeOf value Is Boolean Then Return CBool(value)
            If Information.IsNumeric(value) Then Return CDbl(value) <> 0
            Return CStr(value).ToBoolean()
        End Function
#End Region

#Region "Text"
        ''' <summary>
        ''' String.Replace that accepts Nothing (giving "") and an empty search text (giving the
        ''' text unchanged).
        ''' </summary>
        Public Function Replace(ByVal text As String, ByVal find As String, ByVal replacement As String) As String
            If text Is Nothing Then Return String.Empty
            If String.IsNullOrEmpty(find) Then Return text
            Return text.Replace(find, replacement)
        End Function

        ''' <summary>
        ''' The text from the first occurrence of marker on (case ignored), e.g. the part of a
        ''' service's reply that starts at its "errors"; the whole text when the marker is absent.
        ''' </summary>
        Public Function TrimStartString(ByVal text As String, ByVal marker As String) As String
            If text Is Nothing Then Return String.Empty
            If String.IsNullOrEmpty(marker) Then Return text
            Dim start As Integer = text.IndexOf(marker, StringComparison.OrdinalIgnoreCase)
            Return If(start < 0, text, text.Substring(start))
        End Function
#End Region

    End Module

End Namespace
