' Builds the list of usage-statistics categories for a dashboard, scoped to the company and
' customer in the current web session. GetUsageReportStats first reads the session's login type
' and staff powers. It then loads the enabled modules, the usage counts and the over-quota counts.
' Whether each category appears is held in a Boolean flag that starts True and is narrowed in
' stages: module and staff-power checks, then customer access templates, then the sub-reseller,
' customer/reseller and non-super-admin overrides. Each surviving flag adds one StatsCategory with
' StatDetail entries to the returned list, in a fixed order, and counts missing from the data are
' shown as "0".
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Web
Imports RendaVik.TalriRel.DBCore
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.Utility
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Summary description for TalriRelService
''' </summary>
Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the categories in the order the If blocks near the end add them. A null or empty
    ''' CompanyId or CustomerId becomes "-1". The method reads HttpContext.Current.Session directly
    ''' (AuditAccount, CompanyId, CustomerId, EmployeeId), so it can only run inside a request that
    ''' has session state.
    ''' </summary>
    Private Shared Function GetUsageReportStats(ByVal CompanyId As String, ByVal CustomerId As String) As List(Of StatsCategory)

        ' The list is only returned at the end of this block, so a failure in any lookup surfaces
        ' to the caller through the Catch instead of yielding a partial list.
        Try

            Dim lstStatsCategory As List(Of StatsCategory) = New List(Of StatsCategory)
            ' Every visibility flag starts True. The module checks further down set their flags
            ' both ways. Every later stage only ever sets flags to False, which is why the stages
            ' must keep their current order.
            Dim EXCHANGE As Boolean = True
            ' NEW_MAILBOX is only cleared inside the usage-row loop for end customers and customer
            ' staff members. If the usage query returns no rows, it stays True for them too.
            Dim NEW_MAILBOX As Boolean = True
            Dim SKYPE_4B As Boolean = True
            Dim O365_MENU As Boolean = True
            Dim O365_S_USAGE_REPORT As Boolean = True
            Dim MONTHLY_RESELLER_USAGE_REPORT As Boolean = True
            Dim SELLER_CRM_DETAIL As Boolean = True
            ' SELLER_CRM_SPLA_DETAIL, SELLER_EXCH_DETAIL, SELLER_LYNC_DETAIL and
            ' SELLER_SPLA_SP_DETAIL have no module check. They stay True only when the user is a
            ' super admin and is neither a sub-reseller, a customer nor a reseller.
            Dim SELLER_CRM_SPLA_DETAIL As Boolean = True
            Dim SELLER_EXCH_DETAIL As Boolean = True
            Dim SELLER_LYNC_DETAIL As Boolean = True
            Dim SELLER_SP_DETAIL As Boolean = True
            Dim SELLER_SPLA_SP_DETAIL As Boolean = True
            ' HOSTMATIC_USAGE_REPORT is cleared by the customer/reseller block and the
            ' non-super-admin block. It only adds a report entry inside the SELLER_STORAGE_DETAIL
            ' category.
            Dim HOSTMATIC_USAGE_REPORT As Boolean = True
            Dim SELLER_ACCOUNT_DETAIL As Boolean = True
            ' QUOTA_RESELLER_DETAIL is cleared for sub-resellers, customers and resellers. It only
            ' controls the reseller count entry inside the over-quota category.
            Dim QUOTA_RESELLER_DETAIL As Boolean = True
            Dim SELLER_STORAGE_DETAIL As Boolean = True
            Dim VM_MENU As Boolean = True
            ' VM_REPORT is cleared for customers, resellers and non-super-admins. It only adds a
            ' report entry under VM_MENU.
            Dim VM_REPORT As Boolean = True
            Dim RDS_MENU As Boolean = True
            Dim WF_REPORT As Boolean = True
            Dim SIP_REPORT As Boolean = True
            Dim DOMAIN_REPORT As Boolean = True
            Dim AD_REPORT As Boolean = True
            ' QUOTA_OVERUSED_REPORT has the most conditions of any flag. It is cleared for end
            ' customers in the row loop, when staff power 9 is absent, when ModuleInfo reports all
            ' modules disabled, and for sub-resellers.
            Dim QUOTA_OVERUSED_REPORT As Boolean = True
            ' HOSTED_VOICE_MENU depends on the module setting alone. No staff power, access
            ' template or role block touches it.
            Dim HOSTED_VOICE_MENU As Boolean = True


            '-----------Usage Report Parameters----------------
            Dim WEB_USAGE_COUNT As String = String.Empty
            ' These count strings stay empty unless a usage row fills them. Each empty one is
            ' replaced with "0" when its StatDetail is built.
            Dim MYSQL_COUNT As String = String.Empty
            Dim MYSQL_USER_COUNT As String = String.Empty
            Dim PLESK_DOMAIN_COUNT As String = String.Empty
            Dim PLESK_DOMAIN_REPORT As String = String.Empty
            Dim DOMAIN_COUNT As String = String.Empty
            Dim ORGANIZATION_COUNT As String = String.Empty
            Dim USER_COUNT As String = String.Empty
            Dim MAILBOX_COUNT As String = String.Empty
            Dim MAILBOX_REPORT As String = String.Empty
            ' Despite its name, SITE_COUNT is filled from the CRMOrgCount column and is shown in
            ' the SELLER_CRM_DETAIL category.
            Dim SITE_COUNT As String = String.Empty
            ' SHAREPOINT_PS_USER_COUNT holds CRMUserCount and appears as the user count of the CRM
            ' category, not the SELLER_SP_DETAIL one.
            Dim SHAREPOINT_PS_USER_COUNT As String = String.Empty
            ' LYNC_USER_COUNT holds OCSOrgCount, shown as the organization entry in the SKYPE_4B
            ' category. LYNC_MONTHLY_USER_COUNT holds OCSUserCount.
            Dim LYNC_USER_COUNT As String = String.Empty
            Dim LYNC_MONTHLY_USER_COUNT As String = String.Empty
            Dim VPS_COUNT As String = String.Empty
            ' DIRECTORY_COUNT holds ExchOrgCount and is the first entry of the EXCHANGE category.
            Dim DIRECTORY_COUNT As String = String.Empty
            ' WORKFOLDER_COUNT holds SPOrgCount and is shown in the SELLER_SP_DETAIL category. The
            ' WF_REPORT category uses WF_HOSTING_ACCOUNT_COUNT and SHAREWORK_FOLDERS_COUNT
            ' instead.
            Dim WORKFOLDER_COUNT As String = String.Empty
            Dim PS_USER_COUNT As String = String.Empty
            Dim O365_ACCOUNT_COUNT As String = String.Empty
            Dim WF_HOSTING_ACCOUNT_COUNT As String = String.Empty
            Dim SHAREWORK_FOLDERS_COUNT As String = String.Empty
            Dim RDS_ORGANIZATION_COUNT As String = String.Empty
            Dim SIP_ACCOUNT_COUNT As String = String.Empty
            Dim HOSTED_VOICE_ACCOUNTS_COUNT As String = String.Empty
            ' The two overused counts come from a separate data reader after the flag checks, not
            ' from the usage dataset.
            Dim RESELLER_OVERUSED_COUNT As String = String.Empty
            Dim CUSTOMER_OVERUSED_COUNT As String = String.Empty


            '-----------Resources Usage Quota----------------


            If String.IsNullOrEmpty(CustomerId) Then CustomerId = "-1"
            ' "-1" stands for "not given". The module lookup below swaps it for the session's
            ' value, but the usage query, the over-quota reader and every encrypted link token
            ' receive "-1" unchanged. For example, an empty CompanyId sends "-1" to
            ' GetUsageCountForReports and encodes "-1&0" into the links.
            If String.IsNullOrEmpty(CompanyId) Then CompanyId = "-1"

            Dim objModuleInfo As ModuleInfo = Nothing
            ' The AuditAccount session value is decrypted and split on "|", and its first field is
            ' compared with the names of two LoginType members. End customers and customer staff
            ' members get module info resolved per customer. The VB Or operator evaluates both
            ' sides, so the value is decrypted twice here.
            If Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|")(0) = Constants.LoginType.EndCustomer.ToString() Or Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|")(0) = Constants.LoginType.CustomerStaffMember.ToString() Then
                objModuleInfo = Helper.GetModuleInfoForEndCustomer(IIf(CompanyId = "-1", HttpContext.Current.Session("CompanyId"), CompanyId), IIf(CustomerId = "-1", HttpContext.Current.Session("CustomerId"), CustomerId))
            Else
                ' All other login types get module info for the company alone, from the argument
                ' or, when it is "-1", from the session.
                objModuleInfo = Helper.GetModuleInfo(IIf(CompanyId = "-1", HttpContext.Current.Session("CompanyId"), CompanyId))
            End If

            ' This instance's role properties (IsSubReseller, IsLoggedInAsReseller,
            ' IsLoggedInAsCustomer, IsLoggedInAsProvider) and its SubResellerID drive every role
            ' decision below.
            Dim currentPage As CustomPage = New CustomPage()

            Dim ResourceUsageQuotaReports As DataSet = New DataSet()
            ' The dataset is passed in and filled by the call with the "QuotaCount" query for this
            ' company, customer, sub-reseller and staff role. Only its first table is read.
            SystemSettings.GetUsageCountForReports(CompanyId, CustomerId, currentPage.SubResellerID, ResourceUsageQuotaReports, "QuotaCount", Helper.StaffRoleId)

            ' Each row overwrites every count, so with several rows the last one wins. With no
            ' rows the counts stay empty, showing as "0", and the end-customer clearing inside the
            ' loop never runs.
            For Each row As DataRow In ResourceUsageQuotaReports.Tables(0).Rows
                WEB_USAGE_COUNT = row("WebCount")
                MYSQL_COUNT = row("DBCount")
                MYSQL_USER_COUNT = row("DBUserCount")
                PLESK_DOMAIN_COUNT = row("PleskDomainsCount")
                PLESK_DOMAIN_REPORT = IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, Resources.Content.CM00013, Resources.Content.ViewReport)
                DOMAIN_COUNT = row("DomainNameCount")
                ORGANIZATION_COUNT = row("ADOrgCount")
                USER_COUNT = row("ADUserCount")
                SITE_COUNT = row("CRMOrgCount")
                SHAREPOINT_PS_USER_COUNT = row("CRMUserCount")
                DIRECTORY_COUNT = row("ExchOrgCount")
                MAILBOX_COUNT = row("ExchMBCount")
                MAILBOX_REPORT = IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, Resources.Content.CMP00001, Resources.Content.FAM00138)
                WORKFOLDER_COUNT = row("SPOrgCount")
                PS_USER_COUNT = row("SPUserCount")
                LYNC_USER_COUNT = row("OCSOrgCount")
                LYNC_MONTHLY_USER_COUNT = row("OCSUserCount")
                VPS_COUNT = row("VPSCount")
                O365_ACCOUNT_COUNT = row("O365Count")
                WF_HOSTING_ACCOUNT_COUNT = row("WFHOrgCount")
                SHAREWORK_FOLDERS_COUNT = row("WorkFoldersCount")
                RDS_ORGANIZATION_COUNT = row("RDSOrgCount")
                SIP_ACCOUNT_COUNT = row("SIPAccountsCount")
                HOSTED_VOICE_ACCOUNTS_COUNT = row("HVoiceAccountsCount")


                ' The same login-type test as above is repeated on each row. It hides the
                ' over-quota category and the mailbox manager entry from end customers and their
                ' staff members.
                If Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|")(0) = Constants.LoginType.EndCustomer.ToString() Or Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|")(0) = Constants.LoginType.CustomerStaffMember.ToString() Then
                    QUOTA_OVERUSED_REPORT = False
                    NEW_MAILBOX = False
                End If
            Next
            ResourceUsageQuotaReports = Nothing

            ' For customers the powers string stays empty, so every Contains test below fails.
            ' Their access comes from the IsLoggedInAsCustomer branch instead.
            Dim PowersOfStaffRole As String = String.Empty
            If Not currentPage.IsLoggedInAsCustomer Then
                ' The allowed-powers list is searched for ids wrapped in commas, so an id matches
                ' only as a whole item. For example, ",9,25,465," contains ",25," but ",125," does
                ' not.
                PowersOfStaffRole = SystemSettings.AccessAllowedList(HttpContext.Current.Session("EmployeeId"))
            End If


            ' Each category below follows one pattern: the module must be enabled, and the user
            ' must either hold the named staff power or be logged in as a customer. With the web
            ' hosting module on and powers ",25,", SELLER_STORAGE_DETAIL becomes True.
            If objModuleInfo.IsWebHostingEnabled AndAlso (PowersOfStaffRole.Contains("," + "25" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SELLER_STORAGE_DETAIL = True
            Else
                SELLER_STORAGE_DETAIL = False
            End If


            ' Uses the same web hosting module flag as SELLER_STORAGE_DETAIL but a different power
            ' (465). Access templates never clear this flag.
            If objModuleInfo.IsWebHostingEnabled AndAlso (PowersOfStaffRole.Contains("," + "465" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SELLER_ACCOUNT_DETAIL = True
            Else
                SELLER_ACCOUNT_DETAIL = False
            End If

            If objModuleInfo.IsActiveDirectoryEnabled AndAlso (PowersOfStaffRole.Contains("," + "50" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                AD_REPORT = True
            Else
                AD_REPORT = False
            End If

            ' Domain reports accept either of two power ids, 29 or 565.
            If objModuleInfo.IsDomainRegistrationEnabled AndAlso (PowersOfStaffRole.Contains("," + "29" + ",") OrElse PowersOfStaffRole.Contains("," + "565" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                DOMAIN_REPORT = True
            Else
                DOMAIN_REPORT = False
            End If

            If objModuleInfo.IsExchangeEnabled AndAlso (PowersOfStaffRole.Contains("," + "27" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                EXCHANGE = True
            Else
                EXCHANGE = False
            End If

            If objModuleInfo.IsSharePointEnabled AndAlso (PowersOfStaffRole.Contains("," + "61" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SELLER_SP_DETAIL = True
            Else
                SELLER_SP_DETAIL = False
            End If

            If objModuleInfo.IsCRMEnabled AndAlso (PowersOfStaffRole.Contains("," + "65" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SELLER_CRM_DETAIL = True
            Else
                SELLER_CRM_DETAIL = False
            End If

            If objModuleInfo.IsLyncEnabled AndAlso (PowersOfStaffRole.Contains("," + "67" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SKYPE_4B = True
            Else
                SKYPE_4B = False
            End If

            If objModuleInfo.IsVPSEnabled AndAlso (PowersOfStaffRole.Contains("," + "70" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                VM_MENU = True
            Else
                VM_MENU = False
            End If

            ' One check drives three flags. Access templates and role blocks may later clear
            ' MONTHLY_RESELLER_USAGE_REPORT separately from the other two.
            If objModuleInfo.IsOffice365Enabled AndAlso (PowersOfStaffRole.Contains("," + "88" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                O365_MENU = True
                O365_S_USAGE_REPORT = True
                MONTHLY_RESELLER_USAGE_REPORT = True
            Else
                O365_MENU = False
                O365_S_USAGE_REPORT = False
                MONTHLY_RESELLER_USAGE_REPORT = False
            End If

            If objModuleInfo.IsRDSEnabled AndAlso (PowersOfStaffRole.Contains("," + "172" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                RDS_MENU = True
            Else
                RDS_MENU = False
            End If

            If objModuleInfo.IsWorkFolderEnabled AndAlso (PowersOfStaffRole.Contains("," + "162" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                WF_REPORT = True
            Else
                WF_REPORT = False
            End If


            If objModuleInfo.IsSIPHostingEnabled AndAlso (PowersOfStaffRole.Contains("," + "415" + ",") OrElse currentPage.IsLoggedInAsCustomer) Then
                SIP_REPORT = True
            Else
                SIP_REPORT = False
            End If

            ' Unlike the other modules, hosted voice needs no staff power. Customers, staff and
            ' resellers alike see it whenever the module is enabled.
            If (objModuleInfo.IsHostedVoiceEnabled) Then
                HOSTED_VOICE_MENU = True
            Else
                HOSTED_VOICE_MENU = False
            End If

            ' Requires staff power 9. Because the powers string is empty for customers, this
            ' always hides the over-quota category from them.
            If Not PowersOfStaffRole.Contains("," + "9" + ",") Then QUOTA_OVERUSED_REPORT = False


            ' AreAllModulesDisabled is called on the ModuleInfo type, not on objModuleInfo, so it
            ' does not depend on the company chosen above.
            If ModuleInfo.AreAllModulesDisabled() Then QUOTA_OVERUSED_REPORT = False


            ' The over-quota counts are read from the first row of this reader, using the raw
            ' CompanyId and CustomerId (possibly "-1"). The reader is closed as soon as both
            ' columns are copied.
            Dim ssr As SqlDataReader = Subscriptions.SubscriptionResourcesOverUsedClientCount(Nothing, CompanyId, CustomerId)
            ssr.Read()

            RESELLER_OVERUSED_COUNT = ssr("ResellerCount")
            CUSTOMER_OVERUSED_COUNT = ssr("CustomerCount")
            ssr.Close()
            ssr = Nothing

            ' Access templates apply to every non-provider login and can only clear flags. Most
            ' categories need both the manage and the show permission. SIP and domains check only
            ' the manage permission, and web hosting checks only the show permission. Any
            ' exception in this block is swallowed, leaving the flags as the module checks set
            ' them.
            If Not currentPage.IsLoggedInAsProvider Then
                Try
                    Dim objAccessTemplates As AccessTemplates = Helper.CustomerAccessTemplates
                    If objAccessTemplates IsNot Nothing Then

                        If objAccessTemplates.DomainNameManageAllowed = False Then
                            DOMAIN_REPORT = False
                        End If

                        ' A category is hidden if either its manage permission or its report
                        ' permission is False. Only both True keeps it visible.
                        If objAccessTemplates.AllowCRMManagement = False OrElse objAccessTemplates.ShowCRMReports = False Then
                            SELLER_CRM_DETAIL = False
                        End If

                        If objAccessTemplates.ExchManagement = False OrElse objAccessTemplates.ShowExchReports = False Then
                            EXCHANGE = False
                        End If

                        If objAccessTemplates.AllowSPManagement = False OrElse objAccessTemplates.ShowSharePointReports = False Then
                            SELLER_SP_DETAIL = False
                        End If

                        If objAccessTemplates.AllowLyncManage = False OrElse objAccessTemplates.ShowSkype4BReports = False Then
                            SKYPE_4B = False
                        End If

                        If objAccessTemplates.ADManage = False OrElse objAccessTemplates.ShowADReports = False Then
                            AD_REPORT = False
                        End If

                        If objAccessTemplates.WorkfolderHostingManageAllowed = False OrElse objAccessTemplates.ShowWFReports = False Then
                            WF_REPORT = False
                        End If

                        If objAccessTemplates.RDSManageAllowed = False OrElse objAccessTemplates.ShowRDSReports = False Then
                            RDS_MENU = False
                        End If

                        If objAccessTemplates.SIPManageAllowed = False Then
                            SIP_REPORT = False
                        End If

                        If objAccessTemplates.AllowVPSManagement = False OrElse objAccessTemplates.ShowVPSReports = False Then
                            VM_MENU = False
                        End If

                        ' Only the show permission is tested for web hosting.
                        ' SELLER_ACCOUNT_DETAIL is not affected by templates.
                        If objAccessTemplates.ShowWebHostingReports = False Then
                            SELLER_STORAGE_DETAIL = False
                        End If

                        ' Clearing here removes the whole O365 category along with both of its
                        ' optional report entries.
                        If objAccessTemplates.AllowO365Management = False OrElse objAccessTemplates.ShowCSPReports = False Then
                            O365_MENU = False
                            O365_S_USAGE_REPORT = False
                            MONTHLY_RESELLER_USAGE_REPORT = False
                        End If

                    End If
                Catch
                End Try

            End If


            ' Sub-resellers lose all four SPLA-style detail entries, the reseller quota entry, the
            ' over-quota category and the monthly reseller report.
            If (currentPage.IsSubReseller) Then
                SELLER_CRM_SPLA_DETAIL = False
                SELLER_EXCH_DETAIL = False
                SELLER_SPLA_SP_DETAIL = False
                SELLER_LYNC_DETAIL = False
                QUOTA_RESELLER_DETAIL = False
                QUOTA_OVERUSED_REPORT = False
                MONTHLY_RESELLER_USAGE_REPORT = False

            End If


            ' Customers and resellers lose the same detail entries plus the VM and hosting report
            ' entries. QUOTA_OVERUSED_REPORT is not cleared here; for customers that already
            ' happened through the staff-power check.
            If (currentPage.IsLoggedInAsCustomer Or currentPage.IsLoggedInAsReseller) Then
                VM_REPORT = False
                SELLER_CRM_SPLA_DETAIL = False
                SELLER_EXCH_DETAIL = False
                SELLER_LYNC_DETAIL = False
                SELLER_SPLA_SP_DETAIL = False
                HOSTMATIC_USAGE_REPORT = False
                QUOTA_RESELLER_DETAIL = False
                MONTHLY_RESELLER_USAGE_REPORT = False

            End If

            ' Non-super-admins lose the report entries again. Combined with the blocks above, the
            ' SPLA detail entries remain only for super admins who are not sub-resellers,
            ' customers or resellers.
            If Not Helper.IsLoggedInAsSuperAdminRole Then
                VM_REPORT = False
                SELLER_CRM_SPLA_DETAIL = False
                SELLER_EXCH_DETAIL = False
                SELLER_LYNC_DETAIL = False
                SELLER_SPLA_SP_DETAIL = False
                HOSTMATIC_USAGE_REPORT = False
            End If

            Dim jsonObject As New Newtonsoft.Json.Linq.JObject

            ' Categories are appended in the order of the If blocks that follow, and that order is
            ' the order of the returned list.
            If (EXCHANGE) Then
                Dim objFolderEx As StatsCategory = New StatsCategory()
                objFolderEx.Label = Resources.Content.CMP00001

                ' Both EXCHANGE count entries open the same page. Their encrypted org tokens
                ' differ only in the "&0" or "&1" suffix added to CompanyId before encryption.
                objFolderEx.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                         If(String.IsNullOrEmpty(DIRECTORY_COUNT), "0", DIRECTORY_COUNT),
                                                         "/PCC/Exchange/ExHome.aspx?report=exchangeusagereport&org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                         "material-icons icon-organizations col-teal"))
                objFolderEx.Stats.Add(New StatDetail(Resources.Content.DGN1110429,
                                                         If(String.IsNullOrEmpty(MAILBOX_COUNT), "0", MAILBOX_COUNT),
                                                         "/PCC/Exchange/ExHome.aspx?report=exchangeusagereport&org=" & Utility.EncryptAndUrlEncode(CompanyId & "&1"),
                                                         "material-icons icon-mailboxes col-orange"))

                ' Action entries such as this one pass an empty count string, so only the label
                ' and link carry meaning.
                If (NEW_MAILBOX) Then
                    objFolderEx.Stats.Add(New StatDetail(Resources.Content.MailboxManager,
                                                         "",
                                                         "/RCC/Exchange/MailboxManager.aspx",
                                                         "material-icons icon-mailboxes col-blue"))
                End If
                ' For sub-resellers and resellers the link is left empty instead of pointing at
                ' the SPLA report.
                If (SELLER_EXCH_DETAIL) Then
                    objFolderEx.Stats.Add(New StatDetail(Resources.Content.FAM00138,
                                                         "",
                                                         IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, "", "/PCC/Exchange/ExHome.aspx?report=splareport"),
                                                         "material-icons icon-usage-reports col-dark-grey"))


                End If

                lstStatsCategory.Add(objFolderEx)
            End If


            If (O365_MENU) Then
                Dim objFolderO365 As StatsCategory = New StatsCategory()
                objFolderO365.Label = Resources.Content.O365Menu

                objFolderO365.Stats.Add(New StatDetail(Resources.Content.O365Account,
                                                           If(String.IsNullOrEmpty(O365_ACCOUNT_COUNT), "0", O365_ACCOUNT_COUNT),
                                                           "/RCC/O365/Tenants.aspx",
                                                           "material-icons icon-o365 col-O365"))
                ' The O365 usage report entry is always added when the category is shown, but
                ' resellers get an empty link.
                objFolderO365.Stats.Add(New StatDetail(Resources.Content.O365UsageReport,
                                                           "",
                                                           IIf(currentPage.IsLoggedInAsReseller, "", "/RCC/O365/O365UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0")),
                                                           "material-icons icon-usage-reports col-dark-grey"))
                If (MONTHLY_RESELLER_USAGE_REPORT) Then
                    objFolderO365.Stats.Add(New StatDetail(Resources.Content.MonthlyResellerReport,
                                                           "",
                                                           "/RCC/O365/MonthlyResellerReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                           "material-icons icon-usage-reports col-dark-grey"))
                End If

                If (O365_S_USAGE_REPORT) Then
                    objFolderO365.Stats.Add(New StatDetail(Resources.Content.LicenseUsageReport,
                                                           "",
                                                           "/RCC/O365/LicenseUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                           "material-icons icon-usage-reports col-dark-grey"))
                End If


                lstStatsCategory.Add(objFolderO365)
            End If


            If (VM_MENU) Then
                Dim objFolderVPS As StatsCategory = New StatsCategory()
                objFolderVPS.Label = Resources.Content.strVPS
                ' The label here is the literal "VMs" instead of a resource string.
                objFolderVPS.Stats.Add(New StatDetail("VMs",
                                                      If(String.IsNullOrEmpty(VPS_COUNT), "0", VPS_COUNT),
                                                      "/RCC/VPS/VPSAccounts.aspx",
                                                      "material-icons icon-virtual-machine col-indigo"))
                If (VM_REPORT) Then
                    objFolderVPS.Stats.Add(New StatDetail(Resources.Content.ViewReport,
                                                          "",
                                                          "/RCC/VPS/VPSUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                          "material-icons icon-usage-reports col-dark-grey"))

                End If

                lstStatsCategory.Add(objFolderVPS)
            End If

            If (SKYPE_4B) Then
                Dim objFolderLync As StatsCategory = New StatsCategory()
                objFolderLync.Label = Resources.Content.M0901

                ' Both SKYPE_4B entries point to the same usage report, told apart by "&0" and
                ' "&1" in the encrypted token.
                objFolderLync.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                           If(String.IsNullOrEmpty(LYNC_USER_COUNT), "0", LYNC_USER_COUNT),
                                                           "/RCC/OCS/LyncUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                           "material-icons icon-organizations col-teal"))
                objFolderLync.Stats.Add(New StatDetail(Resources.Content.USM0025,
                                                           If(String.IsNullOrEmpty(LYNC_MONTHLY_USER_COUNT), "0", LYNC_MONTHLY_USER_COUNT),
                                                           "/RCC/OCS/LyncUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&1"),
                                                           "material-icons icon-users col-blue"))
                If (SELLER_LYNC_DETAIL) Then
                    objFolderLync.Stats.Add(New StatDetail(Resources.Content.FAM00138,
                                                           "",
                                                           IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, "", "/PCC/OCS/LyncSPLAReport.aspx"),
                                                           "material-icons icon-usage-reports col-dark-grey"))


                End If
                lstStatsCategory.Add(objFolderLync)
            End If

            If (AD_REPORT) Then
                Dim objFolderDC As StatsCategory = New StatsCategory()
                objFolderDC.Label = Resources.Content.M0104

                objFolderDC.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                         If(String.IsNullOrEmpty(ORGANIZATION_COUNT), "0", ORGANIZATION_COUNT),
                                                         "/PCC/DC/ADHostingUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                         "material-icons icon-active-dir-orgs col-teal"))
                ' The users entry adds "&TI=1" outside the encrypted part of the query string,
                ' after the org token.
                objFolderDC.Stats.Add(New StatDetail(Resources.Content.USM0025,
                                                         If(String.IsNullOrEmpty(USER_COUNT), "0", USER_COUNT),
                                                         "/PCC/DC/ADHostingUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0") & "&TI=1",
                                                         "material-icons icon-users col-blue"))
                lstStatsCategory.Add(objFolderDC)
            End If

            If (SELLER_SP_DETAIL) Then
                Dim objFolderSP As StatsCategory = New StatsCategory()
                objFolderSP.Label = Resources.Content.CMP00002

                objFolderSP.Stats.Add(New StatDetail(Resources.Content.FAM00140,
                                                         If(String.IsNullOrEmpty(WORKFOLDER_COUNT), "0", WORKFOLDER_COUNT),
                                                         "/RCC/SharePoint/SPUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                         "material-icons icon-portal col-green"))
                ' This entry has an empty link, so the user count is shown without navigation. The
                ' CRM user count below is built the same way.
                objFolderSP.Stats.Add(New StatDetail(Resources.Content.USM0025,
                                                         If(String.IsNullOrEmpty(PS_USER_COUNT), "0", PS_USER_COUNT),
                                                         "",
                                                         "material-icons icon-users col-blue"))
                If (SELLER_SPLA_SP_DETAIL) Then
                    objFolderSP.Stats.Add(New StatDetail(Resources.Content.FAM00138,
                                                         "",
                                                         IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, "", "/PCC/SharePoint/SharePointSPLAReport.aspx"),
                                                         "material-icons icon-usage-reports col-dark-grey"))


                End If
                lstStatsCategory.Add(objFolderSP)
            End If


            If (SELLER_CRM_DETAIL) Then
                Dim objFolderCRM As StatsCategory = New StatsCategory()
                objFolderCRM.Label = Resources.Content.M0130

                objFolderCRM.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                          If(String.IsNullOrEmpty(SITE_COUNT), "0", SITE_COUNT),
                                                          "/RCC/CRM/CRMUsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                          "material-icons icon-organizations col-teal"))
                objFolderCRM.Stats.Add(New StatDetail(Resources.Content.USM0025,
                                                          If(String.IsNullOrEmpty(SHAREPOINT_PS_USER_COUNT), "0", SHAREPOINT_PS_USER_COUNT),
                                                          "",
                                                          "material-icons icon-users col-blue"))

                If (SELLER_CRM_SPLA_DETAIL) Then
                    objFolderCRM.Stats.Add(New StatDetail(Resources.Content.FAM00138,
                                                           "",
                                                           IIf(currentPage.IsSubReseller Or currentPage.IsLoggedInAsReseller, "", "/PCC/CRM/CRMSPLAReport.aspx"),
                                                           "material-icons icon-usage-reports col-dark-grey"))


                End If

                lstStatsCategory.Add(objFolderCRM)
            End If

            If (WF_REPORT) Then
                Dim objFolderWorkFolders As StatsCategory = New StatsCategory()
                objFolderWorkFolders.Label = Resources.Content.Workfolder

                ' Work-folder entries use a plain T=0 or T=1 query parameter and carry no
                ' encrypted company token.
                objFolderWorkFolders.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                          If(String.IsNullOrEmpty(WF_HOSTING_ACCOUNT_COUNT), "0", WF_HOSTING_ACCOUNT_COUNT),
                                                          "/RCC/Workfolders/UsageReport.aspx?T=0",
                                                          "material-icons icon-organizations col-amber"))
                objFolderWorkFolders.Stats.Add(New StatDetail(Resources.Content.Workfolders,
                                                          If(String.IsNullOrEmpty(SHAREWORK_FOLDERS_COUNT), "0", SHAREWORK_FOLDERS_COUNT),
                                                          "/RCC/Workfolders/UsageReport.aspx?T=1",
                                                          "material-icons icon-mailboxes col-amber"))

                lstStatsCategory.Add(objFolderWorkFolders)
            End If


            If (RDS_MENU) Then
                Dim objFolderRDS As StatsCategory = New StatsCategory()
                objFolderRDS.Label = Resources.Content.RDSHosting
                ' The RDS category has a single entry, the organization count, linking to the
                ' accounts list without any company token.
                objFolderRDS.Stats.Add(New StatDetail(Resources.Content.MD203,
                                                         If(String.IsNullOrEmpty(RDS_ORGANIZATION_COUNT), "0", RDS_ORGANIZATION_COUNT),
                                                         "/RCC/RDS/RDSAccounts.aspx",
                                                         "material-icons icon-virtual-machine col-indigo"))
                lstStatsCategory.Add(objFolderRDS)
            End If


            If (SIP_REPORT) Then
                Dim objFolderSIP As StatsCategory = New StatsCategory()
                objFolderSIP.Label = Resources.Content.GarvaVanCommunication

                ' SIP and hosted voice use the same label resource, DEV10041, for their account
                ' counts.
                objFolderSIP.Stats.Add(New StatDetail(Resources.Content.DEV10041,
                                                          If(String.IsNullOrEmpty(SIP_ACCOUNT_COUNT), "0", SIP_ACCOUNT_COUNT),
                                                          "/RCC/Voice/Accounts.aspx",
                                                          "material-icons icon-sip-trunking col-cyan"))


                lstStatsCategory.Add(objFolderSIP)
            End If


            If (HOSTED_VOICE_MENU) Then
                Dim objFolderHostedVoice As StatsCategory = New StatsCategory()
                objFolderHostedVoice.Label = Resources.Content.strHostedVoice

                objFolderHostedVoice.Stats.Add(New StatDetail(Resources.Content.DEV10041,
                                                              If(String.IsNullOrEmpty(HOSTED_VOICE_ACCOUNTS_COUNT), "0", HOSTED_VOICE_ACCOUNTS_COUNT),
                                                              "/RCC/HostedVoice/Accounts.aspx",
                                                              "material-icons icon-hosted-voice col-cyan"))

                lstStatsCategory.Add(objFolderHostedVoice)
            End If


            If (SELLER_STORAGE_DETAIL) Then
                Dim objFolderHostmatic As StatsCategory = New StatsCategory()
                objFolderHostmatic.Label = Resources.Content.CM00013
                ' Sub-resellers get this category without the two count entries. It then holds
                ' only the report entry, if HOSTMATIC_USAGE_REPORT survived, or no entries at all.
                If Not currentPage.IsSubReseller Then
                    objFolderHostmatic.Stats.Add(New StatDetail(Resources.Content.String288,
                                                          If(String.IsNullOrEmpty(WEB_USAGE_COUNT), "0", WEB_USAGE_COUNT),
                                                          IIf(currentPage.IsSubReseller, "", "/RCC/Hostmatic/UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0")),
                                                          "material-icons icon-domain col-red"))

                    objFolderHostmatic.Stats.Add(New StatDetail(Resources.Content.PleskDomains,
                                                          If(String.IsNullOrEmpty(PLESK_DOMAIN_COUNT), "0", PLESK_DOMAIN_COUNT),
                                                          IIf(currentPage.IsSubReseller, "", "/RCC/Hostmatic/UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0")),
                                                          "material-icons icon-domain col-cyan"))

                End If


                ' The report entry is independent of sub-reseller status, but requires a super
                ' admin who is neither a customer nor a reseller.
                If (HOSTMATIC_USAGE_REPORT) Then
                    objFolderHostmatic.Stats.Add(New StatDetail(Resources.Content.ViewReport,
                                                                "",
                                                                "/RCC/Hostmatic/UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0"),
                                                                "material-icons icon-usage-reports col-dark-grey"))

                End If
                lstStatsCategory.Add(objFolderHostmatic)

            End If

            If (SELLER_ACCOUNT_DETAIL) Then
                Dim objFolderPanel As StatsCategory = New StatsCategory()
                objFolderPanel.Label = Resources.Content.String49

                ' For sub-resellers nothing is added inside this category, so it is appended with
                ' only its label.
                If Not currentPage.IsSubReseller Then
                    objFolderPanel.Stats.Add(New StatDetail(Resources.Content.String49,
                                                                If(String.IsNullOrEmpty(MYSQL_COUNT), "0", MYSQL_COUNT),
                                                                IIf(currentPage.IsSubReseller, "", "/RCC/Hostmatic/UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0") & "&TI=2"),
                                                                "material-icons icon-domain col-red"))
                    objFolderPanel.Stats.Add(New StatDetail(Resources.Content.SMI0434,
                                                               If(String.IsNullOrEmpty(MYSQL_USER_COUNT), "0", MYSQL_USER_COUNT),
                                                               IIf(currentPage.IsSubReseller, "", "/RCC/Hostmatic/UsageReport.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0") & "&TI=2"),
                                                               "material-icons icon-domain col-cyan"))
                End If


                lstStatsCategory.Add(objFolderPanel)
            End If

            If (DOMAIN_REPORT) Then
                Dim objFolderDR As StatsCategory = New StatsCategory()
                objFolderDR.Label = Resources.Content.CM00007

                ' The link is empty for sub-resellers; the domain count is still shown.
                objFolderDR.Stats.Add(New StatDetail(Resources.Content.String345,
                                                         If(String.IsNullOrEmpty(DOMAIN_COUNT), "0", DOMAIN_COUNT),
                                                         IIf(currentPage.IsSubReseller, "", "/RCC/Domain/UsageReports.aspx?org=" & Utility.EncryptAndUrlEncode(CompanyId & "&0")),
                                                         "material-icons icon-domain col-indigo"))


                lstStatsCategory.Add(objFolderDR)
            End If

            ' The three entries here share one page. The reseller count appears only when
            ' QUOTA_RESELLER_DETAIL survived, so most viewers see just the customer count and the
            ' report link.
            If (QUOTA_OVERUSED_REPORT) Then
                Dim OverUsedCoun As StatsCategory = New StatsCategory()
                OverUsedCoun.Label = Resources.Content.QuotaOverUsed
                If (QUOTA_RESELLER_DETAIL) Then
                    OverUsedCoun.Stats.Add(New StatDetail(Resources.Content.SMI759,
                                                         If(String.IsNullOrEmpty(RESELLER_OVERUSED_COUNT), "0", RESELLER_OVERUSED_COUNT),
                                                         "/RCC/System/QuotaOverUsedReport.aspx",
                                                         "material-icons icon-resellers col-blue"))
                End If

                OverUsedCoun.Stats.Add(New StatDetail(Resources.Content.SMI758,
                                                            If(String.IsNullOrEmpty(CUSTOMER_OVERUSED_COUNT), "0", CUSTOMER_OVERUSED_COUNT),
                                                            "/RCC/System/QuotaOverUsedReport.aspx",
                                                            "material-icons icon-client col-lime"))

                OverUsedCoun.Stats.Add(New StatDetail(Resources.Content.FAM00222,
                                                        "",
                                                        "/RCC/System/QuotaOverUsedReport.aspx",
                                                        "material-icons icon-quota-usage col-dark-grey"))

                lstStatsCategory.Add(OverUsedCoun)
            End If


            ' If every flag ended False, the list is returned empty instead of Nothing.
            Return lstStatsCategory
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
