' Helpers that read the signed-in user's state from the ASP.NET session and turn it into company
' time zone, culture, account and role data for pages. Several values are filled from
' SystemSettings on first use and then served from the session. Locale helpers split the
' pipe-delimited Session("Locale") value: field 1 sets the formatting culture and field 2 sets the
' UI culture. Msg_Error writes an error into controls on the master page, then tries to log it.
' The data-model classes at the end hold sort and order data.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.HttpContext
Imports RendaVik.TalriRel.Utility
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web.UI.HtmlControls
Imports Newtonsoft.Json.Converters
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.O365.DataModels
Imports System.Drawing
Imports System.Threading
Imports System.Globalization
Imports RendaVik.TalriRel.BusinessObjects

Partial Public Class Helper

#Region "Company"
    ''' <summary>
    ''' Reads the company row only when Session("TimeZone") is empty and caches its TimeZone column,
    ''' so later calls skip the database. Session("CompanyId") must match a company row; Read's
    ''' result is not checked before the column is read.
    ''' </summary>
    Public Shared Function GetTimeZoneOfCompany() As String
        If String.IsNullOrEmpty(HttpContext.Current.Session("TimeZone")) Then
            Dim dr As SqlDataReader = Nothing
            dr = SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
            dr.Read()
            HttpContext.Current.Session("TimeZone") = dr("TimeZone")
            dr.Close()
        End If
        Return HttpContext.Current.Session("TimeZone")
    End Function
#End Region

#Region "Password"
    ''' <summary>
    ''' Typed text wins over the value kept in ViewState, so a user can replace a stored password. A
    ''' box holding only spaces counts as empty and falls back to ViewState. A non-empty box is
    ''' returned untrimmed. TextBoxPassword must not be Nothing, since Trim is called on it.
    ''' </summary>
    Public Shared Function GetCurrentPassword(ByVal ViewStatePassword As String, ByVal TextBoxPassword As String)
        If Not String.IsNullOrEmpty(TextBoxPassword.Trim()) Then
            Return TextBoxPassword
        Else
            If String.IsNullOrEmpty(ViewStatePassword) Then
                Return ""
            Else
                Return ViewStatePassword
            End If
        End If
    End Function
#End Region

#Region "Messages"
    Public Shared Sub Msg_Error(ByVal Master As System.Web.UI.MasterPage, ByVal Message As String)
        '*********************************************************************
        '*  This function displays the message on the page
        '*********************************************************************        
        If Master IsNot Nothing Then
            Try
                ' The trimming only runs when the master has HF_ClientMaster and the message
                ' mentions the port text in any letter case. For "A. B: c. D." the split gives
                ' "A", " B: c", " D" and an empty part, so the result is "A. B: c.". With no
                ' period there is no second part; Message keeps only "A." and the index error is
                ' swallowed.
                If Master.FindControl("HF_ClientMaster") IsNot Nothing And Message.ToLower().Contains("blocked 7860 port") Then
                    Dim parts() As String = Message.Split(".")
                    Message = parts(0) & "."
                    If parts(1).Contains(":") Then Message = Message & parts(1) & "."
                End If
            Catch ex As Exception
            End Try
            Message = Utility.FormatMsg(Message)
            ' These three controls must exist on the master page, because their results are used
            ' without a null check.
            Dim Div_UPMessage As HtmlGenericControl = Master.FindControl("Div_UPMessage")
            Dim UP_Error As UpdatePanel = Master.FindControl("UP_Message")
            Div_UPMessage.Style.Add("display", "''")
            Dim Div_Message As HtmlGenericControl = Master.FindControl("Div_Message")
            Div_Message.InnerHtml = Message
            Div_Message.Attributes.Add("Class", "errorMsg" & " " & "YOverFlowMsg")
            Try
                ' Account types are checked in order, so a session that is both provider and
                ' reseller is logged as Provider; Contact is the fallback.
                Dim AccountType As String = IIf(IsLoggedInAsProvider, "Provider", (IIf(IsLoggedInAsReseller, "Reseller", (IIf(IsLoggedInAsCustomer, "Customer", "Contact")))))
                ' Logs the message, page URL and locale fields 1 and 2. Any failure, including a
                ' missing or short Locale value, is swallowed so the message still shows.
                SystemSettings.SaveHB_tblMsg_Error(Nothing, String.Empty, Message, Master.Request.Url.AbsoluteUri, ((HttpContext.Current.Session("Locale")).ToString().Split("|"))(1).Trim(), ((HttpContext.Current.Session("Locale")).ToString().Split("|"))(2).Trim(), AccountType)
            Catch
            End Try
            Div_Message.Visible = True
            ' The message is shown by a partial refresh of UP_Message.
            UP_Error.Update()
        Else
            ' With no master page there is nowhere to show the message, so it is raised to the
            ' caller.
            Throw New Exception(Message)
        End If
    End Sub
