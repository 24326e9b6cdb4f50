Imports System.IO

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Company-wide helpers of the data layer: the panel's base address, copies of exported
    ''' workbooks and the custom theme style sheet.
    ''' </summary>
    Public Class Common

#Region "Base URL"

        ''' <summary>
        ''' The address of the control panel for a company, ending in "/": the company's CPURL, else
        ''' the provider's (company 1), else the address of the running application taken from the
        ''' current request.
        ''' </summary>
        Public Shared Function GetBaseURL(ByVal CompanyId As Object) As String
            Dim url As String = String.Empty
            Dim id As Integer = General.ToInt(CompanyId, 1)
            url = General.ToText(General.ExecuteScalar(Nothing,
                "SELECT CPURL FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", id))).Trim()
            If url.Length = 0 AndAlso id <> 1 Then
                url = General.ToText(General.ExecuteScalar(Nothing, "SELECT CPURL FROM HB_tblCompanies WHERE CompanyId = 1")).Trim()
            End If
            If url.Length = 0 Then url = GetApplicationURL()
            If Not url.EndsWith("/") Then url &= "/"
            Return url
        End Function

        ''' <summary>
        ''' scheme://host[:port]/application-path/ of the current request; empty outside a request.
        ''' </summary>
        Private Shared Function GetApplicationURL() As String
            Dim context As HttpContext = HttpContext.Current
            If context Is Nothing Then Return String.Empty
            Dim request As HttpRequest
            Try
                request = context.Request
            Catch ex As HttpException
                Return String.Empty
            End Try
            Dim appPath As String = If(request.ApplicationPath, "/")
            Return request.Url.GetLeftPart(UriPartial.Authority) & appPath.TrimEnd("/"c) & "/"
        End Function

#End Region

#Region "Exports"

        ''' <summary>
        ''' Saves a copy of an exported Excel workbook in the application's Cache/Temp folder under a
        ''' name of its own (BaseName, then the time of the copy, then the workbook's extension), so a
        ''' later export of the same list does not replace the file being downloaded. Returns the new
        ''' file's name. Throws when the workbook does not exist.
        ''' </summary>
        Public Shared Function SaveExcelFile(ByVal FilePath As String, ByVal BaseName As String) As String
            If String.IsNullOrWhiteSpace(FilePath) OrElse Not File.Exists(FilePath) Then
                Throw New FileNotFoundException("The exported workbook does not exist.", FilePath)
            End If
            Dim safeName As New Text.StringBuilder()
            For Each c As Char In If(BaseName, String.Empty).Trim()
                If Char.IsLetterOrDigit(c) OrElse c = "-"c OrElse c = "_"c Then safeName.Append(c)
            Next
            If safeName.Length = 0 Then safeName.Append("Export")
            Dim folder As String = Path.Combine(Utility.Utility.GetBaseFolderPath(), "Cache", "Temp")
            Directory.CreateDirectory(folder)
            Dim fileName As String = safeName.ToString() & "_" & Date.Now.ToString("yyyyMMddHHmmssfff", Globalization.CultureInfo.InvariantCulture) &
                Path.GetExtension(FilePath).ToLowerInvariant()
            File.Copy(FilePath, Path.Combine(folder, fileName), True)
            Return fileName
        End Function

#End Region

