' Builds the dashboard statistics that this web service returns as a JSON string. GetStats reads
' session flags, the sub-reseller state and, for companies above 1, the company record to decide
' which sections to show. It then gathers customer, billing and help desk categories, appends the
' usage report categories and attaches a reseller commission summary object before serializing.
' Each section builder checks the current employee's permissions through
' SystemSettings.AccessAllowed, fetches totals, shows "0" for empty totals and returns a blank
' StatsCategory when it adds no tiles. Everything relies on HttpContext.Current and its session,
' so these methods only work inside a request that has session state.
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Service.ServiceManager
Imports RendaVik.TalriRel.Utility
Imports System.Web
Imports System.Linq
Imports System.Collections.Generic
Imports System.Web.Security
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Google.Authenticator
Imports System.IO.Path
Imports System.Web.HttpServerUtility
Imports System.Drawing
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Reflection
Imports System.ComponentModel
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.DataModels.ModelExtensions
Imports System.Reflection.FieldInfo
Imports System.Web.Configuration
Imports FIDO2.Models
Imports System.Web.HttpContext
Imports System.Web.Mail
Imports RendaVik.TalriRel.RemoteServer
Imports <xmlns:obout="clr-namespace:Obout.Editor;assembly=obout_Editor">


Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The return type is Object, but the value is always the serialized JSON string.
    ''' UsageReportOnly drops the customer, billing and help desk sections, yet usage stats are
    ''' still appended. For a sub-reseller on company 1, showCustomer and showHelpDesk both end up
    ''' False.
    ''' </summary>
    Private Shared Function GetStats(CompanyId As String, UsageReportOnly As Boolean, CustomerId As String) As Object
        Dim showCustomer As Boolean = True
        Dim showResellerStats As Boolean = False
        Dim showBilling As Boolean = True
        Dim showHelpDesk As Boolean = True
        If Helper.IsSubReseller = True Then
            showHelpDesk = False
            showCustomer = False
        End If

        ' CInt throws on a non-numeric CompanyId. For companies above 1, customer stats are turned
        ' off, and the commission summary depends on the company's ResellerType and the session
        ' billing flag.
        If CInt(CompanyId) > 1 Then
            Dim isResellerTemplate As Boolean = False
            Dim sdr As SqlDataReader = SystemSettings.GetCompany(CompanyId)
            Try
                ' The result of Read is not checked. Finally closes the reader even if reading the
                ' column throws.
                sdr.Read()
                isResellerTemplate = sdr("ResellerType")
            Finally
                sdr.Close()
            End Try

            showCustomer = False
            If isResellerTemplate = True Then
                showResellerStats = False
            Else
                ' The empty Catch means a BillingEnabled session value that cannot be converted
                ' leaves showResellerStats False instead of failing the call.
                Try
                    If Convert.ToBoolean(HttpContext.Current.Session("BillingEnabled")) = True Then
                        showResellerStats = True
                    End If
                Catch

                End Try
            End If
        Else
            ' For company 1 or lower, the customer section is shown unless the caller is a
            ' sub-reseller.
            showCustomer = Not Helper.IsSubReseller
        End If

        ' Convert.ToBoolean returns False for Nothing, so a missing session flag hides the
        ' section.
        If Not Convert.ToBoolean(HttpContext.Current.Session("BillingEnabled")) = True Then
            showBilling = False
        End If
        If Not Convert.ToBoolean(HttpContext.Current.Session("HelpDeskEnabled")) = True Then
            showHelpDesk = False
        End If
        ' AdvancedBilling overrides the earlier choices and hides both the billing tiles and the
        ' commission summary. A missing value converts to False here.
        If HttpContext.Current.Session("AdvancedBilling") Then
            showBilling = False
            showResellerStats = False
        End If

        Dim scategories As New List(Of StatsCategory)
        ' Categories are added in a fixed order: customer, billing, help desk, then usage.
        ' showCustomer is passed on as the flag that controls the reseller tile.
        If Not UsageReportOnly Then
            scategories.Add(GetCustomerStats(CompanyId, showCustomer))
        End If

        If showBilling And Not UsageReportOnly Then
            scategories.Add(GetBillingStats(CompanyId))
        End If
        If showHelpDesk And Not UsageReportOnly Then
            scategories.Add(GetHelpDeskStats(CompanyId))
        End If

        ' Usage stats are always fetched, filtered by CustomerId, whatever UsageReportOnly says.
        Dim usg As List(Of StatsCategory) = GetUsageReportStats(CompanyId, CustomerId)
        scategories.AddRange(usg)

        ' showSummary and showSummaryForText are always present. cardHeader and table are added
        ' only when the summary is shown.
        Dim jsnResellerCommissionSummary As New Newtonsoft.Json.Linq.JObject
        jsnResellerCommissionSummary.Add(New Newtonsoft.Json.Linq.JProperty("showSummary", showResellerStats))
        jsnResellerCommissionSummary.Add(New Newtonsoft.Json.Linq.JProperty("showSummaryForText", Resources.Content.strSummaryForPleaseChooseOwner))

        If showResellerStats Then
            jsnResellerCommissionSummary.Add(New Newtonsoft.Json.Linq.JProperty("cardHeader", Resources.Content.USM0101))
            jsnResellerCommissionSummary.Add(New Newtonsoft.Json.Linq.JProperty("table", FillResellerCommissionSummary(CompanyId)))
        End If

        Dim ststs As New Stats
        ' The section builders return blank categories instead of nothing, so the list is empty
        ' only when UsageReportOnly is set and the usage call returns nothing. In that case a "no
        ' record" category is added unless the referrer URL contains "dashboard"
        ' (case-insensitive).
        If scategories.Count = 0 AndAlso (HttpContext.Current.Request.UrlReferrer Is Nothing OrElse Not HttpContext.Current.Request.UrlReferrer.ToString.ToLower.Contains("dashboard")) Then
            Dim strEmp As New StatsCategory
            strEmp.Label = Resources.Content.strNoRecord
            scategories.Add(strEmp)
        End If


        ststs.categories = scategories
        ststs.resellerCommissionSummary = jsnResellerCommissionSummary
        Return JsonConvert.SerializeObject(ststs)
    End Function

    ''' <summary>
    ''' Builds up to three tiles: resellers, end customers and active subscriptions. Each tile is
    ''' dropped when the employee lacks its permission.
    ''' </summary>
    Private Shared Function GetCustomerStats(CompanyId As String, IncludeResellerStats As Boolean) As StatsCategory
        Dim custAccessTemplates As AccessTemplates = Helper.CustomerAccessTemplates

        Dim oCustomerStats As New StatsCategory
        oCustomerStats.Label = Resources.Content.GN0000850
        oCustomerStats.Stats = New List(Of StatDetail)

        Try
            Dim canManageResellers As Boolean = True
            Dim canManageEndCustomers As Boolean = True
            Dim canManageSubscriptions As Boolean = True
            Dim canViewCustomerStats As Boolean = True

            Dim pgCustomerStats As New CustomPage
            Dim CurContext As HttpContext = HttpContext.Current


            Dim modInfo As ModuleInfo = Nothing

            ' The string CompanyId is converted for this comparison. For "-1" or "0", the module
            ' info comes from the session's CompanyId.
            If CompanyId > 0 Then
                modInfo = Helper.GetModuleInfo(CompanyId)
            Else
                modInfo = Helper.GetModuleInfo(CurContext.Session("CompanyId"))
            End If

            ' Each denied permission switches off one tile. IncludeResellerStats is a ByVal
            ' parameter, so overwriting it only affects this call.
            If Not SystemSettings.AccessAllowed(CurContext.Session("EmployeeId"), "8") Then
                canManageEndCustomers = False
            End If


            If Not SystemSettings.AccessAllowed(CurContext.Session("EmployeeId"), "42") Then
                IncludeResellerStats = False
            End If

            If Not SystemSettings.AccessAllowed(CurContext.Session("EmployeeId"), "9") Then
                canManageSubscriptions = False
            End If

            ' When all modules are disabled, the subscription tile is hidden even if the employee
            ' has the permission for it.
            If ModuleInfo.AreAllModulesDisabled Then
                canManageSubscriptions = False
            End If


            ' When all three tiles are off, nothing is queried and the category stays empty.
            If canManageEndCustomers = False AndAlso IncludeResellerStats = False AndAlso canManageSubscriptions = False Then
                canViewCustomerStats = False
            End If

            If canManageEndCustomers = False AndAlso IncludeResellerStats = False AndAlso canManageSubscriptions = False Then
                canViewCustomerStats = False
            End If

            If canViewCustomerStats Then
                If IncludeResellerStats Then
                    Dim totalResellers As String = String.Empty
                    ' The reseller total is queried only for CompanyId "1" or "-1". For any other
                    ' id it stays empty and shows as "0", although GetStats never asks for this
                    ' tile when the company is above 1.
                    If CompanyId = "1" Or CompanyId = "-1" Then
                        totalResellers = SystemSettings.GetTotalResellerCustomers(CompanyId, Helper.SubResellerId, Helper.StaffRoleId).ToString()
                    End If

                    oCustomerStats.Stats.Add(New StatDetail(Resources.Content.SMI759, If(String.IsNullOrEmpty(totalResellers), "0", totalResellers), "/PCC/Reseller/List.aspx", "material-icons icon-resellers col-blue"))
                End If
                If canManageEndCustomers Then

                    Dim totalEndCustomers As String = SystemSettings.GetTotalEndCustomers(CompanyId, Helper.SubResellerId, Helper.StaffRoleId)
                    oCustomerStats.Stats.Add(New StatDetail(Resources.Content.SM200001, If(String.IsNullOrEmpty(totalEndCustomers), "0", totalEndCustomers), "/RCC/Clients/ClientsList.aspx", "material-icons icon-client col-lime"))

                End If


                If canManageSubscriptions Then
                    Dim totalSubscriptions As String = String.Empty

                    ' Each argument combines a module's enabled state with the matching customer
                    ' access template permission. They are passed by position, so their order must
                    ' match the parameters of GetTotalSubscriptions.
                    totalSubscriptions = SystemSettings.GetTotalSubscriptions(CompanyId, modInfo.IsExchangeEnabled() AndAlso custAccessTemplates.ExchManagement, modInfo.IsLyncEnabled AndAlso custAccessTemplates.AllowLyncManage, Helper.SubResellerId, modInfo.IsCRMEnabled AndAlso custAccessTemplates.AllowCRMManagement AndAlso custAccessTemplates.ShowCRMReports, modInfo.IsSharePointEnabled AndAlso custAccessTemplates.AllowSPManagement, Helper.StaffRoleId, modInfo.IsWebHostingEnabled AndAlso custAccessTemplates.AllowWebHostingManage, modInfo.IsMiscHostingEnabled, modInfo.IsActiveDirectoryEnabled AndAlso custAccessTemplates.ADManage, modInfo.IsDedicatedHostingEnabled, modInfo.IsSSLEnabled, custAccessTemplates.DomainNameManageAllowed AndAlso modInfo.IsDomainRegistrationEnabled, custAccessTemplates.AllowVPSManagement And modInfo.IsVPSEnabled, custAccessTemplates.AllowO365Management AndAlso modInfo.IsOffice365Enabled, custAccessTemplates.RDSManageAllowed AndAlso modInfo.IsRDSEnabled, custAccessTemplates.WorkfoldersManageAllowed AndAlso modInfo.IsWorkFolderEnabled, custAccessTemplates.SIPManageAllowed AndAlso modInfo.IsSIPHostingEnabled, modInfo.IsSIPHostingEnabled AndAlso custAccessTemplates.SIPManageAllowed)
                    oCustomerStats.Stats.Add(New StatDetail(Resources.Content.strActiveSubscriptions, If(String.IsNullOrEmpty(totalSubscriptions), "0", totalSubscriptions), "/RCC/Clients/Subscriptions.aspx?status=1", "material-icons icon-document col-green"))
                End If
            End If

        Catch ex As Exception

        End Try

        ' Any exception in the Try block is swallowed, and the tiles added so far are kept. A
        ' category with no tiles is replaced by a new one, which also drops its label.
        If Not oCustomerStats.Stats.Count > 0 Then
            oCustomerStats = New StatsCategory
        End If

        Return oCustomerStats
    End Function

    ''' <summary>
    ''' Builds the invoice and payment tiles, both behind a single permission check.
    ''' </summary>
    Private Shared Function GetBillingStats(CompanyID As String) As StatsCategory
        Dim oBillingStats As New StatsCategory
        oBillingStats.Label = Resources.Content.GN00001490


        Dim canManageInvoices As Boolean = True

        Dim pgBillingStats As New CustomPage


        ' Both tiles depend on this one permission, so a denied check leaves the category empty.
        If Not SystemSettings.AccessAllowed(HttpContext.Current.Session("EmployeeId"), "202") Then
            canManageInvoices = False
        End If

        If canManageInvoices Then
            Dim totalInvoices As String = String.Empty

            totalInvoices = SystemSettings.GetTotalInvoices(CompanyID, Helper.SubResellerId, Helper.StaffRoleId)
            ' The invoice and payment links differ only in their DT query value, and both pass
            ' ShowAll=true.
            oBillingStats.Stats.Add(New StatDetail(Resources.Content.GN0000683, If(String.IsNullOrEmpty(totalInvoices), "0", totalInvoices), "/RCC/Billing/Documents.aspx?DT=1&ShowAll=true", "material-icons icon-invoices col-red"))

            Dim totalPayments As String = String.Empty
            totalPayments = SystemSettings.GetTotalPayments(CompanyID, Helper.SubResellerId, Helper.StaffRoleId)
            oBillingStats.Stats.Add(New StatDetail(Resources.Content.GN0000684, If(String.IsNullOrEmpty(totalPayments), "0", totalPayments), "/RCC/Billing/Documents.aspx?DT=2&ShowAll=true", "material-icons icon-payment col-amber"))
        End If


        ' As with the customer section, an empty result becomes a blank, unlabeled category.
        If Not oBillingStats.Stats.Count > 0 Then
            oBillingStats = New StatsCategory
        End If
        Return oBillingStats
    End Function

    ''' <summary>
    ''' Builds the open and closed ticket tiles, both behind a single permission check.
    ''' </summary>
    Private Shared Function GetHelpDeskStats(CompanyID As String) As StatsCategory
        Dim oHelpDeskStats As New StatsCategory
        oHelpDeskStats.Label = Resources.Content.SM400000

        Dim canManageTickets As Boolean = True


        Dim pgHelpDeskStats As New CustomPage


        If Not SystemSettings.AccessAllowed(HttpContext.Current.Session("EmployeeId"), "81") Then
            canManageTickets = False
        End If

        If canManageTickets Then
            Dim totalOpenTickets As String = String.Empty

            ' Unlike the other totals, the ticket counts are filtered by the session's EmployeeId
            ' rather than by the sub-reseller and staff role ids.
            totalOpenTickets = SystemSettings.GetTotalOpenTickets(CompanyID, HttpContext.Current.Session("EmployeeId"))
            oHelpDeskStats.Stats.Add(New StatDetail(Resources.Content.SPT002580, If(String.IsNullOrEmpty(totalOpenTickets), "0", totalOpenTickets), "/RCC/HelpDesk/ViewTickets.aspx", "material-icons icon-tickets col-green"))

            Dim totalClosedTickets As String = String.Empty
            totalClosedTickets = SystemSettings.GetTotalClosedTickets(CompanyID, HttpContext.Current.Session("EmployeeId"))
            ' The closed-tickets link reuses the ViewTickets page and adds the V and TI query
            ' values.
            oHelpDeskStats.Stats.Add(New StatDetail(Resources.Content.SD1008, If(String.IsNullOrEmpty(totalClosedTickets), "0", totalClosedTickets), "/RCC/HelpDesk/ViewTickets.aspx?V=2&TI=2", "material-icons icon-close-tickets col-red"))
        End If


        ' An empty help desk section becomes a blank, unlabeled category, which GetStats still
        ' adds to its list.
        If Not oHelpDeskStats.Stats.Count > 0 Then
            oHelpDeskStats = New StatsCategory
        End If
        Return oHelpDeskStats
    End Function
End Class