#End Region

#Region "Get User Current Locale"
    Public Shared Sub SetThreadCulture()
        ' Session("Locale") must hold at least three pipe-separated fields. For "x|de-DE|en-US",
        ' dates and numbers use de-DE and resources use en-US.
        Dim locale() As String = CType(HttpContext.Current.Session("Locale"), String).Split("|")
        Dim CultureInfoUI As CultureInfo = New CultureInfo(locale(2))
        Dim CultureInfo As CultureInfo = New CultureInfo(locale(1))
        Thread.CurrentThread.CurrentUICulture = CultureInfoUI
        Thread.CurrentThread.CurrentCulture = CultureInfo
    End Sub

    ''' <summary>
    ''' Also resets both thread cultures as a side effect, just as SetThreadCulture does, and
    ''' returns the formatting culture from field 1.
    ''' </summary>
    Public Shared Function GetCurrentCulture() As CultureInfo
        Dim locale() As String = CType(HttpContext.Current.Session("Locale"), String).Split("|")
        Dim CultureInfoUI As CultureInfo = New CultureInfo(locale(2))
        Dim CultureInfo As CultureInfo = New CultureInfo(locale(1))
        Thread.CurrentThread.CurrentUICulture = CultureInfoUI
        Thread.CurrentThread.CurrentCulture = CultureInfo
        Return CultureInfo
    End Function

    ''' <summary>
    ''' Returns the raw UI culture name from field 2 without checking that it is a valid culture.
    ''' </summary>
    Public Shared Function GetCurrentLanguage() As String
        Dim locale() As String = CType(HttpContext.Current.Session("Locale"), String).Split("|")
        Return locale(2)
    End Function

    Public Shared Function GetCurrentLocale() As String
        Dim locale() As String = CType(HttpContext.Current.Session("Locale"), String).Split("|")
        Return locale(1)
    End Function

    ''' <summary>
    ''' N2 gives two decimals with culture separators; 1234.5 becomes "1.234,50" under de-DE and
    ''' "1,234.50" under en-US.
    ''' </summary>
    Public Shared Function GetCurrentCultureNumberString(ByVal no As Double) As String
        Return String.Format(GetCurrentCulture, "{0:N2}", no)
    End Function

    Public Shared Function GetCurrentCultureCurrencyString(ByVal currencyValue As Double) As String
        ' The currency symbol and its placement come from the field 1 culture; no currency
        ' conversion takes place.
        Return String.Format(GetCurrentCulture, "{0:C}", currencyValue)
    End Function

    Public Shared Function GetCurrentCultureShortTimeString() As String
        ' The time-of-day and date helpers below format the server's local clock (DateTime.Now),
        ' not the company time zone.
        Return String.Format(GetCurrentCulture, "{0:t}", DateTime.Now)
    End Function

    Public Shared Function GetCurrentCultureShortDateString() As String
        Return String.Format(GetCurrentCulture, "{0:d}", DateTime.Now)
    End Function

    Public Shared Function GetCurrentCultureLongDateString() As String
        Return String.Format(GetCurrentCulture, "{0:D}", DateTime.Now)
    End Function

#End Region

#Region "Disabled WebControls"

    ''' <summary>
    ''' If WebControl is not enabled, it will add a new attribute so that
    ''' GridView rowDataBound can use that attribute to know the state of control (Enabled/Disabled)
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks></remarks>
    Public Shared Sub HandleDisabledWebControls(ctrl As Control)
        ' Only WebControls carry an Enabled flag; other controls are skipped but their children
        ' are still visited.
        If TypeOf (ctrl) Is WebControl Then
            Dim xctrl = DirectCast(ctrl, WebControl)
            If Not xctrl.Enabled Then
                xctrl.Attributes.Add("data-server-state", "disabled")
            Else
                ' Removing the attribute on enabled controls clears a marker left from an earlier
                ' pass, so the attribute always matches the current state.
                xctrl.Attributes.Remove("data-server-state")
            End If
        End If
        ' Visits child controls depth-first, so calling this on a page or grid marks every nested
        ' control.
        If ctrl.HasControls Then
            For Each subctrl As Control In ctrl.Controls
                HandleDisabledWebControls(subctrl)
            Next
        End If
    End Sub

