' Serves as a base page class that derived pages use for culture formats, grid paging, file
' downloads, script registration and role checks. Paging state lives in ViewState under
' "PageIndex", "PageCount" and "RowsCount", while the page size is read and written through
' Helper. GridPagerCommand turns a pager command into a new PageIndex and applies it to the
' GridView. SetPagerButtonStates then reads the same state to fill the pager labels and to enable
' or disable its buttons. Setting TotalRecords recomputes TotalPages from GridPageSize, so the
' size must be set first. Downloads put the file URL in Session("fileUrl") and open
' DownloadHandler.ashx through a registered script, chosen by whether the request is a partial
' postback.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects


Public Class CommonPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' provide the control over the each page for handling the grid paging tool
    ''' </summary>
    ''' 
#Region "---------------------------- Language Section ----------------------------"
    ''' <summary>
    ''' Follows the current thread culture, so it changes with the culture set for the request;
    ''' under en-US it is "M/d/yyyy".
    ''' </summary>
    Public ReadOnly Property LocalizedDateformat As String
        Get
            Return System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
        End Get
    End Property


    ''' <summary>
    ''' Joins the short date and long time patterns with one space; under en-US this gives "M/d/yyyy
    ''' h:mm:ss tt".
    ''' </summary>
    Public ReadOnly Property LocalizedDateTimeformat As String
        Get
            Return System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern
        End Get
    End Property

    Public Function CurrentPageLanguage() As String
        ' Session("Locale") is a pipe-separated string and the language is its third field; for
        ' "a|b|c" this returns "c". A missing session value or fewer than three fields throws.
        Return Session("Locale").ToString.Split("|")(2).Trim
    End Function

    Public Function CurrentPageCulture() As String
        ' Culture is the second field of the same session string; for "a|b|c" this returns "b".
        Return Session("Locale").ToString.Split("|")(1).Trim
    End Function
#End Region


