Imports System.Globalization
Imports System.IO
Imports System.IO.Compression

Namespace RendaVik.TalriRel.Utility

    ''' <summary>
    ''' Reads the cell values of an Excel workbook in the Office Open XML format (.xlsx): a zip of
    ''' XML parts, read here with System.IO.Compression and LINQ to XML, no Excel needed. Each
    ''' worksheet becomes a list of rows of text as Excel shows it: shared and inline strings,
    ''' numbers, TRUE/FALSE, error codes, and dates (numbers in a date format) as
    ''' "yyyy-MM-dd[ HH:mm:ss]". Empty rows are left out; missing cells are "".
    ''' </summary>
    Friend NotInheritable Class XlsxReader

#Region "Member"
        Private Shared ReadOnly Main As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Private Shared ReadOnly DocumentRelations As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Private Shared ReadOnly PackageRelations As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"
        Private Const OfficeDocumentType As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"

        ''' <summary>
        ''' Excel's built-in number formats that show dates or times.
        ''' </summary>
        Private Shared ReadOnly BuiltInDateFormats As New HashSet(Of Integer)({14, 15, 16, 17, 18, 19, 20, 21, 22, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 45, 46, 47, 50, 51, 52, 53, 54, 55, 56, 57, 58})

        Private ReadOnly _archive As ZipArchive
        Private _sharedStrings As New List(Of String)
        Private _dateStyles As New List(Of Boolean)