#End Region

#Region "Login Type"

    Public Shared ReadOnly Property IsLoggedInAsSuperAdminRole() As Boolean
        Get
            ' The role check runs once per session. Customers are stored as False without a
            ' database call. Nothing here clears the cached value if the employee's role changes.
            If HttpContext.Current.Session("LoggedInAsSuperAdminRole") Is Nothing Then
                If Not IsLoggedInAsCustomer Then
                    HttpContext.Current.Session("LoggedInAsSuperAdminRole") = SystemSettings.IsEmployeeRoleSuperAdmin(HttpContext.Current.Session("EmployeeId"))
                Else
                    HttpContext.Current.Session("LoggedInAsSuperAdminRole") = False
                End If
            End If
            Return HttpContext.Current.Session("LoggedInAsSuperAdminRole")
        End Get
    End Property

#End Region

#Region "Home Page"
    Public Shared Function GetAccountHomePageDetail() As HB_tblAccountsHomePage
        Dim accountHomePage As New HB_tblAccountsHomePage

        ' An EmployeeId of "-1" marks a customer-side login. With no IsContactOfCustomer value it
        ' stays a customer login keyed by CustomerId.
        If HttpContext.Current.Session("EmployeeId") IsNot Nothing And HttpContext.Current.Session("EmployeeId") = "-1" Then
            accountHomePage.LoginTypeId = ENM_LoginTypes.Customer
            accountHomePage.AccountId = HttpContext.Current.Session("CustomerId")
            ' "0" means the customer itself; any other value means a contact, keyed by ContactId
            ' instead of CustomerId.
            If HttpContext.Current.Session("IsContactOfCustomer") IsNot Nothing And HttpContext.Current.Session("IsContactOfCustomer") = "0" Then
                accountHomePage.LoginTypeId = ENM_LoginTypes.Customer
                accountHomePage.AccountId = HttpContext.Current.Session("CustomerId")
            ElseIf HttpContext.Current.Session("IsContactOfCustomer") IsNot Nothing And HttpContext.Current.Session("IsContactOfCustomer") <> "0" Then
                'For Contact
                accountHomePage.LoginTypeId = ENM_LoginTypes.Contact
                accountHomePage.AccountId = HttpContext.Current.Session("ContactId")
            End If
        ElseIf HttpContext.Current.Session("EmployeeId") IsNot Nothing And Not HttpContext.Current.Session("EmployeeId") = "-1" Then
            ' Any other non-empty EmployeeId is an employee login. With no EmployeeId at all, an
            ' object with default values is returned.
            accountHomePage.LoginTypeId = ENM_LoginTypes.Employee
            accountHomePage.AccountId = HttpContext.Current.Session("EmployeeId")
        End If
        Return accountHomePage
    End Function
#End Region

