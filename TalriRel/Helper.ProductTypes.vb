' Decides which product types, action types and Exchange server groups a user may choose, and
' fills a DropDownList with them or returns them as JSON shaped {show, initialValue, items:[{text,
' value}]}. Product types come from three sources: the package-type table (active rows only), the
' modules enabled for the company or for a customer, and the session's access templates. A
' customer id other than "0" selects the customer's module set. When no access template set
' exists, every enabled module passes. Module sets are cached in session state, so later calls
' reuse the first load. Further helpers add a purchase button to quota error messages, disable
' tabs for suspended subscriptions and find accordion pane positions.
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DBCore.Constants
Imports RendaVik.TalriRel.RemoteServer.RemoteServer
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports AjaxControlToolkit
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Class Helper

    ''' <summary>
    ''' Returns ErrorMessage with a "Purchase More" button link added, or returns it unchanged when
    ''' no purchase URL can be resolved. The incoming LoggedInAsCustomer argument is always replaced
    ''' by the session's login state before it is used.
    ''' </summary>
    Public Shared Function AppendPurchaseMoreLinkToQuotaErrorMessage(ByVal ErrorMessage As String, ByVal CustomerId As String, ByVal SubscriptionId As String, ByVal PackageTypeId As String, ByVal LoggedInAsCustomer As Boolean) As String
        Dim PurchaseMoreLinkUrl As String
        ' CC is the session company id; company "1" takes separate branches below.
        Dim CC As String = CType(Current.Session("CompanyId"), String)
        LoggedInAsCustomer = IsLoggedInAsCustomer()
        If CC <> "1" Then
            Try
                Dim drSubs As SqlDataReader = Clients.GetCustomerByCustomerId(CustomerId)
                drSubs.Read()
                ' When the current company owns this customer, the link is built for the owner's
                ' view and not the customer's. Any failure while reading the customer is ignored
                ' and leaves the session-based flag as it was.
                If drSubs("OwnerId") = CC Then LoggedInAsCustomer = False
                drSubs.Close()
            Catch ex As Exception
            End Try
        End If
        ' A company-level external link, when set, takes precedence over every built-in page
        ' chosen below.
        Using dr As SqlDataReader = SystemSettings.GetCompany(CType(Current.Session("CompanyId"), String))
            dr.Read()
            PurchaseMoreLinkUrl = dr("PurchaseResourcesExternalLink")
            dr.Close()
        End Using
        If String.IsNullOrEmpty(PurchaseMoreLinkUrl) Then
            ' Fallback order: a customer whose access template allows buying gets the client
            ' subscribe page; staff of a company other than "1" get the RCC subscription page only
            ' if the company's template allows it; staff of company "1" always get the RCC page.
            ' Otherwise the URL stays empty and no button is added.
            If LoggedInAsCustomer AndAlso SystemSettings.GetAccessTemplatePermission(CustomerId, "0", "ClientCanBuyServicesinCCC") Then
                PurchaseMoreLinkUrl = CType(Current.CurrentHandler, Page).ResolveUrl("~/Client/SubscribeService.aspx")
            ElseIf Not LoggedInAsCustomer AndAlso CC <> 1 AndAlso SystemSettings.GetAccessTemplatePermission(CC, "1", "ClientCanBuyServicesinCCC") Then
                PurchaseMoreLinkUrl = CType(Current.CurrentHandler, Page).ResolveUrl("~/RCC/Clients/ServiceSubscription.aspx?Sub=1")
            ElseIf Not LoggedInAsCustomer AndAlso CC = 1 Then
                PurchaseMoreLinkUrl = CType(Current.CurrentHandler, Page).ResolveUrl("~/RCC/Clients/ServiceSubscription.aspx?Sub=1")
            End If
        End If

        If Not String.IsNullOrEmpty(PurchaseMoreLinkUrl) Then
            ' The separator depends on whether a query string already exists. For example,
            ' "/RCC/Clients/ServiceSubscription.aspx?Sub=1" becomes
            ' "...?Sub=1&SvcTypeId=5&SubsId=9&CustId=3&CID=3". A URL ending in "/" has it trimmed
            ' before "?" is appended. CustomerId is written twice, under two parameter names.
            If PurchaseMoreLinkUrl.Contains("?") Then
                PurchaseMoreLinkUrl = PurchaseMoreLinkUrl.TrimEnd("/"c) & "&SvcTypeId=" & PackageTypeId & "&SubsId=" & _
                    SubscriptionId & "&CustId=" & CustomerId & "&CID=" & CustomerId
            Else
                PurchaseMoreLinkUrl = PurchaseMoreLinkUrl.TrimEnd("/"c) & "?SvcTypeId=" & PackageTypeId & "&SubsId=" & _
                    SubscriptionId & "&CustId=" & CustomerId & "&CID=" & CustomerId
            End If
            ' Provider logins always get the button. Other logins get it only when the session
            ' access templates allow add-on purchases.
            If Not IsLoggedInAsProvider() Then
                If CustomerAccessTemplates.AddonsPurchaseAllowedinCCC Then
                    If String.IsNullOrEmpty(ErrorMessage) Then
                        ' An empty message becomes the button alone; otherwise the button follows
                        ' the text after a non-breaking space.
                        ErrorMessage = "<a href='" & PurchaseMoreLinkUrl & "' target='_blank' class='btn btn-primary waves-effect'>" & Resources.Content.PurchaseMore & "</a>"
                    Else
                        ErrorMessage &= "&nbsp;<a href='" & PurchaseMoreLinkUrl & "' target='_blank' class='btn btn-primary waves-effect'>" & Resources.Content.PurchaseMore & "</a>"
                    End If
                End If
            Else
                If String.IsNullOrEmpty(ErrorMessage) Then
                    ErrorMessage = "<a href='" & PurchaseMoreLinkUrl & "' target='_blank' class='btn btn-primary waves-effect'>" & Resources.Content.PurchaseMore & "</a>"
                Else
                    ErrorMessage &= "&nbsp;<a href='" & PurchaseMoreLinkUrl & "' target='_blank' class='btn btn-primary waves-effect'>" & Resources.Content.PurchaseMore & "</a>"
                End If
            End If
        End If
        Return ErrorMessage
    End Function

    ''' <summary>
    ''' Returns the company's module set, built once per session and stored under a key that
    ''' includes CompanyId. A later call for the same company returns that same cached instance.
    ''' </summary>
    Public Shared Function GetModuleInfo(ByVal CompanyId As String) As ModuleInfo
        Dim ModuleInfo As ModuleInfo = Nothing

        If Current.Session("CompanyModulesInfo" & CompanyId) IsNot Nothing Then
            ModuleInfo = CType(Current.Session("CompanyModulesInfo" & CompanyId), ModuleInfo)
        Else
            ModuleInfo = New ModuleInfo(CompanyId)
            Current.Session("CompanyModulesInfo" & CompanyId) = ModuleInfo
        End If
        Return ModuleInfo
    End Function

    ''' <summary>
    ''' Builds the customer's module set from a clone of the company set, so customer-specific
    ''' loading leaves the cached company object unchanged. The result is stored under one fixed
    ''' session key that ignores CompanyId and CustomerId. Later calls therefore return the first
    ''' customer's set, whatever ids they pass.
    ''' </summary>
    Public Shared Function GetModuleInfoForEndCustomer(ByVal CompanyId As String, ByVal CustomerId As String) As ModuleInfo
        Dim ModuleInfo As ModuleInfo = Nothing

        If Current.Session("CustomerModulesInfo") IsNot Nothing Then
            ModuleInfo = CType(Current.Session("CustomerModulesInfo"), ModuleInfo)
        Else
            Dim CompanyModuleInfo As ModuleInfo = GetModuleInfo(CompanyId)
            ModuleInfo = CompanyModuleInfo.GetClone()
            ModuleInfo.LoadCustomerModuleInfo(CompanyId, CustomerId)
            Current.Session("CustomerModulesInfo") = ModuleInfo
        End If
        Return ModuleInfo
    End Function


    ''' <summary>
    ''' Returns the zero-based position of the pane among visible panes only, matching on either ID
    ''' or ClientID. Example: with panes A (hidden), B and C visible, looking up C gives 1. If
    ''' nothing matches, the result equals the count of visible panes.
    ''' </summary>
    Public Shared Function GetAccordionPaneIndex(ByVal acc As Accordion, ByVal PaneID As String) As Integer
        Dim k As Integer = 0

        For Each pn As AccordionPane In acc.Panes
            If pn.Visible = True Then
                If pn.ID = PaneID Or pn.ClientID = PaneID Then
                    Exit For
                Else
                    k = k + 1
                End If
            End If
        Next
        Return k
    End Function

    ''' <summary>
    ''' Status "1" and "5" count as not suspended. Any other status keeps the first tab enabled and
    ''' disables every later tab. Returns whether that happened. TabsContainer is only modified,
    ''' never replaced.
    ''' </summary>
    Public Shared Function HideManagementTabsIfSubscriptionSuspended(ByVal Status As String, ByRef TabsContainer As TabContainer) As Boolean
        Dim IsSuspend As Boolean = True
        Dim isSubscriptionSuspended As Boolean = False
        If Not (Status = "1" Or Status = "5") Then
            isSubscriptionSuspended = True
            For Each Tab As TabPanel In TabsContainer.Tabs
                ' IsSuspend is True only on the first pass, so the first tab is skipped. Example:
                ' with three tabs and status "2", tabs 2 and 3 are disabled.
                If Not IsSuspend Then
                    Tab.Enabled = False
                End If
                IsSuspend = False
            Next
        End If
        Return isSubscriptionSuspended
    End Function

    ''' <summary>
    ''' Adds the allowed product types to Ddl, sorted by text, without clearing items already there.
    ''' The Show* flags can only narrow the list; they never add a type whose module is disabled.
    ''' </summary>
    Public Shared Sub FillProductTypes(ByVal Ddl As DropDownList, ByVal ShowActiveDirectoryType As Boolean, ByVal ShowMiscProductType As Boolean, _
                                       ByVal ShowDedicatedHostingType As Boolean, ByVal ShowSSLProductType As Boolean, ByVal ShowDomainNameProductType As Boolean, _
                                       ByVal CompanyId As String, Optional ByVal CustomerId As String = "0")
        Dim modinfo As ModuleInfo = Nothing

        ' The default "0" means no customer, so the company-level module set is used.
        If CustomerId <> "0" Then
            modinfo = GetModuleInfoForEndCustomer(CompanyId, CustomerId)
        Else
            modinfo = GetModuleInfo(CompanyId)
        End If
        ' A Nothing value here means no access template restriction applies, so each module check
        ' reduces to "module enabled".
        Dim ATs As AccessTemplates = CustomerAccessTemplates
        Dim PackageTypesDT As DataTable = RendaVik.TalriRel.DBCore.Products.GetPackageTypesDT()
        For Each dr As DataRow In PackageTypesDT.Rows
            Dim AddTypeInDDL As Boolean = False
            ' Inactive package types and type ids not listed below keep AddTypeInDDL False and are
            ' skipped.
            If dr("IsActive") = True Then
                Select Case dr("PackageTypeId")

                    Case Constants.PackageTypes.EXCHANGE_PLAN
                        If modinfo.IsExchangeEnabled Then
                            ' Pattern shared by the managed types: the module must be enabled, and
                            ' if templates exist, the matching template permission must also be
                            ' set.
                            If Not ATs Is Nothing Then
                                If ATs.ExchManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.WorkFolderHosting
                        If modinfo.IsWorkFolderEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.WorkfolderHostingManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.RDS
                        If modinfo.IsRDSEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.RDSManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.Lync
                        If modinfo.IsLyncEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowLyncManage Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.SharePoint
                        If modinfo.IsSharePointEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowSPManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.CRM
                        If modinfo.IsCRMEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowCRMManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.VPS
                        If modinfo.IsVPSEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowVPSManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.Office365
                        If modinfo.IsOffice365Enabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowO365Management Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.ActiveDirectory
                        ' Active Directory needs the caller's flag plus two template permissions,
                        ' both manage and group action.
                        If modinfo.IsActiveDirectoryEnabled AndAlso ShowActiveDirectoryType Then
                            If Not ATs Is Nothing Then
                                If ATs.ADManage AndAlso ATs.AllowToManageADGroupAction Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    ' These hosting types check only module state and caller flags, never access
                    ' templates.
                    Case Constants.PackageTypes.WindowsHosting
                        AddTypeInDDL = modinfo.IsWebHostingEnabled

                    Case Constants.PackageTypes.MiscHosting
                        AddTypeInDDL = modinfo.IsMiscHostingEnabled AndAlso ShowMiscProductType

                    Case Constants.PackageTypes.DedicatedHosting
                        AddTypeInDDL = modinfo.IsDedicatedHostingEnabled AndAlso ShowDedicatedHostingType

                    Case Constants.PackageTypes.SSLCertificate
                        ' SSL certificates depend on the web hosting module; they have no module
                        ' flag of their own.
                        AddTypeInDDL = modinfo.IsWebHostingEnabled AndAlso ShowSSLProductType

                    Case Constants.PackageTypes.DomainNames
                        AddTypeInDDL = modinfo.IsDomainRegistrationEnabled AndAlso ShowDomainNameProductType

                    Case Constants.PackageTypes.Voice
                        AddTypeInDDL = modinfo.IsHostedVoiceEnabled

                    Case Constants.PackageTypes.SIP
                        If modinfo.IsSIPHostingEnabled Then
                            If ATs IsNot Nothing Then
                                If ATs.SIPManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                End Select
            End If

            If AddTypeInDDL Then
                ' Display text is looked up in the content resources by the row's Trans_Id key;
                ' the value is the package type id as a string.
                Ddl.Items.Add(New ListItem(Resources.Content.ResourceManager.GetString(CType(dr("Trans_Id"), String)), _
                                           CType(dr("PackageTypeId"), String)))
            End If
        Next

        RendaVik.TalriRel.Utility.Utility.SortDDLByText(Ddl)
        ' Clearing the selection before the reorder below stops a previously selected item from
        ' staying selected.
        Ddl.SelectedIndex = -1

        Try
            ' An existing item with value "0" is moved to the top and relabelled as the "select
            ' product type" prompt. If none exists, no prompt is added. Any exception from this
            ' block, including the selection step, is ignored.
            Dim li As ListItem = Ddl.Items.FindByValue("0")
            If li IsNot Nothing Then
                Ddl.Items.Remove(li)
                li.Text = Resources.Content.SelectProductType
                li.Value = "0"
                Ddl.Items.Insert(0, li)
            End If
            Ddl.SelectedValue = "0"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same filtering rules as FillProductTypes but returns JSON. A "-1" prompt item
    ''' always comes first and matches initialValue. A CustomerId of "0" selects the company module
    ''' set.
    ''' </summary>
    Public Shared Function FillProductTypesJSON(ByVal ShowActiveDirectoryType As Boolean, ByVal ShowMiscProductType As Boolean, _
                                       ByVal ShowDedicatedHostingType As Boolean, ByVal ShowSSLProductType As Boolean, ByVal ShowDomainNameProductType As Boolean, _
                                       ByVal CompanyId As String, ByVal CustomerId As String) As String
        Dim show As Boolean = True
        Dim initialValue As String = "-1"
        Dim root As [JObject] = New [JObject]()
        Dim itemsCount As [JArray] = New [JArray]()
        Dim modinfo As ModuleInfo = Nothing
        If CustomerId <> "0" Then
            modinfo = GetModuleInfoForEndCustomer(CompanyId, CustomerId)
        Else
            modinfo = GetModuleInfo(CompanyId)
        End If
        ' The prompt item is added before the loop, so the JSON list is never empty and keeps
        ' table order with no sorting.
        itemsCount.Add(New [JObject](New [JProperty]("text", Resources.Content.SelectProductType), New [JProperty]("value", "-1")))

        Dim ATs As AccessTemplates = CustomerAccessTemplates
        Dim PackageTypesDT As DataTable = RendaVik.TalriRel.DBCore.Products.GetPackageTypesDT()
        For Each dr As DataRow In PackageTypesDT.Rows
            Dim AddTypeInDDL As Boolean = False
            If dr("IsActive") = True Then
                Select Case dr("PackageTypeId")

                    Case Constants.PackageTypes.EXCHANGE_PLAN
                        If modinfo.IsExchangeEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.ExchManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.WorkFolderHosting
                        If modinfo.IsWorkFolderEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.WorkfolderHostingManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.RDS
                        If modinfo.IsRDSEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.RDSManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.Lync
                        If modinfo.IsLyncEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowLyncManage Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.SharePoint
                        If modinfo.IsSharePointEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowSPManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.CRM
                        If modinfo.IsCRMEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowCRMManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.VPS
                        If modinfo.IsVPSEnabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowVPSManagement Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.Office365
                        If modinfo.IsOffice365Enabled Then
                            If Not ATs Is Nothing Then
                                If ATs.AllowO365Management Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.ActiveDirectory
                        If modinfo.IsActiveDirectoryEnabled AndAlso ShowActiveDirectoryType Then
                            If Not ATs Is Nothing Then
                                If ATs.ADManage AndAlso ATs.AllowToManageADGroupAction Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                    Case Constants.PackageTypes.WindowsHosting
                        AddTypeInDDL = modinfo.IsWebHostingEnabled

                    Case Constants.PackageTypes.MiscHosting
                        AddTypeInDDL = modinfo.IsMiscHostingEnabled AndAlso ShowMiscProductType

                    Case Constants.PackageTypes.DedicatedHosting
                        AddTypeInDDL = modinfo.IsDedicatedHostingEnabled AndAlso ShowDedicatedHostingType

                    Case Constants.PackageTypes.SSLCertificate
                        AddTypeInDDL = modinfo.IsWebHostingEnabled AndAlso ShowSSLProductType

                    Case Constants.PackageTypes.DomainNames
                        AddTypeInDDL = modinfo.IsDomainRegistrationEnabled AndAlso ShowDomainNameProductType

                    Case Constants.PackageTypes.Voice
                        AddTypeInDDL = modinfo.IsHostedVoiceEnabled

                    Case Constants.PackageTypes.SIP
                        If modinfo.IsSIPHostingEnabled Then
                            If ATs IsNot Nothing Then
                                If ATs.SIPManageAllowed Then AddTypeInDDL = True
                            Else
                                AddTypeInDDL = True
                            End If
                        End If

                End Select
            End If

            If AddTypeInDDL Then
                ' The value is the raw column value, so its JSON type follows the database column
                ' and is not forced to a string.
                itemsCount.Add(New [JObject](New [JProperty]("text", Resources.Content.ResourceManager.GetString(dr("Trans_Id"))), New [JProperty]("value", dr("PackageTypeId"))))
            End If
        Next

        ' Example output:
        ' {"show":true,"initialValue":"-1","items":[{"text":"Select...","value":"-1"}, ...]}.
        root.Add(New [JProperty]("show", show))
        root.Add(New [JProperty]("initialValue", initialValue))
        root.Add(New [JProperty]("items", itemsCount))
        Return JsonConvert.SerializeObject(root)
    End Function
    ''' <summary>
    ''' Returns action types for a package type as JSON, headed by a "-1" prompt. Package type "-1"
    ''' yields only the prompt. Package type "21" uses the Office 365 group actions instead of
    ''' GetActionTypes.
    ''' </summary>
    Public Shared Function FillActionTypesJSON(ByVal PackageTypeId As String) As String
        Dim JSONString As String
        Dim show As Boolean = True
        Dim initialValue As String = "-1"
        Dim root As [JObject] = New [JObject]()
        Dim itemsCount As [JArray] = New [JArray]()
        Dim modinfo As ModuleInfo = Nothing
        itemsCount.Add(New [JObject](New [JProperty]("text", Resources.Content.strSelectActionType), New [JProperty]("value", "-1")))
        If PackageTypeId.Equals("-1") = False AndAlso PackageTypeId.Equals("21") = False Then
            Dim ActionTypesLst As List(Of ListItem) = GetActionTypes(PackageTypeId)
            ' Types 1 and 10 share one action list split into value ranges: 1 keeps actions 1-100
            ' and 10 keeps 101-200. Other types keep the full list. The string values are compared
            ' numerically through late binding.
            If PackageTypeId = 1 Then
                ActionTypesLst = ActionTypesLst.FindAll(Function(x) x.Value >= 1 And x.Value <= 100)
            ElseIf PackageTypeId = 10 Then
                ActionTypesLst = ActionTypesLst.FindAll(Function(x) x.Value >= 101 And x.Value <= 200)
            End If
            If ActionTypesLst.Count > 0 Then
                For Each lstItem As ListItem In ActionTypesLst
                    itemsCount.Add(New [JObject](New [JProperty]("text", lstItem.Text), New [JProperty]("value", lstItem.Value)))
                Next
            End If
        ElseIf PackageTypeId = 21 Then
            ' Entries whose text is "-1" or "none" (any case) are dropped, and the "{1}"
            ' placeholder is stripped from the remaining texts.
            Dim ActionTypesLst As List(Of ListItem) = GetOffice365GroupActionTypes()
            If ActionTypesLst.Count > 0 Then
                For Each lstItem As ListItem In ActionTypesLst
                    If (lstItem.Text.ToLower().Equals("-1") = False And lstItem.Text.ToLower().Equals("none") = False) Then
                        itemsCount.Add(New [JObject](New [JProperty]("text", lstItem.Text.Replace("{1}", "")), New [JProperty]("value", lstItem.Value)))
                    End If
                Next
            End If

        End If
        root.Add(New [JProperty]("show", show))
        root.Add(New [JProperty]("initialValue", initialValue))
        root.Add(New [JProperty]("items", itemsCount))
        JSONString = JsonConvert.SerializeObject(root)
        Return JSONString
    End Function


    ''' <summary>
    ''' Lists Exchange server groups as JSON with initialValue "0" and no prompt item.
    ''' AdvanceManagement switches the ProviderId filter.
    ''' </summary>
    Public Shared Function FillExchServerGroupsJSON(ByVal AdvanceManagement As Boolean) As String
        Dim show As Boolean = True
        Dim initialValue As String = "0"
        Dim root As [JObject] = New [JObject]()
        Dim itemsCount As [JArray] = New [JArray]()
        Dim modinfo As ModuleInfo = Nothing

        Dim drServers As SqlDataReader = Exchange2007.Standalone.GetAllExchangeServerGroups()
        While drServers.Read()
            ' In normal mode, any ProviderId except 2 is kept; in advanced mode, only ProviderId 5
            ' and above. Example: ProviderId 3 appears only in normal mode, 6 in both modes, and 2
            ' in neither.
            If ((drServers("ProviderId") <> "2") AndAlso (Not AdvanceManagement)) OrElse (AdvanceManagement AndAlso (drServers("ProviderId") >= 5)) Then
                itemsCount.Add(New JObject(New JProperty("text", drServers.Item("ServerGroupName")), New JProperty("value", drServers.Item("ServerGroupId"))))
            End If
        End While
        ' The reader is closed once all rows are read, before the JSON is built.
        drServers.Close()
        root.Add(New [JProperty]("show", show))
        root.Add(New [JProperty]("initialValue", initialValue))
        root.Add(New [JProperty]("items", itemsCount))

        Return JsonConvert.SerializeObject(root)
    End Function
End Class