#End Region

        Private Sub New(ByVal archive As ZipArchive)
            _archive = archive
        End Sub

        ''' <summary>
        ''' The worksheets of the workbook, in workbook order: each with its name and its rows.
        ''' </summary>
        Friend Shared Function ReadSheets(ByVal filePath As String) As List(Of KeyValuePair(Of String, List(Of List(Of String))))
            Using file As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read),
                  archive As New ZipArchive(file, ZipArchiveMode.Read)
                Return New XlsxReader(archive).ReadWorkbook()
            End Using
        End Function

        Private Function ReadWorkbook() As List(Of KeyValuePair(Of String, List(Of List(Of String))))
            Dim workbookPath As String = "xl/workbook.xml"
            Dim packageRels As XDocument = LoadPart("_rels/.rels")
            If packageRels IsNot Nothing Then
                Dim officeDocument As XElement = packageRels.Root.Elements(PackageRelations + "Relationship").FirstOrDefault(Function(r) CStr(r.Attribute("Type")) = OfficeDocumentType)
                If officeDocument IsNot Nothing Then workbookPath = ResolveTarget(String.Empty, CStr(officeDocument.Attribute("Target")))
            End If
            Dim workbook As XDocument = LoadPart(workbookPath)
            If workbook Is Nothing Then Throw New InvalidDataException("'" & workbookPath & "' is missing: the file is not an Excel workbook.")
            Dim workbookFolder As String = If(workbookPath.Contains("/"), workbookPath.Substring(0, workbookPath.LastIndexOf("/"c) + 1), String.Empty)
            Dim workbookName As String = workbookPath.Substring(workbookFolder.Length)

            Dim targets As New Dictionary(Of String, String)
            Dim sharedStringsPath As String = workbookFolder & "sharedStrings.xml"
            Dim stylesPath As String = workbookFolder & "styles.xml"
            Dim workbookRels As XDocument = LoadPart(workbookFolder & "_rels/" & workbookName & ".rels")
            If workbookRels IsNot Nothing Then
                For Each relation As XElement In workbookRels.Root.Elements(PackageRelations + "Relationship")
                    Dim target As String = ResolveTarget(workbookFolder, CStr(relation.Attribute("Target")))
                    targets(CStr(relation.Attribute("Id"))) = target
                    If CStr(relation.Attribute("Type")).EndsWith("/sharedStrings") Then sharedStringsPath = target
                    If CStr(relation.Attribute("Type")).EndsWith("/styles") Then stylesPath = target
                Next
            End If
            ReadSharedStrings(LoadPart(sharedStringsPath))
            ReadDateStyles(LoadPart(stylesPath))

            Dim sheets As New List(Of KeyValuePair(Of String, List(Of List(Of String))))
            For Each sheet As XElement In workbook.Root.Elements(Main + "sheets").Elements(Main + "sheet")
                Dim target As String = Nothing
                If Not targets.TryGetValue(CStr(sheet.Attribute(DocumentRelations + "id")), target) Then Continue For
                Dim worksheet As XDocument = LoadPart(target)
                If worksheet Is Nothing Then Continue For
                sheets.Add(New KeyValuePair(Of String, List(Of List(Of String)))(CStr(sheet.Attribute("name")), ReadRows(worksheet)))
            Next
            Return sheets
        End Function

#Region "Parts"
        Private Function LoadPart(ByVal partPath As String) As XDocument
            Dim entry As ZipArchiveEntry = _archive.GetEntry(partPath)
            If entry Is Nothing Then Return Nothing
            Using stream As Stream = entry.Open()
                Return XDocument.Load(stream)
            End Using
        End Function

        ''' <summary>
        ''' A relationship target as a path in the zip: "/xl/x.xml" from the root, "x.xml" and
        ''' "../x.xml" from the folder of the part that names it.
        ''' </summary>
        Private Shared Function ResolveTarget(ByVal folder As String, ByVal target As String) As String
            If target.StartsWith("/") Then Return target.TrimStart("/"c)
            Dim parts As New List(Of String)(folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries))
            For Each part As String In target.Split("/"c)
                If part = ".." Then
                    If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
                ElseIf part <> "." AndAlso part.Length > 0 Then
                    parts.Add(part)
                End If
            Next
            Return String.Join("/", parts)
        End Function

        ''' <summary>
        ''' The text of each shared string, rich-text runs joined, phonetic guides left out.
        ''' </summary>
        Private Sub ReadSharedStrings(ByVal document As XDocument)
            If document Is Nothing Then Return
            For Each item As XElement In document.Root.Elements(Main + "si")
                _sharedStrings.Add(ElementText(item))
            Next
        End Sub

        ''' <summary>
        ''' For each cell style (cellXfs), whether its number format shows a date or time.
        ''' </summary>
        Private Sub ReadDateStyles(ByVal document As XDocument)
            If document Is Nothing Then Return
            Dim customDateFormats As New HashSet(Of Integer)
            Dim numberFormats As XElement = document.Root.Element(Main + "numFmts")
            If numberFormats IsNot Nothing Then
                For Each format As XElement In numberFormats.Elements(Main + "numFmt")
                    If IsDateFormatCode(CStr(format.Attribute("formatCode"))) Then customDateFormats.Add(CInt(format.Attribute("numFmtId")))
                Next
            End If
            Dim cellFormats As XElement = document.Root.Element(Main + "cellXfs")
            If cellFormats Is Nothing Then Return
            For Each format As XElement In cellFormats.Elements(Main + "xf")
                Dim formatId As Integer = If(format.Attribute("numFmtId") Is Nothing, 0, CInt(format.Attribute("numFmtId")))
                _dateStyles.Add(BuiltInDateFormats.Contains(formatId) OrElse customDateFormats.Contains(formatId))
            Next
        End Sub

        ''' <summary>
        ''' A format code shows a date when, outside quoted text, escapes and [colour] or [$-locale]
        ''' sections, it uses d, m, y, h or s (so "0.00" and "#,##0 \"m\"" do not).
        ''' </summary>
        Private Shared Function IsDateFormatCode(ByVal code As String) As Boolean
            If String.IsNullOrEmpty(code) Then Return False
            Dim bare As String = Regex.Replace(code, """[^""]*""|\\.|\[[^\]]*\]", String.Empty)
            Return Regex.IsMatch(bare, "[dmyhs]", RegexOptions.IgnoreCase)
        End Function
#End Region

#Region "Cells"
        Private Function ReadRows(ByVal worksheet As XDocument) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim sheetData As XElement = worksheet.Root.Element(Main + "sheetData")
            If sheetData Is Nothing Then Return rows
            For Each row As XElement In sheetData.Elements(Main + "row")
                Dim values As New List(Of String)
                For Each cell As XElement In row.Elements(Main + "c")
                    Dim reference As String = CStr(cell.Attribute("r"))
                    Dim column As Integer = If(reference Is Nothing, values.Count, ColumnIndex(reference))
                    While values.Count < column
                        values.Add(String.Empty)
                    End While
                    Dim text As String = CellText(cell)
                    If column < values.Count Then values(column) = text Else values.Add(text)
                Next
                If values.Exists(Function(v) v.Length > 0) Then rows.Add(values)
            Next
            Return rows
        End Function

        ''' <summary>
        ''' The zero-based column of a cell reference: "A7" is 0, "AB12" is 27.
        ''' </summary>
        Private Shared Function ColumnIndex(ByVal reference As String) As Integer
            Dim index As Integer = 0
            For Each letter As Char In reference
                If Not Char.IsLetter(letter) Then Exit For
                index = index * 26 + (AscW(Char.ToUpperInvariant(letter)) - AscW("A"c) + 1)
            Next
            Return index - 1
        End Function

        Private Function CellText(ByVal cell As XElement) As String
            Dim value As String = CStr(cell.Element(Main + "v"))
            Select Case CStr(cell.Attribute("t"))
                Case "s"
                    Return If(value Is Nothing, String.Empty, _sharedStrings(Integer.Parse(value, CultureInfo.InvariantCulture)))
                Case "inlineStr"
                    Dim inline As XElement = cell.Element(Main + "is")
                    Return If(inline Is Nothing, String.Empty, ElementText(inline))
                Case "b"
                    Return If(value = "1", "TRUE", "FALSE")
                Case "str", "e", "d"
                    Return If(value, String.Empty)
            End Select
            If String.IsNullOrEmpty(value) Then Return String.Empty
            Dim number As Double = Double.Parse(value, NumberStyles.Float, CultureInfo.InvariantCulture)
            Dim style As Integer = If(cell.Attribute("s") Is Nothing, 0, CInt(cell.Attribute("s")))
            If style < _dateStyles.Count AndAlso _dateStyles(style) Then
                Dim moment As Date = Date.FromOADate(number)
                Return moment.ToString(If(moment.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
            End If
            ' Whole numbers keep every digit (phone numbers, ids); others are written in the
            ' current culture, as the panel converts text to numbers.
            If Regex.IsMatch(value, "^-?\d+$") Then Return value
            Return number.ToString(CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The text of a string item: its own t, or its runs' t elements, without phonetic runs.
        ''' </summary>
        Private Shared Function ElementText(ByVal item As XElement) As String
            Return String.Concat(item.Descendants(Main + "t").Where(Function(t) t.Ancestors(Main + "rPh").FirstOrDefault() Is Nothing).Select(Function(t) t.Value))
        End Function
#End Region

    End Class

End Namespace