#Region "Get Login Company Roles For DropDownList"

    ''' <summary>
    ''' Returns a JSON string shaped as show, initialValue and items, where each item has text and
    ''' value.
    ''' </summary>
    Public Shared Function GetLoginCompanyRolesForDDL(ByVal AllItemsRequired As Boolean)
        Dim showDDL As Boolean = True
        Dim initialValue As Integer = -1
        Dim items As New JObject
        Dim addValues As New JArray

        If AllItemsRequired = True Then
            ' A "-1" entry at the top stands for all roles, and initialValue stays -1 to select
            ' it.
            addValues.Add(New JObject(New JProperty("text", Resources.Content.SMI687), New JProperty("value", "-1")))
        End If

        Dim ds As New DataSet
        SystemSettings.GetRoles(ds, "Roles", HttpContext.Current.Session("CompanyId"))
        Dim dr As DataRow
        For Each dr In ds.Tables(0).Rows
            addValues.Add(New JObject(New JProperty("text", dr("RoleName")), New JProperty("value", dr("RoleId"))))
        Next

        If AllItemsRequired = False Then
            ' Without the all-roles entry, the first role's RoleId becomes the initial value. It
            ' is converted to Integer, and a company with no roles throws here because item 0 does
            ' not exist.
            initialValue = addValues(0)("value").ToString
        End If

        items.Add(New JProperty("show", showDDL))
        items.Add(New JProperty("initialValue", initialValue))
        items.Add(New JProperty("items", addValues))

        Return JsonConvert.SerializeObject(items)
    End Function

    ''' <summary>
    ''' Returns a List of anonymous text/value/selected objects, or the string "[]" when no roles
    ''' are found, so callers must accept both shapes.
    ''' </summary>
    Public Shared Function GetLoginCompanyRolesForMultiSelect(ByVal AllItemsRequired As Boolean)
        Dim Roles As New List(Of Object)
        Dim role As Object = Nothing
        'Select All Item 
        If AllItemsRequired = True Then
            role = New With {.text = Resources.Content.SMI687, .value = "-1", .selected = False}
            Roles.Add(role)
        End If

        'Fetch all Roles
        Try
            Dim ds As New DataSet
            SystemSettings.GetRoles(ds, "Roles", HttpContext.Current.Session("CompanyId"))
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                role = New With {.text = dr("RoleName"), .value = dr("RoleId"), .selected = False}
                Roles.Add(role)
            Next
            Return Roles
        Catch ex As Exception
            ' Only an exception whose message contains "no record" counts as an empty result; any
            ' other error is rethrown.
            If ex.Message.ToLower.Contains("no record") Then
                Return "[]"
            Else
                Throw ex

            End If
        End Try
    End Function

#End Region

#Region "Data Model"

    ''' <summary>
    ''' Holds a sort column and direction as plain strings; as a Structure it is copied when
    ''' assigned or passed.
    ''' </summary>
    Public Structure SortPreference
        Private _SortDirection As String
        Private _SortExpression As String

        Public Property SortDirection() As String
            Get
                Return _SortDirection
            End Get
            Set(ByVal value As String)
                _SortDirection = value
            End Set
        End Property

        Public Property SortExpression() As String
            Get
                Return _SortExpression
            End Get
            Set(ByVal value As String)
                _SortExpression = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Offers can nest through AddOns, forming a tree. New offers default to a monthly cycle and a
    ''' "P1Y" term, an ISO 8601 one-year duration.
    ''' </summary>
    Public Class GarvaVanProductOffer
        Public OfferId As String = String.Empty
        Public Quantity As Integer = 0
        Public AddOns As New List(Of GarvaVanProductOffer)
        Public BillingCycle As String = "Monthly"
        Public TermDuration As String = "P1Y"
    End Class
    ''' <summary>
    ''' An add-on chosen by id and billing cycle id with a quantity; all three fields default to
    ''' zero.
    ''' </summary>
    Public Class GarvaVanProductAddOn
        Public Id As Integer
        Public CycleId As Integer
        Public Quantity As Integer
    End Class

    ''' <summary>
    ''' IsNew starts True, and both lists start empty rather than Nothing, so callers can add to
    ''' them at once.
    ''' </summary>
    Public Class GarvaVanProduct
        Public IsNew As Boolean = True
        Public TypeId As Integer
        Public ProdId As Integer
        Public CycleId As Integer
        Public Quantity As Integer
        Public AddOns As New List(Of GarvaVanProductAddOn)
        Public Offers As New List(Of GarvaVanProductOffer)
    End Class

    ''' <summary>
    ''' AD is a string defaulting to "0", and Items starts as an empty list of GarvaVanProduct.
    ''' </summary>
    Public Class GarvaVanOrder
        Public OrderFormId As Integer
        Public PGId As Integer
        Public Country As String
        Public Locale As String
        Public Language As String
        Public AD As String = "0"
        Public Items As New List(Of GarvaVanProduct)
    End Class

#End Region

End Class
