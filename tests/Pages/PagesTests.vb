' Calls TalriRelService and the panel's page helpers as a signed-in request would, and checks the
' results against the rows PagesFixture inserts. Each test first calls SignIn, which builds a
' fresh PanelRequest with the session values of a staff member or of customer 21. A test switches
' from staff to customer by calling SignIn again. Expected ids and counts follow from the
' fixture's rows, so a change there means rechecking the numbers here. xUnit builds the class
' fixture once for all tests of the class, so a row one test changes stays changed for the next.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.Utility
Imports Xunit

''' <summary>
''' The in-page JSON of the panel's pages (drop-downs, menu), the dashboard's
''' cards, the menus of the staff and customer panels, and the page plumbing (view state kept in the
''' database, audited control values, grid paging), through TalriRelService and the page classes as a
''' signed-in session calls them.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class PagesTests
    Implements IClassFixture(Of PagesFixture)

    Private ReadOnly _db As PagesFixture

    Public Sub New(db As PagesFixture)
        _db = db
    End Sub

    ''' <summary>A request of a signed-in member of staff (employee of company 1) or, for -1, of customer 21.</summary>
    Private Shared Function SignIn(Optional employeeId As String = "1", Optional page As String = "RCC/Dashboard.aspx") As PanelRequest
        Dim request As New PanelRequest(page)
        ' The id "-1" signs in as customer 21 in the customer panel; any other value signs in
        ' staff of company 1 with that employee id.
        Dim customer As Boolean = employeeId = "-1"
        request.Session("CompanyId") = "1"
        request.Session("EmployeeId") = employeeId
        request.Session("CustomerId") = If(customer, "21", "1")
        request.Session("IsContactOfCustomer") = "0"
        request.Session("Locale") = "1|en-us|en-us|.|,|0,000.00"
        ' The audit identity is an encrypted pipe-joined string: account kind, sign-in address and
        ' id, then the client address and a final field.
        request.Session("AuditAccount") = Utility.Encrypt(If(customer, "EndCustomer|ann@acme.test|21", "Admin|admin@talrirel.example|1") & "|127.0.0.1|1")
        ' Reloaded at every sign-in. ASwitchedOffModuleHidesItsMenuItems switches a module off in
        ' HB_tblModules and then signs in, relying on this reload to see the change.
        Helper.LoadModulesInfo()
        Return request
    End Function

    <Fact>
    Public Sub StaffAndCustomerGetTheirOwnMenu()
        SignIn()
        Dim staff = CStr(New TalriRelService().GetMenu("/RCC/Clients/ClientsList.aspx"))
        Assert.Contains("href='~/PCC/reseller/list.aspx'", staff)
        ' The argument is the current page. Its item is marked menuItemSelected even though the
        ' menu's href is the lower-cased path.
        Assert.Contains("menuItemSelected'><span class='itemContent'><span class=''><a class='menuLink hasLink' href='~/RCC/clients/clientslist.aspx'", staff)
        Assert.DoesNotContain("~/Client/", staff)

        SignIn("-1")
        Dim customer = CStr(New TalriRelService().GetMenu(""))
        Assert.Contains("href='~/Client/billinghistory.aspx'", customer)
        Assert.DoesNotContain("~/PCC/reseller", customer)
    End Sub

    <Fact>
    Public Sub ASwitchedOffModuleHidesItsMenuItems()
        _db.Execute("UPDATE HB_tblModules SET IsEnable = 0 WHERE ModuleId = 4")
        Try
            SignIn()
            Dim menu = CStr(New TalriRelService().GetMenu(""))
            Assert.DoesNotContain("vpsprovider", menu)
            Assert.Contains("ocsprovider", menu)
        Finally
            ' Sets every module on, not only module 4, so later tests on the shared fixture see a
            ' full menu even if an assertion above failed.
            _db.Execute("UPDATE HB_tblModules SET IsEnable = 1")
        End Try
        SignIn()
        Assert.Contains("vpsprovider", CStr(New TalriRelService().GetMenu("")))
    End Sub

    <Fact>
    Public Sub DropDownsListOwnersAndCustomersOfTheSession()
        SignIn()
        Dim owners = JObject.Parse(CStr(New TalriRelService().GetOwners()))
        Assert.True(CBool(owners("show")))
        Assert.Equal({"-1", "1", "2"}, owners("items").Select(Function(i) CStr(i("value"))))
        Assert.Equal("Beta Hosting [Bea Ta]", CStr(owners("items")(2)("text")))
        Dim customers = JArray.Parse(CStr(New TalriRelService().GetCustomers()))
        ' Customer 23 of reseller company 2 is listed for company 1's staff, while 20, company 2's
        ' own account, is not.
        Assert.Equal({"-1", "21", "22", "23"}, customers.Select(Function(i) CStr(i("value"))))
        Assert.Equal("Ann Acme - Acme - 21", CStr(customers(1)("text")))
        Dim types = JObject.Parse(CStr(New TalriRelService().GetProductTypes(True, True, True, True, True, "1", "0")))("items")
        Assert.DoesNotContain(types, Function(i) i("text").Type = JTokenType.Null)
        Assert.Equal("Hosted Exchange", CStr(types.Single(Function(i) CStr(i("value")) = "16")("text")))
        Dim productBased = JObject.Parse(CStr(New TalriRelService().FillOwnersWithoutComissionBasedResellers()))("items")
        Assert.Equal({"-1", "1", "2"}, productBased.Select(Function(i) CStr(i("value"))))
        _db.Execute("UPDATE HB_tblCustomers SET TimeZone = N'W. Europe Standard Time' WHERE CustomerId = 22")
        Dim zones = JObject.Parse(CStr(New TalriRelService().GetCustomerTimeZone(22)))
        Assert.Equal("W. Europe Standard Time", CStr(zones("initialValue")))
        Assert.Contains(zones("items"), Function(i) CStr(i("value")) = "W. Europe Standard Time" AndAlso CStr(i("text")).StartsWith("(UTC+01:00) Amsterdam"))
        Dim grid = JObject.Parse(CStr(New TalriRelService().GetClientGrid("1")))
        Assert.Equal(8, grid("schema")("columns").Count())

        SignIn("-1")
        owners = JObject.Parse(CStr(New TalriRelService().GetOwners()))
        ' In a customer session the owner drop-down is hidden and holds only the customer's
        ' company, 1, and the customer list holds only 21.
        Assert.False(CBool(owners("show")))
        Assert.Equal({"1"}, owners("items").Select(Function(i) CStr(i("value"))))
        Assert.Equal({"21"}, JArray.Parse(CStr(New TalriRelService().GetCustomers())).Select(Function(i) CStr(i("value"))))
    End Sub

    <Fact>
    Public Sub InPageMethodsRefuseASessionWithoutSignIn()
        Dim request As New PanelRequest()
        Assert.Throws(Of UnauthorizedAccessException)(Function() New TalriRelService().GetMenu(""))
    End Sub

    ''' <summary>The cards of a dashboard category as label → value.</summary>
    Private Shared Function Cards(stats As JObject, category As String) As Dictionary(Of String, String)
        Dim found = stats("categories").FirstOrDefault(Function(c) CStr(c("Label")) = category)
        ' A category missing from the stats gives an empty dictionary, so a test can assert a
        ' hidden category with Assert.Empty. A repeated label would make ToDictionary throw.
        If found Is Nothing Then Return New Dictionary(Of String, String)
        Return found("Stats").ToDictionary(Function(s) CStr(s("Label")), Function(s) CStr(s("Value")))
    End Function

    <Fact>
    Public Sub DashboardCountsFollowTheStaffRole()
        SignIn()
        Dim stats = JObject.Parse(CStr(New TalriRelService().GetDashboardStats("1", "-1")))
        Dim customers = Cards(stats, "Customers")
        ' Resellers 1 is company 2 and End Customers 2 are customers 21 and 22. The 6
        ' subscriptions are company 1's 31, 32, 34, 35, 36 and 37.
        Assert.Equal("1", customers("Resellers"))
        Assert.Equal("2", customers("End Customers"))
        Assert.Equal("6", customers("Active Subscriptions"))
        ' Two organisations and three mailboxes are acme's two mailboxes plus bolt's one; gamma,
        ' under company 2, is not counted here.
        Assert.Equal("2", Cards(stats, "Hosted Exchange")("Organizations"))
        Assert.Equal("3", Cards(stats, "Hosted Exchange")("Mailboxes"))
        ' GetUsageReportStatsHelper returns the categories without their wrapper, so they are
        ' wrapped in a categories property for Cards. 2|7 is the two CRM organisations and
        ' acmecrm's 7 users.
        Dim crm = Cards(New JObject(New JProperty("categories", JArray.FromObject(New TalriRelService().GetUsageReportStatsHelper("1", "-1")))), "CRM")
        Assert.Equal("2|7", crm("Organizations") & "|" & crm("Users"))

        ' Employee 11 holds role 3, whose single permission leaves only the Billing card, showing
        ' 0 invoices.
        SignIn("11")
        stats = JObject.Parse(CStr(New TalriRelService().GetDashboardStats("1", "-1")))
        Assert.Empty(Cards(stats, "Customers"))
        Assert.Equal("0", Cards(stats, "Billing")("Invoices"))
        Assert.Empty(Cards(stats, "Hosted Exchange"))
    End Sub

    <Fact>
    Public Sub AuditedControlValuesComeBackFromTheDatabaseOnPostBack()
        Dim request = SignIn()
        Dim page As New CustomPage()
        Dim form As New Panel With {.ID = "Form"}
        page.Controls.Add(form)
        form.Controls.Add(New TextBox With {.ID = "txtName", .Text = "Ann & Co ^=EQUAL=^"})
        form.Controls.Add(New CheckBox With {.ID = "chkActive", .Checked = True})
        Dim list As New ListBox With {.ID = "lstGroups", .SelectionMode = ListSelectionMode.Multiple}
        list.Items.Add(New ListItem("EUR", "1") With {.Selected = True})
        list.Items.Add(New ListItem("USD", "2") With {.Selected = True})
        form.Controls.Add(list)
        form.Controls.Add(New OboutInc.Editor.Editor With {.ID = "edSignature", .Content = "<p>Regards</p>"})
        ' Collects the values of the controls under form into the page's view state item
        ' ExistingVals. SetViewState then stores that item in HB_tblViewState under a key starting
        ' VIEWSTATE_audit_.
        AuditLogControlHandler.SaveControlValuesToViewState(page, form)
        Assert.True(ViewStateManagement.SetViewState(page, request.Context, page.GetViewState("ExistingVals"), "audit"))
        Dim key = CStr(_db.Scalar("SELECT ViewStateKey FROM HB_tblViewState WHERE ViewStateKey LIKE N'VIEWSTATE_audit_%'"))

        ' The post back carries only the key, in __VIEWSTATE_KEY, and GetViewState reads the
        ' stored state back by it.
        Dim postBack As New PanelRequest("RCC/Dashboard.aspx", form:="__VIEWSTATE_KEY=" & Uri.EscapeDataString(key))
        Dim restored As New CustomPage()
        restored.SetViewState("ExistingVals", ViewStateManagement.GetViewState(postBack.Context))
        Dim values = AuditLogControlHandler.GetControlValuesFromViewState(restored)
        Assert.Equal("Ann & Co ^=EQUAL=^", values("txtName"))
        Assert.Equal(True, values("chkActive"))
        Assert.Equal("<p>Regards</p>", values("edSignature"))
        ' The list box comes back as the texts of its selected items, EUR and USD, not their
        ' values 1 and 2.
        Assert.Equal({"EUR", "USD"}, CType(values("lstGroups"), List(Of String)))

        ' A key with a different prefix finds nothing, so the lookup returns Nothing rather than
        ' another stored state.
        Assert.Null(ViewStateManagement.GetViewState(New PanelRequest(form:="__VIEWSTATE_KEY=" & Uri.EscapeDataString(key.Replace("VIEWSTATE_", "OTHER_"))).Context))
    End Sub

    <Fact>
    Public Sub PagerCommandsMoveThroughThePages()
        Dim request = SignIn()
        ' The browser holds the page size it chose last (ten rows).
        Dim sizeCookie As New System.Web.HttpCookie("TalriRel_PageSize")
        sizeCookie("NumberOfRows") = "10"
        request.Context.Request.Cookies.Add(sizeCookie)
        Dim page As New CustomPage()
        Dim pager As New UserControl()
        Dim number As New TextBox With {.ID = "TxBx_No1", .Text = "2"}
        Dim size As New TextBox With {.ID = "TxBx_RecordsPerPage", .Text = "20"}
        For Each c As Control In {number, size, New HiddenField With {.ID = "HF_TxBxGoTo"}}
            pager.Controls.Add(c)
        Next
        Dim grid As New GridView()
        page.TotalRecords = 45
        ' With 10 rows per page from the cookie, 45 records give 45 / 10 = 4.5, rounded up to 5
        ' pages.
        Assert.Equal(5, page.TotalPages)
        Dim command = Sub(argument As String) page.GridPagerCommand(grid, New GridViewCommandEventArgs(grid, New CommandEventArgs("Page", argument)), pager)

        ' Page indexes are zero-based: Last goes to index 4 of the 5 pages, and Prev goes back to
        ' 3.
        command("Last")
        Assert.Equal(4, grid.PageIndex)
        command("Prev")
        Assert.Equal(3, page.PageIndex)
        ' GoTo reads the one-based number 2 from TxBx_No1 and moves to index 1.
        command("GoTo")
        Assert.Equal(1, grid.PageIndex)
        ' Change_RowsPerChange takes 20 from TxBx_RecordsPerPage as the grid's page size and
        ' returns to the first page.
        command("Change_RowsPerChange")
        Assert.Equal(0, page.PageIndex)
        Assert.Equal(20, grid.PageSize)
    End Sub
End Class