#Region "---------------------------- Pager and Sort Section ----------------------------"

    ''' <summary>
    ''' Handles a pager template inside the grid's bottom pager row. It starts from the grid's
    ''' current index, changes it according to the command argument and writes the result to both
    ''' PageIndex and GV.PageIndex. An unknown argument leaves the page unchanged. The result is not
    ''' clamped, so the value reached must already lie within 0 to TotalPages - 1.
    ''' </summary>
    Protected Overridable Sub GridPagerCommand(ByRef GV As GridView, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs)
        Dim TxBx_No1 As TextBox = CType(GV.BottomPagerRow.FindControl("TxBx_No1"), TextBox)
        Dim lb_First As LinkButton = CType(GV.BottomPagerRow.FindControl("lb_First"), LinkButton)
        Dim lb_Previous As LinkButton = CType(GV.BottomPagerRow.FindControl("lb_Previous"), LinkButton)
        Dim lb_Next As LinkButton = CType(GV.BottomPagerRow.FindControl("lb_Next"), LinkButton)
        Dim lb_Last As LinkButton = CType(GV.BottomPagerRow.FindControl("lb_Last"), LinkButton)
        Dim TxBx_RecordsPerPage As TextBox = CType(GV.BottomPagerRow.FindControl("TxBx_RecordsPerPage"), TextBox)

        'setting current cell values
        PageIndex = GV.PageIndex
        If e.CommandArgument = "First" Then
            PageIndex = 0 'first button click
        ElseIf e.CommandArgument = "Prev" Then
            PageIndex = PageIndex - 1 'prev button click
        ElseIf e.CommandArgument = "1" Then
            ' The page box shows a one-based number, so "3" becomes index 2; text that is not
            ' numeric makes CInt throw.
            PageIndex = CInt(TxBx_No1.Text) - 1
        ElseIf e.CommandArgument = "Next" Then
            PageIndex = PageIndex + 1 'next button click
        ElseIf e.CommandArgument = "Last" Then
            ' TotalPages comes from ViewState and was last computed when TotalRecords was set.
            PageIndex = TotalPages - 1 ' Last button click
        ElseIf e.CommandArgument = "Change_RowsPerChange" Then

            ' Empty text or "0" falls back to 20 rows, so "" gives 20 and "50" gives 50; other
            ' non-numeric text makes Convert.ToInt32 throw.
            Dim CurrentPageSize As Integer = If(String.IsNullOrEmpty(TxBx_RecordsPerPage.Text) Or TxBx_RecordsPerPage.Text = "0", 20, Convert.ToInt32(TxBx_RecordsPerPage.Text))
            ' The old index may lie beyond the new page count, so paging restarts at the first
            ' page. TotalPages is not recomputed here, only when TotalRecords is next set.
            GridPageSize = CurrentPageSize
            PageIndex = 0 'first button click
            GV.PageSize = CurrentPageSize
        End If

        'to reflect the changes
        GV.PageIndex = PageIndex
    End Sub

    ''' <summary>
    ''' Works like the grid-row overload but finds the pager controls inside a separate user
    ''' control, and it also accepts "GoTo".
    ''' </summary>
    Public Overridable Sub GridPagerCommand(ByRef GV As GridView, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs, ByVal Pager As UserControl)
        Dim TxBx_No1 As TextBox = CType(Pager.FindControl("TxBx_No1"), TextBox)
        Dim lb_First As LinkButton = CType(Pager.FindControl("lb_First"), LinkButton)
        Dim lb_Previous As LinkButton = CType(Pager.FindControl("lb_Previous"), LinkButton)
        Dim lb_Next As LinkButton = CType(Pager.FindControl("lb_Next"), LinkButton)
        Dim lb_Last As LinkButton = CType(Pager.FindControl("lb_Last"), LinkButton)
        Dim TxBx_RecordsPerPage As TextBox = CType(Pager.FindControl("TxBx_RecordsPerPage"), TextBox)
        Dim HF_TxBxGoTo As HiddenField = CType(Pager.FindControl("HF_TxBxGoTo"), HiddenField)

        'setting current cell values
        PageIndex = GV.PageIndex
        If e.CommandArgument = "First" Then
            PageIndex = 0 'first button click
        ElseIf e.CommandArgument = "Prev" Then
            PageIndex = PageIndex - 1 'prev button click
        ElseIf e.CommandArgument = "1" Then
            PageIndex = CInt(TxBx_No1.Text) - 1
        ElseIf e.CommandArgument = "Next" Then
            PageIndex = PageIndex + 1 'next button click
        ElseIf e.CommandArgument = "Last" Then
            PageIndex = TotalPages - 1 ' Last button click
        ElseIf e.CommandArgument = "Change_RowsPerChange" Then
            GridPageSize = If(String.IsNullOrEmpty(TxBx_RecordsPerPage.Text) Or TxBx_RecordsPerPage.Text = "0", 20, Convert.ToInt32(TxBx_RecordsPerPage.Text))
            PageIndex = 0
            ' The page size is read back through GridPageSize, so the value just stored by Helper
            ' is the one the grid uses.
            GV.PageSize = GridPageSize
        ElseIf e.CommandArgument = "GoTo" Then
            ' CDbl runs before CInt so decimal text is accepted, and CInt rounds half to even; "3"
            ' gives 2, and "2.5" gives 1.5, which rounds to 2.
            PageIndex = CInt(CDbl(TxBx_No1.Text) - 1)
            ' Holds the zero-based index here; SetPagerButtonStates writes a one-based number into
            ' the same field.
            HF_TxBxGoTo.Value = PageIndex

        End If

        'to reflect the changes
        GV.PageIndex = PageIndex
    End Sub

    ''' <summary>
    ''' Call this after TotalRecords and PageIndex reflect the current data. It copies the paging
    ''' state into locals, fills the row range and totals literals, sets the Enabled state of the
    ''' four navigation buttons, and assigns CSS classes to their list items.
    ''' </summary>
    Public Overridable Sub SetPagerButtonStates(ByVal Pager As Control)
        Dim GridPageSize As Integer = Me.GridPageSize
        Dim PageIndex As Integer = Me.PageIndex
        Dim TotalRows As Integer = Me.TotalRecords
        Dim TotalPages As Decimal = Me.TotalPages


        Dim TxBx_No1 As TextBox = CType(Pager.FindControl("TxBx_No1"), TextBox)

        Dim lb_First As LinkButton = CType(Pager.FindControl("lb_First"), LinkButton)
        Dim lb_Previous As LinkButton = CType(Pager.FindControl("lb_Previous"), LinkButton)
        Dim lb_Next As LinkButton = CType(Pager.FindControl("lb_Next"), LinkButton)
        Dim lb_Last As LinkButton = CType(Pager.FindControl("lb_Last"), LinkButton)

        Dim LI_First As HtmlGenericControl = CType(Pager.FindControl("LI_First"), HtmlGenericControl)
        Dim LI_Previous As HtmlGenericControl = CType(Pager.FindControl("LI_Previous"), HtmlGenericControl)
        Dim LI_Page1 As HtmlGenericControl = CType(Pager.FindControl("LI_Page1"), HtmlGenericControl)
        Dim LI_Page2 As HtmlGenericControl = CType(Pager.FindControl("LI_Page2"), HtmlGenericControl)
        Dim LI_Page3 As HtmlGenericControl = CType(Pager.FindControl("LI_Page3"), HtmlGenericControl)
        Dim LI_Next As HtmlGenericControl = CType(Pager.FindControl("LI_Next"), HtmlGenericControl)
        Dim LI_Last As HtmlGenericControl = CType(Pager.FindControl("LI_Last"), HtmlGenericControl)

        Dim UL_PagerNo As HtmlGenericControl = CType(Pager.FindControl("UL_PagerNo"), HtmlGenericControl)


        Dim lbl_FirstPageRow As Literal = CType(Pager.FindControl("lbl_FirstPageRow"), Literal)
        Dim lbl_LastpageRow As Literal = CType(Pager.FindControl("lbl_LastpageRow"), Literal)
        Dim lbl_TotalRows As Literal = CType(Pager.FindControl("lbl_TotalRows"), Literal)
        Dim lbl_TotalPages As Literal = CType(Pager.FindControl("lbl_TotalPages"), Literal)
        Dim HF_TotalPages As HiddenField = CType(Pager.FindControl("HF_TotalPages"), HiddenField)
        Dim TxBx_RecordsPerPage As TextBox = CType(Pager.FindControl("TxBx_RecordsPerPage"), TextBox)
        Dim HF_TxBxGoTo As HiddenField = CType(Pager.FindControl("HF_TxBxGoTo"), HiddenField)


        lbl_TotalRows.Text = TotalRows.ToString
        ' For index 2 with 20 rows per page, the first row is 41 and the last is 60; on the final
        ' page the last row is replaced by the total.
        lbl_FirstPageRow.Text = (PageIndex * GridPageSize) + 1
        lbl_LastpageRow.Text = ((PageIndex + 1) * GridPageSize)
        lbl_TotalPages.Text = TotalPages
        HF_TotalPages.Value = TotalPages

        'hiding the pages, pipes and first page button
        Dim ShowPager As Boolean = True
        UL_PagerNo.Visible = True
        Dim ShowPage1 As Boolean = True
        Dim ShowPage2 As Boolean = True

        ' When every row fits on one page, all navigation is disabled and the page-number list is
        ' hidden. ShowPager becomes false, so the "disabled" classes below are not applied.
        If TotalRows <= GridPageSize Then
            lb_First.Enabled = False
            lb_Previous.Enabled = False
            lb_Next.Enabled = False
            lb_Last.Enabled = False
            UL_PagerNo.Visible = False
            ShowPager = False
        ElseIf TotalRows <= 2 * GridPageSize Then
            ShowPage2 = False
        End If

        'first page
        If PageIndex = 0 Then
            lb_First.Enabled = False
            lb_Previous.Enabled = False
        End If

        'last page
        If PageIndex = TotalPages - 1 Then
            ' The last page can be partial; with 45 rows at 20 per page, index 2 would show 60, so
            ' the total of 45 is shown instead.
            lbl_LastpageRow.Text = lbl_TotalRows.Text

            If ShowPage2 Then
            End If

            lb_Next.Enabled = False
            lb_Last.Enabled = False
        End If

        'Setting the PageNo for the first page
        If PageIndex + 1 <> CDbl(TxBx_No1.Text) Then
            TxBx_No1.Text = PageIndex + 1
            HF_TxBxGoTo.Value = PageIndex + 1
        End If

        'Last page number setting
        If (PageIndex + 1) * GridPageSize >= TotalRows Then
            lb_Last.Enabled = False
            lb_Next.Enabled = False
        End If

        'Number of records
        TxBx_RecordsPerPage.Text = GridPageSize

        'for setting the class of the first and pre,next and last
        LI_First.Attributes.Add("class", "waves-effect")
        LI_Previous.Attributes.Add("class", "waves-effect")
        LI_Page1.Attributes.Add("class", "waves-effect")
        LI_Page2.Attributes.Add("class", "waves-effect")
        LI_Page3.Attributes.Add("class", "waves-effect")
        LI_Next.Attributes.Add("class", "waves-effect")
        LI_Last.Attributes.Add("class", "waves-effect")


        ' Adding "class" again replaces "waves-effect", so the item of a disabled button carries
        ' only "disabled". These checks are skipped when ShowPager is false, so a single-page grid
        ' keeps "waves-effect" on every item.
        If ShowPager And Not lb_First.Enabled Then
            LI_First.Attributes.Add("class", "disabled")
        End If

        If ShowPager And Not lb_Previous.Enabled Then
            LI_Previous.Attributes.Add("class", "disabled")
        End If

        If ShowPager And Not lb_Next.Enabled Then
            LI_Next.Attributes.Add("class", "disabled")
        End If

        If ShowPager And Not lb_Last.Enabled Then
            LI_Last.Attributes.Add("class", "disabled")
        End If

    End Sub

    Public Overridable Property SortDirection() As String
        Get
            ' Kept in ViewState, so it survives postbacks of the same page only and is Nothing
            ' until first set.
            Return ViewState("SortDirection")
        End Get
        Set(ByVal value As String)
            ViewState("SortDirection") = value
        End Set
    End Property

    Public Overridable Property SortExpression() As String
        Get
            Return ViewState("SortExpression")
        End Get
        Set(ByVal value As String)
            ViewState("SortExpression") = value
        End Set
    End Property

    Public Overridable Property GridPageSize() As Integer
        Get
            ' Unlike the other paging values, this does not live in ViewState; how long it lasts
            ' is decided by Helper.
            Return Helper.GetGridPageSize()
        End Get
        Set(ByVal value As Integer)
            Helper.SetGridPageSize(value)
        End Set
    End Property

    Public Overridable Property PageIndex() As Integer
        Get
            ' The first read stores 0, so a fresh page starts on the first page.
            If ViewState("PageIndex") Is Nothing Then
                ViewState("PageIndex") = 0
            End If
            Return CInt(ViewState("PageIndex"))
        End Get
        Set(ByVal value As Integer)
            ViewState("PageIndex") = value
        End Set
    End Property

    Public Overridable Property TotalPages() As Integer
        Get
            ' Stored under "PageCount"; before any TotalRecords assignment the Nothing value
            ' converts to 0.
            Return ViewState("PageCount")
        End Get
        Set(ByVal value As Integer)
            ViewState("PageCount") = value
        End Set
    End Property

    Private Function GetPageSize() As Integer 'PerPage value against Pager
        Return GridPageSize
    End Function
    Protected Overridable Sub SetPageSize(ByVal PageSize As String) 'Set Current page size against Pager
        ' The string is converted to Integer implicitly, so non-numeric text throws.
        GridPageSize = PageSize
    End Sub


    Public Overridable Property TotalRecords() As Integer
        Get
            If ViewState("RowsCount") Is Nothing Then
                ViewState("RowsCount") = 0
            End If
            Return CInt(ViewState("RowsCount"))
        End Get
        Set(ByVal value As Integer)
            ViewState("RowsCount") = value
            ' Rounds the page count up; 45 rows at 20 per page gives 2.25, which becomes 3, and 0
            ' rows gives 0 pages. A page size of 0 turns the division into infinity, which
            ' Convert.ToDecimal rejects by throwing.
            TotalPages = Convert.ToInt32(Math.Ceiling(Convert.ToDecimal(value / GridPageSize)))
        End Set
    End Property

    Public Overridable ReadOnly Property IsAjaxRequest() As Boolean
        Get
            ' ASP.NET AJAX sends the header "X-MicrosoftAjax: Delta=true" on UpdatePanel partial
            ' postbacks, and the comparison ignores case.
            Return IIf(Request.Headers("X-MicrosoftAjax") IsNot Nothing AndAlso Request.Headers("X-MicrosoftAjax").Equals("Delta=true", StringComparison.OrdinalIgnoreCase), True, False)
        End Get
    End Property



#End Region

#Region "---------------------------- File and Url Section ----------------------------"

    Public Function MapUrl(ByVal FilePath As String) As String
        ' Everything is lowercased, the site's physical root is stripped and backslashes become
        ' slashes. If the root maps to c:\site\, then "C:\Site\Files\A.pdf" becomes
        ' "~/files/a.pdf".
        Dim _basePath As String = Server.MapPath("/").ToLower
        Return "~" & Me.ResolveUrl(String.Format("/{0}", FilePath.ToLower.Replace(_basePath, "").Replace("\", "/")))
    End Function

    Public Sub TransmitFileToClient(ByVal FileUrl As String)
        ' A blank URL does nothing, and a Nothing URL throws on Trim.
        If Not String.IsNullOrEmpty(FileUrl.Trim) Then
            Dim _filePath As String = FileUrl
            Dim _filepathTest As Boolean = False
            Try
                ' For http and https URLs, only the path part is mapped, so the file must belong
                ' to this site. If mapping throws, the flag stays false; conversion and zipping
                ' are skipped, but the URL is still handed on for download.
                If FileUrl.StartsWith("http://", System.StringComparison.OrdinalIgnoreCase) Then
                    _filePath = Me.Server.MapPath(New Uri(FileUrl).AbsolutePath)
                ElseIf FileUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                    _filePath = Me.Server.MapPath(New Uri(FileUrl).AbsolutePath)
                Else
                    _filePath = Me.Server.MapPath(FileUrl)
                End If
                _filepathTest = True
            Catch ex As Exception
                _filepathTest = False
            End Try

            If _filepathTest AndAlso (FileUrl.Trim().ToLower().EndsWith(".xls") OrElse FileUrl.Trim().ToLower().EndsWith(".xlsx")) Then

                Dim _fileExtension As String = System.IO.Path.GetExtension(FileUrl)
                Dim _exportFileAs As Integer = RendaVik.TalriRel.DBCore.SystemSettings.GetCompanyExportFileAs("1")
                ' Conversion through SaveExcelFile happens only when the extension matches the
                ' export format in the settings. The converted file is then served from Cache\Temp
                ' under the returned name, and both the path and the URL are redirected there.
                If (_exportFileAs = RendaVik.TalriRel.DBCore.ExportCallsTo.Excel07 AndAlso _fileExtension.Equals(".xlsx")) OrElse (_exportFileAs = RendaVik.TalriRel.DBCore.ExportCallsTo.Excel2003 AndAlso _fileExtension.Equals(".xls")) Then
                    Dim _fs As String = RendaVik.TalriRel.DBCore.Common.SaveExcelFile(_filePath, System.IO.Path.GetFileNameWithoutExtension(FileUrl))
                    _filePath = RendaVik.TalriRel.Utility.Utility.GetBaseFolderPath & "Cache\Temp\" & _fs
                    FileUrl = "~/Cache/Temp/" & _fs

                End If
            End If
            ' Files larger than 5242880 bytes that are not already zips are zipped beside the
            ' original, which is then deleted. The zip name drops spaces and the extension, so "My
            ' Report.xlsx" becomes "MyReport.zip", and the URL is rewritten to match.
            If _filepathTest And Not _filePath.ToLower.EndsWith(".zip") Then
                Dim _fp As New IO.FileInfo(_filePath)
                If _fp.Length > 5242880 Then
                    Dim _fs As New List(Of String)
                    _fs.Add(_filePath)
                    RendaVik.TalriRel.Utility.Utility.CreateZipFile(_fs.ToArray, _fp.Directory.FullName.TrimEnd("\") & "\" & _fp.Name.Replace(" ", "").Replace(_fp.Extension, ""))
                    IO.File.Delete(_filePath)
                    FileUrl = FileUrl.Replace(_fp.Name, _fp.Name.Replace(" ", "").Replace(_fp.Extension, "") & ".zip")
                End If
            End If

            'should be called indepent of the IsAjaxRequest or not
            Session("fileUrl") = Nothing

            ' Partial postbacks go through the overridable UpdatePanel path. Full postbacks store
            ' the URL in session before registering a startup script that opens
            ' DownloadHandler.ashx in a new window.
            If IsAjaxRequest Then
                Me.TransmitFileToClientFromUpdatePanel(FileUrl)
            Else
                Session("fileUrl") = FileUrl
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "downloader", "window.open('" & Me.ResolveClientUrl("~/DownloadHandler.ashx") & "');", True)
            End If
        End If
    End Sub

    Protected Overridable Sub TransmitFileToClientFromUpdatePanel(ByVal FileUrl As String)
        If Not String.IsNullOrEmpty(FileUrl.Trim) Then
            Session("fileUrl") = FileUrl
            ' ScriptManager registration is needed here because a partial postback response only
            ' carries scripts registered through it.
            ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType, "TransmitFile", "window.open('" & Me.ResolveClientUrl("~/DownloadHandler.ashx") & "');", True)
        End If
    End Sub

    ''' <summary>
    ''' Page.RegisterClientScriptBlock takes complete markup, so the script tag is added here when
    ''' asked; ScriptManager adds the tag itself from addScriptTag.
    ''' </summary>
    Public Overridable Sub RegisterCustomScriptAtFormStart(ByVal Script As String, ByVal ScriptKey As String, ByVal addScriptTag As Boolean)
        If IsAjaxRequest Then
            ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType, ScriptKey, Script, addScriptTag)
        Else
            'support common functions
            If addScriptTag Then
                Script = String.Format("<script type='text/javascript' language='javascript'>{0}</script>", Script)
            End If

            Me.RegisterClientScriptBlock(ScriptKey, Script)
        End If
    End Sub

    ''' <summary>
    ''' Behaves like RegisterCustomScriptAtFormStart, but the script is rendered at the end of the
    ''' form, after the elements it may reference.
    ''' </summary>
    Public Overridable Sub RegisterCustomScriptBeforeFormEnd(ByVal Script As String, ByVal ScriptKey As String, ByVal addScriptTag As Boolean)
        If IsAjaxRequest Then
            ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType, ScriptKey, Script, addScriptTag)
        Else
            'support common functions
            If addScriptTag Then
                Script = String.Format("<script type='text/javascript' language='javascript'>{0}</script>", Script)
            End If
            Me.RegisterStartupScript(ScriptKey, Script)
        End If
    End Sub

#End Region

    Public ReadOnly Property IsLoggedInAsCustomer() As Boolean
        Get
            Return Helper.IsLoggedInAsCustomer()

        End Get
    End Property

    Public ReadOnly Property HasReadOnlyRole() As Boolean
        Get
            Return Helper.HasReadOnlyRole()
        End Get
    End Property

    Public ReadOnly Property IsLoggedInAsReseller() As Boolean
        Get
            Return Helper.IsLoggedInAsReseller()
        End Get
    End Property
    Public ReadOnly Property IsLoggedInAsProvider() As Boolean
        Get
            Return Helper.IsLoggedInAsProvider()
        End Get
    End Property
    Public ReadOnly Property LoggedInEmail() As String
        Get
            ' The session value is decrypted and split on pipes, and its second field is returned.
            ' A missing session value or a single-field result throws.
            Dim _AuditAccount = RendaVik.TalriRel.Utility.Utility.Decrypt(Session("AuditAccount").ToString()).Split("|")(1)
            Return _AuditAccount
        End Get
    End Property
    Public ReadOnly Property IsLoggedInAsCustomerContact() As Boolean
        Get
            Return Helper.IsLoggedInAsCustomerContact
        End Get
    End Property
    Public ReadOnly Property IsCommissionReseller() As Boolean
        Get
            ' Company "1" never counts as a commission reseller.
            If (Session("CompanyId") = "1") Then
                Return False
            Else
                ' The first call looks up ResellerType and caches it in session; errors are
                ' swallowed and the Finally block closes the reader. If the lookup fails, the
                ' value stays unset and the result below is False.
                If (Session("ResellerType") = Nothing) Then
                    Dim _dr As SqlClient.SqlDataReader
                    Try
                        _dr = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
                        _dr.Read()
                        Session("ResellerType") = _dr("ResellerType")
                        _dr.Close()
                    Catch
                    Finally
                        If _dr IsNot Nothing AndAlso Not _dr.IsClosed Then
                            _dr.Close()
                        End If
                    End Try
                End If
                If Session("ResellerType") Is Nothing Then
                    Return False
                End If
                ' The stored flag is inverted, so a ResellerType of False yields True.
                Return Not Session("ResellerType")
            End If
        End Get
    End Property

    Public ReadOnly Property IsSubReseller() As Boolean
        Get
            Return Helper.IsSubReseller()

        End Get
    End Property
    Public ReadOnly Property SubResellerID() As String
        Get
            ' Sub-resellers get their EmployeeId from session, and everyone else gets "0".
            If IsSubReseller() Then
                Return Session("EmployeeId").ToString()
            Else
                Return "0"
            End If
        End Get

    End Property

#Region "screen postion set to Element postion"
    Public Sub ScrollToElement(ElementId As String)
        ' Scrolls so the element's top sits 90 pixels below the window top, animating over 100 ms,
        ' and does nothing if the element is not found. The key includes the id, so each element
        ' registers once per request. ElementId must work inside a jQuery "#" selector.
        RegisterCustomScriptBeforeFormEnd("$(document).ready(function () { setTimeout(function(){ if ($('#" & ElementId & "').offset() !== undefined) $('html,body').animate({ scrollTop: $('#" & ElementId & "').offset().top - 90 }, 100);});},200);", "Scrollto" & ElementId, True)
    End Sub
#End Region

    ''' <summary>
    ''' Returns name of post back control  for EVENTTARGET i.e. control which has caused a postback.
    ''' </summary>
    Protected Function GetPostbackControlName() As String
        ' postEventSourceID is Page's name for the "__EVENTTARGET" form field, which is filled by
        ' script-driven postbacks; ordinary submit buttons leave it empty.
        Return Me.Request.Params(CommonPage.postEventSourceID)
    End Function

    ''' <summary>
    ''' Returns post back control which has caused a postback.
    ''' </summary>
    ''' <returns>Control or null</returns>
    Protected Function GetPostbackControl() As Control
        Dim _ctrl As Control = Nothing
        Dim controlName As String = Me.GetPostbackControlName()

        ' With no posted name, this returns Nothing and no search is made.
        If (Not String.IsNullOrEmpty(controlName)) Then
            _ctrl = Me.Page.FindControl(controlName)
        End If

        Return _ctrl
    End Function

    Protected Overrides Sub OnPreRenderComplete(e As EventArgs)
        ' PreRenderComplete follows every control's PreRender, so Enabled changes made during
        ' PreRender are already in place when Helper handles the controls.
        MyBase.OnPreRenderComplete(e)
        Me.HandleDisabledWebControls()
    End Sub


    Protected Sub HandleDisabledWebControls()

        ' Only the page's direct child controls are passed; how deeper controls are treated
        ' depends on Helper.
        For Each ctrl As Control In Me.Controls
            Helper.HandleDisabledWebControls(ctrl)
        Next
    End Sub


End Class