#Region "Custom themes"

        ''' <summary>
        ''' The style sheet that holds the companies' custom themes, under the application folder.
        ''' </summary>
        Public Shared Function GetCustomThemesFilePath() As String
            Dim root As String = HttpRuntime.AppDomainAppPath
            If String.IsNullOrEmpty(root) Then root = AppDomain.CurrentDomain.BaseDirectory
            Return Path.Combine(root, "css", "themes", "custom-themes.css")
        End Function

        ''' <summary>
        ''' Writes (or rewrites) the style rules of a custom skin theme in css/themes/custom-themes.css.
        ''' The rules apply under the CSS class named by SkinTheme (e.g. body.theme-ocean); the block of
        ''' an earlier call for the same theme is replaced, the other themes' blocks are kept.
        ''' </summary>
        Public Shared Sub CreateTheme(ByVal SkinTheme As Object, ByVal SkinColor As Object,
                                      ByVal FontColor As Object, ByVal SidebarAndBreadcrumbBackgroundColor As Object,
                                      ByVal WizardActiveLinkColor As Object, ByVal ButtonBackgroundColor As Object,
                                      ByVal NavPillsBackgroundColor As Object, ByVal BreadCrumbCustomSpanColor As Object,
                                      ByVal BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio As Object,
                                      ByVal BorderRightAndBorderBottomColorOfLabelBeforeCheckbox As Object,
                                      ByVal AnchorColorOfContentNotDisabled As Object, ByVal BackgroundColorOfTableStripedStoreHeader As Object,
                                      ByVal BorderBottomColorOfExpandableItem As Object, ByVal BackgroundCodorOfLabelCount As Object)

            Dim theme As String = CssName(SkinTheme)
            If theme.Length = 0 Then Throw New ArgumentException("A custom theme needs a name.", NameOf(SkinTheme))
            Dim s As String = "." & theme

            Dim css As New Text.StringBuilder()
            css.AppendLine("/* theme:" & theme & " start */")
            Rule(css, s & " .navbar, " & s & " .header, " & s & " .top-bar", "background-color", SkinColor)
            Rule(css, s & ", " & s & " .navbar, " & s & " .navbar a, " & s & " .header a", "color", FontColor)
            Rule(css, s & " .sidebar, " & s & " .breadcrumb", "background-color", SidebarAndBreadcrumbBackgroundColor)
            Rule(css, s & " .wizard .active a, " & s & " .wizard li.active", "color", WizardActiveLinkColor)
            Rule(css, s & " .btn-primary, " & s & " .btn-default", "background-color", ButtonBackgroundColor)
            Rule(css, s & " .btn-primary, " & s & " .btn-default", "border-color", ButtonBackgroundColor)
            Rule(css, s & " .nav-pills > li.active > a, " & s & " .nav-pills > li.active > a:hover", "background-color", NavPillsBackgroundColor)
            Rule(css, s & " .breadcrumb span.custom", "color", BreadCrumbCustomSpanColor)
            Rule(css, s & " input[type=checkbox] + label:after, " & s & " input[type=radio] + label:before, " & s & " input[type=radio] + label:after", "border-color", BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio)
            Rule(css, s & " input[type=checkbox] + label:before", "border-right-color", BorderRightAndBorderBottomColorOfLabelBeforeCheckbox)
            Rule(css, s & " input[type=checkbox] + label:before", "border-bottom-color", BorderRightAndBorderBottomColorOfLabelBeforeCheckbox)
            Rule(css, s & " .content a:not(.disabled)", "color", AnchorColorOfContentNotDisabled)
            Rule(css, s & " .table-striped.store-header thead, " & s & " .table-striped.store-header th", "background-color", BackgroundColorOfTableStripedStoreHeader)
            Rule(css, s & " .expandable-item", "border-bottom-color", BorderBottomColorOfExpandableItem)
            Rule(css, s & " .label-count", "background-color", BackgroundCodorOfLabelCount)
            css.AppendLine("/* theme:" & theme & " end */")

            Dim file As String = GetCustomThemesFilePath()
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            Dim existing As String = If(System.IO.File.Exists(file), System.IO.File.ReadAllText(file), String.Empty)
            Dim startMark As String = "/* theme:" & theme & " start */"
            Dim endMark As String = "/* theme:" & theme & " end */"
            Dim startAt As Integer = existing.IndexOf(startMark, StringComparison.Ordinal)
            If startAt >= 0 Then
                Dim endAt As Integer = existing.IndexOf(endMark, startAt, StringComparison.Ordinal)
                If endAt >= 0 Then
                    Dim after As Integer = endAt + endMark.Length
                    While after < existing.Length AndAlso (existing(after) = ControlChars.Cr OrElse existing(after) = ControlChars.Lf)
                        after += 1
                    End While
                    existing = existing.Remove(startAt, after - startAt)
                End If
            End If
            If existing.Length > 0 AndAlso Not existing.EndsWith(ControlChars.Lf) Then existing &= Environment.NewLine
            System.IO.File.WriteAllText(file, existing & css.ToString())
        End Sub

        ''' <summary>
        ''' A theme name made safe as a CSS class: letters, digits, "-" and "_".
        ''' </summary>
        Private Shared Function CssName(ByVal Value As Object) As String
            Dim valueText As String = General.ToText(Value).Trim()
            Dim sb As New Text.StringBuilder()
            For Each c As Char In valueText
                If Char.IsLetterOrDigit(c) OrElse c = "-"c OrElse c = "_"c Then sb.Append(c)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' A colour value made safe for a style sheet ("#1a2b3c", "rgb(1,2,3)", "red"); empty when the
        ''' value holds anything else.
        ''' </summary>
        Private Shared Function CssColor(ByVal Value As Object) As String
            Dim valueText As String = General.ToText(Value).Trim()
            If valueText.Length = 0 Then Return String.Empty
            For Each c As Char In valueText
                If Not (Char.IsLetterOrDigit(c) OrElse "#(),.% ".IndexOf(c) >= 0) Then Return String.Empty
            Next
            Return valueText
        End Function

        Private Shared Sub Rule(ByVal Css As Text.StringBuilder, ByVal Selector As String, ByVal Property_ As String, ByVal Value As Object)
            Dim color As String = CssColor(Value)
            If color.Length = 0 Then Return
            Css.AppendLine(Selector & " { " & Property_ & ": " & color & " !important; }")
        End Sub

#End Region

    End Class

End Namespace
