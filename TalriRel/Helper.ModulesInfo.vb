' Builds the per-session feature flags for the signed-in company and then calls Personalize.
' LoadModulesInfo first copies company "1" settings into session state as a baseline, overlays a
' few values from the current company, and loads signup labels and display options. It then
' encodes the module table as a twelve-digit "0"/"1" string in MdlInfo. For any other company, the
' digits are narrowed by that reseller's subscriptions or by its own settings row.
' ResellerSubscriptionStatusOfProviderID finds the matching reseller-package subscriptions of one
' package type and provider and returns the Status read for them.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports System.Reflection
Imports AjaxControlToolkit
Imports Google.Authenticator
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.Security
Imports System.Net.Mail
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.DataModels.MalwareProtection
Imports RendaVik.TalriRel.DBCore.MalwareProtection
Imports System.Math
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.Utility.Extensions

Partial Public Class Helper
    ''' <summary>
    ''' Session("CompanyId") must already be set, because it selects the second settings row, the
    ''' reseller branch and one of the cleared keys. Values are read in a fixed order: company "1"
    ''' baseline first, then current-company overrides, then module digits. Later steps can only
    ''' overwrite or AND earlier values.
    ''' </summary>
    Public Shared Sub LoadModulesInfo()

        ' Resets these entries to Nothing at the start of each load. The second key is built from
        ' the current CompanyId, so only that company's cached entry is cleared.
        HttpContext.Current.Session("ShowWHMCSColumn") = Nothing
        HttpContext.Current.Session("CompanyModulesInfo" & HttpContext.Current.Session("CompanyId")) = Nothing
        HttpContext.Current.Session("CustomerModulesInfo") = Nothing
        HttpContext.Current.Session("LoadStatsForCompany") = Nothing

        Dim dr As DataRow
        Dim dr_reseller As DataRow

        Dim _LanguageID As Integer = 0

        ' The company "1" settings row is the baseline for every flag copied below. Its LanguageID
        ' also selects which signup settings supply the reseller labels.
        dr_reseller = SystemSettings.GetCompanySettingsRow("1")
        _LanguageID = dr_reseller("LanguageID").ToString.ToInt32

        HttpContext.Current.Session("MimeCastEnabled") = dr_reseller("MimeCastEnabled")
        HttpContext.Current.Session("DefaultMailboxTemplateID") = dr_reseller("DefaultMailboxTemplateID")
        HttpContext.Current.Session("DNSProvidersEnabled") = dr_reseller("DNSProvidersEnabled")
        HttpContext.Current.Session("DomainRegistrarsEnabled") = dr_reseller("DomainRegistrarsEnabled")
        HttpContext.Current.Session("MigrationDirectorEnabled") = dr_reseller("MigrationDirectorEnabled")
        HttpContext.Current.Session("SSLVendorsEnabled") = dr_reseller("SSLVendorsEnabled")
        HttpContext.Current.Session("NetworkEyeEnabled") = dr_reseller("NetworkEyeEnabled")
        HttpContext.Current.Session("BillingEnabled") = dr_reseller("BillingOn")
        HttpContext.Current.Session("HelpDeskEnabled") = dr_reseller("HelpDeskEnabled")
        HttpContext.Current.Session("WebHostingEnabled") = dr_reseller("WebHostingEnabled")
        HttpContext.Current.Session("OnlineHelpEnabled") = dr_reseller("OnlineHelpEnabled")
        HttpContext.Current.Session("MiscProductEnabled") = dr_reseller("MiscProductEnabled")
        HttpContext.Current.Session("DedicatedProductEnabled") = dr_reseller("DedicatedProductEnabled")
        HttpContext.Current.Session("DataCenterEnabled") = dr_reseller("DataCenterEnabled")
        HttpContext.Current.Session("DirectoryServicesEnabled") = dr_reseller("DirectoryServicesEnabled")
        HttpContext.Current.Session("WHMCSEnabled") = dr_reseller("WHMCSEnabled")
        HttpContext.Current.Session("CommissionResellerLabel") = dr_reseller("CommissionResellerLabel")
        HttpContext.Current.Session("SubscriptionResellerLabel") = dr_reseller("SubscriptionResellerLabel")
        HttpContext.Current.Session("SectigoModule") = dr_reseller("SectigoModule")

        ' When WHMCS is on, billing is forced off. The same rule is applied again after the
        ' current company's values replace BillingEnabled and WHMCSEnabled.
        If Convert.ToBoolean(HttpContext.Current.Session("WHMCSEnabled")) Then
            HttpContext.Current.Session("BillingEnabled") = False
        End If
        ' Only these four settings are taken from the current company here. Every other flag keeps
        ' the company "1" value unless the settings-based reseller branch ANDs it below.
        dr = SystemSettings.GetCompanySettingsRow(HttpContext.Current.Session("CompanyId"))

        HttpContext.Current.Session("DefaultMailboxTemplateID") = dr("DefaultMailboxTemplateID")
        HttpContext.Current.Session("BillingEnabled") = dr("BillingOn")
        HttpContext.Current.Session("WHMCSEnabled") = dr("WHMCSEnabled")
        HttpContext.Current.Session("HelpDeskEnabled") = dr("HelpDeskEnabled")

        If Convert.ToBoolean(HttpContext.Current.Session("WHMCSEnabled")) Then
            HttpContext.Current.Session("BillingEnabled") = False
        End If

        ' The empty Catch means any failure here leaves the labels copied from the company "1" row
        ' in place. Only the first returned row is used.
        Try
            Dim resellerSettings As DataTable = SystemSettings.GetResellerSignupSettings(_LanguageID)
            If resellerSettings IsNot Nothing _
                            AndAlso resellerSettings.Rows.Count > 0 Then
                Dim dr_settingRow As DataRow = resellerSettings.Rows(0)
                HttpContext.Current.Session("SubscriptionResellerLabel") = dr_settingRow("SubscriptionResellerLabel")
                HttpContext.Current.Session("CommissionResellerLabel") = dr_settingRow("CommissionResellerLabel")
            End If
        Catch : End Try

        ' Customer-number display options always come from company "1", whatever company is signed
        ' in. The reader is closed once the three values are copied.
        Dim dr_GetComapny As SqlDataReader = SystemSettings.GetCompany("1")
        dr_GetComapny.Read()
        HttpContext.Current.Session("ShowCustomerNumber") = dr_GetComapny("ShowCustomerNumber")
        HttpContext.Current.Session("PermenantDeleteCustomer") = dr_GetComapny("PermenantDeleteCustomer")
        HttpContext.Current.Session("CustomerNumberTitle") = dr_GetComapny("CustomerNumberTitle")

        dr_GetComapny.Close()

        ' Twelve zeros stay in session as an all-disabled value until the computed string is
        ' stored.
        HttpContext.Current.Session("MdlInfo") = "000000000000"
        ' Each module flag is a one-character string, "0" or "1", so the flags can be concatenated
        ' straight into MdlInfo.
        Dim mdlinfo As String = "", ExchangeEnabled_ As String = "0", SharepointEnabled_ As String = "0", ServerHosting_ As String = "0", VPSEnabled_ As String = "0", LyncEnabled_ As String = "0", Office365Enabled_ As String = "0", WebHostingEnabled_ As String = "0", RDSEnabled_ As String = "0", WorkFolderServicePlan_ As String = "0", WorkfoldersEnabled_ As String = "0", SIPHostingEnabled_ As String = "0", HostedVoiceEnabled_ As String = "0"
        Dim dr_SystemModules As SqlDataReader = Nothing
        Dim dt As DataTable = SystemSettings.GetModules()
        Dim _PackageTypeEnabled As Boolean

        ' Each lookup takes the first row with the given ModuleId. If an id has no row, Select
        ' returns an empty array and indexing it throws IndexOutOfRangeException, ending the whole
        ' load.
        _PackageTypeEnabled = dt.Select("ModuleId = 2")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            ExchangeEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 3")(0).Item("IsEnable")
        ' Server hosting needs both module 3 and Exchange enabled. For example, module 3 on with
        ' module 2 off gives "0".
        If _PackageTypeEnabled And ExchangeEnabled_ = "1" Then
            ServerHosting_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 1")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            SharepointEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 4")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            VPSEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 5")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            LyncEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 6")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            Office365Enabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 7")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            RDSEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 8")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            WorkfoldersEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 9")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            WorkFolderServicePlan_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 9")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            WorkFolderServicePlan_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 10")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            SIPHostingEnabled_ = "1"
        End If

        _PackageTypeEnabled = dt.Select("ModuleId = 11")(0).Item("IsEnable")
        If (_PackageTypeEnabled) Then
            HostedVoiceEnabled_ = "1"
        End If

        ' The web hosting digit comes from the company "1" settings row copied into session, not
        ' from the module table.
        WebHostingEnabled_ = Utility.ConvertBoolToInteger(HttpContext.Current.Session("WebHostingEnabled"))

        ' Digit order: Exchange, ServerHosting, SharePoint, VPS, Lync, Office365, WebHosting, RDS,
        ' Workfolders, WorkFolderServicePlan, SIPHosting, HostedVoice. For example, modules 2, 3
        ' and 6 plus web hosting enabled give "110001100000".
        mdlinfo = ExchangeEnabled_ & ServerHosting_ & SharepointEnabled_ & VPSEnabled_ & LyncEnabled_ & Office365Enabled_ & WebHostingEnabled_ &
                    RDSEnabled_ & WorkfoldersEnabled_ & WorkFolderServicePlan_ & SIPHostingEnabled_ & HostedVoiceEnabled_

        HttpContext.Current.Session("MdlInfo") = mdlinfo
        ' HMdlInfo keeps the module-table result for every company. MdlInfo is replaced with a
        ' narrowed string below for any company other than "1".
        HttpContext.Current.Session("HMdlInfo") = mdlinfo

        'Customer's pacakges are owned ny his/her reseller but Panel Admin has no package so its OwnerId should be 0 and not reseller client id, that's why skipping this page

        'Webhosting is also a reseller's package, its packageid is 1

        If HttpContext.Current.Session("CompanyId") = "1" Then
            ' Company "1" gets OwnerId "0" and keeps the module-table MdlInfo unchanged.
            HttpContext.Current.Session("OwnerId") = "0"
        Else
            ' MdlInfo reads as all zeros until this branch stores its result. The per-module
            ' variables keep their values, so the steps below can only turn digits off, never on.
            HttpContext.Current.Session("MdlInfo") = "000000000000"
            mdlinfo = ""
            Dim IsResellerPackageType As Boolean = False
            Dim dr_reseller_ As SqlDataReader
            dr_reseller_ = SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
            dr_reseller_.Read()
            ' ResellerType True selects subscription-based narrowing and False selects
            ' settings-based narrowing. The value is also kept in session.
            IsResellerPackageType = dr_reseller_("ResellerType")
            dr_reseller_.Close()
            HttpContext.Current.Session("ResellerType") = IsResellerPackageType

            ' From here dr_reseller holds the current company's settings row, which the
            ' settings-based branch ANDs against the company "1" values.
            dr_reseller = SystemSettings.GetCompanySettingsRow(HttpContext.Current.Session("CompanyId"))
            HttpContext.Current.Session("DefaultMailboxTemplateID") = dr_reseller("DefaultMailboxTemplateID")


            Dim ResellerClientId As String

            ' This id is used for the subscription checks and also becomes the session OwnerId.
            ResellerClientId = SystemSettings.GetResellerClientId(HttpContext.Current.Session("CompanyId"))

            ' if session("ResellerType") is true means its product based 
            If IsResellerPackageType = True Then
                ''check reseller subscription for the package
                'and ''make enable the control
                If ExchangeEnabled_ = "1" Then
                    ' Each digit that is "1" stays on only if IsResellerSubscriptionExists returns
                    ' True for its paired package type. A digit already "0" is never checked.
                    ' Losing the Exchange subscription also clears ServerHosting, keeping that
                    ' dependency.
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.Exchange, True) Then
                        ExchangeEnabled_ = "0"
                        ServerHosting_ = "0"
                    End If
                End If

                If SharepointEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.SharePoint, True) Then
                        SharepointEnabled_ = "0"
                    End If
                End If

                If VPSEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.CRM, True) Then
                        VPSEnabled_ = "0"
                    End If
                End If

                If LyncEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.Lync, True) Then
                        LyncEnabled_ = "0"
                    End If
                End If

                If Office365Enabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.VPS, True) Then
                        Office365Enabled_ = "0"
                    End If
                End If

                If RDSEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.Office365, True) Then
                        RDSEnabled_ = "0"
                    End If
                End If

                If WorkfoldersEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.Workfolders, True) Then
                        WorkfoldersEnabled_ = "0"
                    End If
                End If

                If WorkFolderServicePlan_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.RDS, True) Then
                        WorkFolderServicePlan_ = "0"
                    End If
                End If

                If SIPHostingEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.SIPHosting, True) Then
                        SIPHostingEnabled_ = "0"
                    End If
                End If

                If HostedVoiceEnabled_ = "1" Then
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.HostedVoice, True) Then
                        HostedVoiceEnabled_ = "0"
                    End If
                End If

                If WebHostingEnabled_ = "1" Then
                    ' Only the web hosting digit is narrowed in this branch.
                    ' Session("WebHostingEnabled") and the other session flags keep their company
                    ' "1" values for product-based resellers.
                    If Not ResellerHosting.IsResellerSubscriptionExists(ResellerClientId, PackageTypes.WebHosting, True) Then
                        WebHostingEnabled_ = "0"
                    End If
                End If

            Else
                ' Each session flag becomes True only when both the company "1" value and this
                ' reseller's value are True. For example, True and False gives False. CBool throws
                ' InvalidCastException if a column holds DBNull.
                HttpContext.Current.Session("DomainRegistrarsEnabled") = CBool(HttpContext.Current.Session("DomainRegistrarsEnabled")) AndAlso CBool(dr_reseller("DomainRegistrarsEnabled"))
                HttpContext.Current.Session("SSLVendorsEnabled") = CBool(HttpContext.Current.Session("SSLVendorsEnabled")) AndAlso CBool(dr_reseller("SSLVendorsEnabled"))
                HttpContext.Current.Session("WebHostingEnabled") = CBool(HttpContext.Current.Session("WebHostingEnabled")) AndAlso CBool(dr_reseller("WebHostingEnabled"))
                HttpContext.Current.Session("MiscProductEnabled") = CBool(HttpContext.Current.Session("MiscProductEnabled")) AndAlso CBool(dr_reseller("MiscProductEnabled"))
                HttpContext.Current.Session("DedicatedProductEnabled") = CBool(HttpContext.Current.Session("DedicatedProductEnabled")) AndAlso CBool(dr_reseller("DedicatedProductEnabled"))

                ' A digit stays "1" only when the module-table digit is "1" and the named column
                ' in this reseller's settings row is True. ConvertIntegerToBool and
                ' ConvertBoolToInteger translate between the digit and the Boolean.
                ExchangeEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(ExchangeEnabled_) AndAlso CBool(dr_reseller("ExchangeEnabled")))
                ServerHosting_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(ServerHosting_) AndAlso CBool(dr_reseller("WirelessEnabled")))
                ' Repeats the rule that server hosting cannot be on without Exchange, even if the
                ' paired setting column is True.
                If ExchangeEnabled_ = "0" Then
                    ServerHosting_ = "0"
                End If
                SharepointEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(SharepointEnabled_) AndAlso CBool(dr_reseller("SharepointEnabled")))
                VPSEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(VPSEnabled_) AndAlso CBool(dr_reseller("CRMEnabled")))
                LyncEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(LyncEnabled_) AndAlso CBool(dr_reseller("LyncEnabled")))
                Office365Enabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(Office365Enabled_) AndAlso CBool(dr_reseller("VPSEnabled")))
                RDSEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(RDSEnabled_) AndAlso CBool(dr_reseller("Office365Enabled")))
                WorkFolderServicePlan_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(WorkFolderServicePlan_) AndAlso CBool(dr_reseller("RDSEnabled")))
                WorkfoldersEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(WorkfoldersEnabled_) AndAlso CBool(dr_reseller("WorkfoldersEnabled")))
                SIPHostingEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(SIPHostingEnabled_) AndAlso CBool(dr_reseller("SIPHostingEnabled")))
                HostedVoiceEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(HostedVoiceEnabled_) AndAlso CBool(dr_reseller("HostedVoiceEnabled")))
                ' WebHostingEnabled_ still holds the digit derived from the company "1" session
                ' value, so the result is that value ANDed with this reseller's column.
                WebHostingEnabled_ = Utility.ConvertBoolToInteger(Utility.ConvertIntegerToBool(WebHostingEnabled_) AndAlso CBool(dr_reseller("WebHostingEnabled")))
            End If
            ' OwnerId is set to the reseller client id for both reseller kinds.
            HttpContext.Current.Session("OwnerId") = ResellerClientId
            ' Uses the same digit order as the module-table string, so the positions mean the same
            ' thing in MdlInfo and HMdlInfo.
            mdlinfo = ExchangeEnabled_ & ServerHosting_ & SharepointEnabled_ & VPSEnabled_ & LyncEnabled_ & Office365Enabled_ & WebHostingEnabled_ & RDSEnabled_ & WorkfoldersEnabled_ & WorkFolderServicePlan_ & SIPHostingEnabled_ & HostedVoiceEnabled_

            HttpContext.Current.Session("MdlInfo") = mdlinfo

        End If
        ' Personalize runs last, after every session flag and MdlInfo have their final values for
        ' either kind of company.
        Personalize()
    End Sub

    ''' <summary>
    ''' Returns "0" when no subscription qualifies or every status read fails. Otherwise it returns
    ''' the Status of the last qualifying row processed, because each successful read overwrites the
    ''' previous one.
    ''' </summary>
    Public Shared Function ResellerSubscriptionStatusOfProviderID(ByVal PackageTypeId As String, _
        ByVal OwnerId As String, _
        ByVal IgnorePendingSubscription As Boolean, _
        ByVal ProviderID As String) As String

        Dim ResellerClientId As String = ""

        ' For company "1" the reseller client id stays empty. Otherwise it is looked up from the
        ' current company.
        If HttpContext.Current.Session("CompanyId") <> "1" Then
            ResellerClientId = SystemSettings.GetResellerClientId(HttpContext.Current.Session("CompanyId"))
        End If

        Dim dr As SqlDataReader
        Dim ds As DataSet = New DataSet
        Dim dt As DataTable
        Dim Status As String = "0"

        ''Geting subscription
        Subscriptions.GetSubscriptions(ds, "SHSubscription", IIf(String.IsNullOrEmpty(OwnerId), "1", OwnerId), ResellerClientId, String.Empty, String.Empty, String.Empty, String.Empty, PackageTypeId, "0", "-1", String.Empty, String.Empty, "1", "-1", "[ID]", "DESC", String.Empty, "-1", "0", True, True, True, True, "0", True, True, True, True, True, True, True, True, True, True, True, True, False, False, "", 0)
        ' Only the first table filled by GetSubscriptions is used. An empty OwnerId is passed to
        ' the query as "1".
        dt = ds.Tables(0)
        If dt.Rows.Count > 0 Then
            ' Only rows marked as reseller packages and not cancelled are considered. All other
            ' subscriptions are ignored.
            Dim Subs() As DataRow = dt.Select("ResellerPackage = True AND IsCancelled = False")
            For Each Sub1 As DataRow In Subs
                Try
                    ' The provider is resolved from each row's package type and sold package id.
                    ' Rows from another provider are skipped, and the Finally block still runs on
                    ' Continue For.
                    Dim ProviderIDChk As String = Products.GetProviderIDBySoldPackageID(Sub1("PackageTypeId"), Sub1("SoldPackageID"))
                    If ProviderID <> ProviderIDChk Then
                        Continue For
                    End If
                    ' The status reader is chosen by package type. Office365, RDS, Workfolders and
                    ' SplaMServentory share one service-hosting reader that also takes the type.
                    If (PackageTypeId = PackageTypes.ActiveDirectory) Then
                        dr = ActiveDirectory.GetADHosting_Status_Advanced(Nothing, Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.Exchange) Then
                        dr = Exchange2007.HMC40.GetExchangeHosting_AdvancedStatus(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.SharePoint) Then
                        dr = SharePoint.Common.GetSPHosting_AdvancedStatus(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.CRM) Then
                        dr = CRMHosting.GetHosting_Status_Advanced(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.Lync) Then
                        dr = OCS.GetHosting_Status_Advanced(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.WebHosting) Then
                        dr = SharedHosting.GetSharedHosting_AdvancedStatus(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.VPS) Then
                        dr = VPSHosting.GetVPSHosting_AdvancedStatus(Sub1("Id").ToString)
                    ElseIf (PackageTypeId = PackageTypes.Office365) Then
                        dr = ServiceHosting.GetServiceHosting_AdvancedStatus(Sub1("Id"), PackageTypes.Office365)
                    ElseIf (PackageTypeId = PackageTypes.RDS) Then
                        dr = ServiceHosting.GetServiceHosting_AdvancedStatus(Sub1("Id"), PackageTypes.RDS)
                    ElseIf (PackageTypeId = PackageTypes.Workfolders) Then
                        dr = ServiceHosting.GetServiceHosting_AdvancedStatus(Sub1("Id"), PackageTypes.Workfolders)
                    ElseIf (PackageTypeId = PackageTypes.SplaMServentory) Then
                        dr = ServiceHosting.GetServiceHosting_AdvancedStatus(Sub1("Id"), PackageTypes.SplaMServentory)
                    End If
                    ' Only the first row's Status is taken. The empty Catch swallows any
                    ' exception, so a failing subscription leaves Status unchanged and the loop
                    ' moves on.
                    dr.Read()
                    Status = dr("Status")
                    dr.Close()
                Catch ex As Exception
                Finally
                    ' Closes a reader left open when Read or the Status lookup threw before the
                    ' normal Close.
                    If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
                End Try
            Next
        End If
        dr = Nothing
        Return Status
    End Function


End Class
