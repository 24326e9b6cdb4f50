' Shared helpers on the partial Helper class fill ASP.NET drop-down lists, turn Office 365 service
' responses into text for display, select accordion panes, check a reseller's Active Directory
' domain and build a PayPal checkout page. FillSpecificProductTypes decides which product types
' appear by combining three inputs: the active package-type table, the module flags for the
' company or end customer, and the current customer access template. The two message methods map
' response codes or line prefixes to localized strings from Resources.Content, and fall back to
' the raw text the caller passes in. The drop-down fillers use items with value 0 or -1 to stand
' for the no-choice state: the sub-reseller fillers add them, and the product-type filler moves
' existing ones to the top. None of these methods keep fields of their own, so calls can come in
' any order.
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Resources
Imports Content = Resources.Content
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions.CustomExtension

Partial Public Class Helper

#Region "Public Methods"

#Region "DropDowns"
    ''' <summary>
    ''' Adds to Ddl one item for each active package type that the caller asked for, that the module
    ''' allows and that the access template permits. The list is never cleared, so items already in
    ''' Ddl stay. ProductType must be a comma list wrapped in commas, such as ",3,16,", so that
    ''' Contains(",16,") matches id 16 and not 116. A CustomerId of "0", the default, means the
    ''' company itself.
    ''' </summary>
    Public Shared Sub FillSpecificProductTypes(Ddl As DropDownList, ProductType As String, CompanyId As String, Optional CustomerId As String = "0")
        ' A non-zero CustomerId reads the module flags for that end customer within the company;
        ' otherwise the company's own flags are used.
        Dim obj As ModuleInfo = Nothing

        If CustomerId <> "0" Then
            obj = Helper.GetModuleInfoForEndCustomer(CompanyId, CustomerId)
        Else
            obj = Helper.GetModuleInfo(CompanyId)
        End If

        ' When no access template is set, each service type depends on the module flags alone;
        ' when one is set, its matching permission must also be true.
        Dim CustomerAccessTemplate As AccessTemplates = Helper.CustomerAccessTemplates

        ' Each row supplies PackageTypeId, IsActive, and Trans_Id, the resource key used as the
        ' display text.
        For Each dr As DataRow In Products.GetPackageTypesDT().Rows
            Dim flag As Boolean = False

            ' Inactive package types are skipped, which leaves flag False.
            If dr("IsActive") = True Then
                Select Case dr("PackageTypeId")
                    ' Example: with ProductType ",16," and IsExchangeEnabled True, a template
                    ' whose ExchManagement is False gives flag False, and no template gives True.
                    ' The service cases below follow the same three checks, each with its own id
                    ' and permission.
                    Case Constants.PackageTypes.Exchange
                        If ProductType.Contains(",16,") Then
                            If obj.IsExchangeEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.ExchManagement Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.WorkFolder
                        If ProductType.Contains(",23,") Then
                            If obj.IsWorkFolderEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.WorkfolderHostingManageAllowed Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.RDS
                        If ProductType.Contains(",22,") Then
                            If obj.IsRDSEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.RDSManageAllowed Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.Lync
                        If ProductType.Contains(",18,") Then
                            If obj.IsLyncEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.AllowLyncManage Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.SharePoint
                        If ProductType.Contains(",17,") Then
                            If obj.IsSharePointEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.AllowSPManagement Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.CRM
                        If ProductType.Contains(",14,") Then
                            If obj.IsCRMEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.AllowCRMManagement Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.VPS
                        If ProductType.Contains(",19,") Then
                            If obj.IsVPSEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.AllowVPSManagement Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.Office365
                        If ProductType.Contains(",21,") Then
                            If obj.IsOffice365Enabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.AllowO365Management Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If
                    Case Constants.PackageTypes.ActiveDirectory
                        If ProductType.Contains(",3,") Then
                            If obj.IsActiveDirectoryEnabled Then

                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.ADManage Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If

                    ' The hosting and domain types below check only the module flag and ignore the
                    ' access template; the Windows DNS and Windows mail types both follow
                    ' IsWebHostingEnabled.
                    Case Constants.PackageTypes.DNSHostingWindowsBased
                        If ProductType.Contains(",1,") Then
                            flag = obj.IsWebHostingEnabled
                        End If
                    Case Constants.PackageTypes.DNSHostingLinuxBased
                        If ProductType.Contains(",2,") Then
                            flag = obj.IsMiscHostingEnabled
                        End If
                    Case Constants.PackageTypes.dedicateHosting
                        If ProductType.Contains(",5,") Then
                            flag = obj.IsDedicatedHostingEnabled
                        End If
                    Case Constants.PackageTypes.MailHostingWindowsBased
                        If ProductType.Contains(",8,") Then
                            flag = obj.IsWebHostingEnabled
                        End If
                    Case Constants.PackageTypes.DomainRegistration
                        If ProductType.Contains(",10,") Then
                            flag = obj.IsDomainRegistrationEnabled
                        End If
                    ' SIP hosting goes back to the full three checks: id 24, the module flag, and
                    ' SIPManageAllowed when a template exists.
                    Case Constants.PackageTypes.SIPHosting
                        If ProductType.Contains(",24,") Then
                            If obj.IsSIPHostingEnabled Then
                                If CustomerAccessTemplate IsNot Nothing Then
                                    If CustomerAccessTemplate.SIPManageAllowed Then
                                        flag = True
                                    End If
                                Else
                                    flag = True
                                End If
                            End If
                        End If

                End Select
            End If


            If flag = True Then
                ' The item text is looked up in Resources.Content by the row's Trans_Id key, and
                ' the item value is the PackageTypeId.
                Ddl.Items.Add(New ListItem(Content.ResourceManager.GetString(dr("Trans_Id")), dr("PackageTypeId")))
            End If
        Next
        ' Sorting runs before the placeholder handling so the placeholders can be moved back to
        ' the top afterwards; SelectedIndex -1 clears any earlier selection.
        Utility.SortDDLByText(Ddl)
        Ddl.SelectedIndex = -1

        ' If an item with value "0" already exists, it is renamed to the select-a-product-type
        ' prompt, moved to index 0 and selected. Setting SelectedValue to a value that is not in a
        ' populated list throws in ASP.NET, and the empty Catch lets the method carry on to the
        ' next block.
        Try
            Dim item As ListItem = Ddl.Items.FindByValue("0")
            If Not item Is Nothing Then
                Ddl.Items.Remove(item)
                item.Text = Content.SelectProductType
                item.Value = "0"
                Ddl.Items.Insert(0, item)
            End If
            Ddl.SelectedValue = "0"
        Catch ex As Exception

        End Try

        ' The -1 block runs second, so when both placeholders exist, -1 ends up first and becomes
        ' the selection, with 0 right below it.
        Try
            Dim item As ListItem = Ddl.Items.FindByValue("-1")
            If Not item Is Nothing Then
                Ddl.Items.Remove(item)
                item.Text = Content.SelectProductType
                item.Value = "-1"
                Ddl.Items.Insert(0, item)
            End If
            Ddl.SelectedValue = "-1"
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "O365"
    ''' <summary>
    ''' Maps a service response code to localized text for display. Success-type codes and the
    ''' second group of failure codes map to an empty string, as does any code not listed, so for
    ''' them the caller's ResponseMessage is returned unchanged. Some codes add ResponseMessage to
    ''' their text: InvalidInput with "zip" gives the InvalidInput text followed by ": zip".
    ''' </summary>
    Public Shared Function GetResourceStringByResponseCode(ResCode As BusinessObjects.Constants.ResponseCodes, ResponseMessage As String) As String
        Dim Message As String = ""

        Select Case ResCode
            Case BusinessObjects.Constants.ResponseCodes.Success, BusinessObjects.Constants.ResponseCodes.ChangesApliedSuccessful, BusinessObjects.Constants.ResponseCodes.ServiceAddedSuccessfully,
                 BusinessObjects.Constants.ResponseCodes.ServiceAlreadyAdded, BusinessObjects.Constants.ResponseCodes.ServiceDeletedSuccessfully, BusinessObjects.Constants.ResponseCodes.NoChangesToApply
                Message = ""

            Case BusinessObjects.Constants.ResponseCodes.ProviderDomainNotAuthorized, BusinessObjects.Constants.ResponseCodes.PartnerCodeNotAvailable, BusinessObjects.Constants.ResponseCodes.ServerNameNotAvailable,
                 BusinessObjects.Constants.ResponseCodes.O365OrganizationNotFound, BusinessObjects.Constants.ResponseCodes.LicenceDataNotComitted, BusinessObjects.Constants.ResponseCodes.UnableToFindCompanyId,
                 BusinessObjects.Constants.ResponseCodes.UsagesNotComitted, BusinessObjects.Constants.ResponseCodes.CSPItemNotAdded, BusinessObjects.Constants.ResponseCodes.InvalidServiceId, BusinessObjects.Constants.ResponseCodes.O365DomainNotFound

                Message = ""

            Case BusinessObjects.Constants.ResponseCodes.UserDomainNameNotAvailable
                Message = Content.SMI00805

            Case BusinessObjects.Constants.ResponseCodes.FailedToDeleteResource
                Message = Content.SPT002351 + ": " + ResponseMessage

            Case BusinessObjects.Constants.ResponseCodes.O365VerificationFailed
                Message = Content.L0027

            Case BusinessObjects.Constants.ResponseCodes.InvalidZipCode
                Message = Content.String1000

            Case BusinessObjects.Constants.ResponseCodes.DataMissing
                Message = Content.String348

            Case BusinessObjects.Constants.ResponseCodes.O365SignUpFailed
                Message = Content.SMI5983

            Case BusinessObjects.Constants.ResponseCodes.O365DomainAlreadyExists
                Message = Content.SMI6126

            Case BusinessObjects.Constants.ResponseCodes.DefaultDomainNotSet
                Message = Content.DefaultDomain

            Case BusinessObjects.Constants.ResponseCodes.FailedToUpdateResource
                Message = Content.SPT002361

            Case BusinessObjects.Constants.ResponseCodes.OrganizationQuotaReached
                Message = Content.OrgQuotaReached

            Case BusinessObjects.Constants.ResponseCodes.OperationFailed
                Message = Content.MP00235

            Case BusinessObjects.Constants.ResponseCodes.NoActiveServerFound
                Message = Content.NoActiveServer

            Case BusinessObjects.Constants.ResponseCodes.ProviderDomainRequired
                Message = Content.ProviderDomainRequired

            Case BusinessObjects.Constants.ResponseCodes.InvalidInput
                Message = Content.InvalidInput + ": " + ResponseMessage

            Case BusinessObjects.Constants.ResponseCodes.O365UserPrincipalNameNotAvailable
                Message = Content.SMI6171 + " " + ResponseMessage

            Case BusinessObjects.Constants.ResponseCodes.O365DomainHasReservedWord
                Message = Content.USM0082

        End Select


        ' Text that is only whitespace also counts as empty, so a blank resource value falls back
        ' to ResponseMessage.
        If Message.Trim().Length = 0 Then
            Message = ResponseMessage
        End If

        Return Message
    End Function
#End Region

    ''' <summary>
    ''' Rebuilds a multi-line subscription message as HTML. The input is split on
    ''' Environment.NewLine, each line is matched by its leading Error000n code and replaced by a
    ''' localized string, and "&lt;br/&gt;" follows every output line. Lines with no known code, and
    ''' Error0008 lines, are copied as they are; an empty input gives a single "&lt;br/&gt;".
    ''' </summary>
    Public Shared Function FormatO365SubscribeServiceMessage(MessageString As String) As String
        Dim Message As New Text.StringBuilder

        For Each line As String In MessageString.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            If line.StartsWith("Error0001") Then ' = License Already Added.
                Message.Append(Content.GN00008062 + "<br/>")

            ElseIf line.StartsWith("Error0002") Then ' = User Already Available.
                Message.Append(Content.GN00008061 + "<br/>")

            ElseIf line.StartsWith("Error0003") Then ' = Vendor Reseller is not valid for this license
                Message.Append(Content.GN00008060 + "<br/>")

            ElseIf line.StartsWith("Error0004") Then ' = Required Format:  REG [/VA] KeyName [/v ValueName] [/t DataType] [/s Separator] [/d Data] [/f] [/reg:32|64].
                ' When InBetweenString returns null or empty for the "= " to "<br/>" span, only
                ' the generic text is shown; otherwise the returned text is added after the
                ' required-format label.
                Dim requiredFormat As String = line.InBetweenString("= ", "<br/>", False)
                If String.IsNullOrEmpty(requiredFormat) Then
                    Message.Append(Content.DGN1110042 + "<br/>")
                Else
                    Message.Append(Content.DGN1110042 + " " + Content.RequiredFormat + " = " + requiredFormat + "<br/>")
                End If

            ElseIf line.StartsWith("Error0005") Then ' = Required Format: 1234-5678 or 1234-56789-1234-5678.
                ' Uses the same extraction as Error0004, paired with the invalid-zip text.
                Dim requiredFormat As String = line.InBetweenString("= ", "<br/>", False)
                If String.IsNullOrEmpty(requiredFormat) Then
                    Message.Append(Content.ZipInvalid + "<br/>")
                Else
                    Message.Append(Content.ZipInvalid + " " + Content.RequiredFormat + " = " + requiredFormat + "<br/>")
                End If

            ElseIf line.StartsWith("Error0006") Then ' = Your Locale is not supported
                Message.Append(Content.LocaleNotSupported + "<br/>")

            ElseIf line.StartsWith("Error0007") Then ' = State not supported by this resellers.
                Message.Append(Content.StateNotSupported + "<br/>")
            ElseIf line.StartsWith("Error0008") Then '= Invalid department name, should not be more than 64 characters.
                Message.Append(line + "<br/>")
            ElseIf line.StartsWith("Error0009") Then
                Message.Append(Content.GN00008058 + "<br/>")
            Else
                Message.Append(line + "<br/>")
            End If

        Next

        Return Message.ToString
    End Function

    ''' <summary>
    ''' Selects the pane whose ID equals PaneID, where the index counts visible panes only, because
    ''' hidden panes never increase IV. Example: with panes A visible, B hidden and C visible,
    ''' PaneID "C" gives SelectedIndex 1. If no visible pane matches, the selection stays as it was.
    ''' </summary>
    Public Shared Sub SelectPaneByPaneID(acc As AjaxControlToolkit.Accordion, PaneID As String)
        Dim IV As Integer = 0
        For Each acc_Pan As AjaxControlToolkit.AccordionPane In acc.Panes
            If acc_Pan.Visible = True Then
                If acc_Pan.ID = PaneID Then
                    acc.SelectedIndex = IV
                    Exit For
                Else
                    IV += 1
                End If
            End If
        Next
    End Sub


#Region "Sub Resellers"
    ''' <summary>
    ''' Replaces the list contents with a value-0 first item, then one item per sub-reseller of the
    ''' company. Each item shows the first name, last name and bracketed email, and uses EmployeeID
    ''' as its value. An empty result leaves only the first item.
    ''' </summary>
    Public Shared Sub FillSubResellers(ByRef dropdownlist As WebControls.DropDownList, CompanyId As String)
        dropdownlist.Items.Clear()
        Dim dtsubresellers As New DataTable()
        dropdownlist.Items.Add(New ListItem(Content.GN0000918, 0))
        dtsubresellers = RendaVik.TalriRel.DBCore.Order.GetSubResellersAgainstCompanyID(CompanyId)
        For Each row As DataRow In dtsubresellers.Rows
            dropdownlist.Items.Add(New ListItem(row("FirstName") & " " & row("LastName") & "[" & row("Email") & "]", row("EmployeeID")))
        Next
    End Sub
    ''' <summary>
    ''' Works like FillSubResellers but puts a select-sub-reseller prompt with value -1 ahead of the
    ''' value-0 item, so a caller can tell no choice (-1) apart from the 0 option.
    ''' </summary>
    Public Shared Sub FillSubResellersWithAnyOption(ByRef dropdownlist As WebControls.DropDownList, CompanyId As String)
        dropdownlist.Items.Clear()
        Dim dtsubresellers As New DataTable()
        dropdownlist.Items.Add(New ListItem(Content.SelectSubReseller, -1))
        dropdownlist.Items.Add(New ListItem(Content.GN0000918, 0))
        dtsubresellers = RendaVik.TalriRel.DBCore.Order.GetSubResellersAgainstCompanyID(CompanyId)
        For Each row As DataRow In dtsubresellers.Rows
            dropdownlist.Items.Add(New ListItem(row("FirstName") & " " & row("LastName") & "[" & row("Email") & "]", row("EmployeeID")))
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Returns True when ADDomainId matches the ADDomainId column of any AD hosting row found for
    ''' the reseller company's customer account; a Nothing or empty table gives False. The
    ''' comparison is late-bound, between the column value and the string argument.
    ''' </summary>
    Public Shared Function VerifyResellersAD(CompanyId As String, ADDomainId As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim dtHosting As DataTable = ActiveDirectory.GetADHosting(0, ResellerHosting.GetCustomerAccountOfReseller(CompanyId), 0)
            If Not dtHosting Is Nothing AndAlso dtHosting.Rows.Count > 0 Then
                For Each dr As DataRow In dtHosting.Rows
                    If dr("ADDomainId") = ADDomainId Then
                        result = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure in the lookup reaches the caller instead of becoming a False result.
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns a complete HTML page that renders the checkout.js button for the given amount and
    ''' currency. LiveMode picks both the env value and the client key, production or sandbox, and
    ''' APISignatures is written in as that client's ID. After the buyer approves and the payment
    ''' executes, the page stores the approval data in the HF_PayPalID element and clicks the
    ''' anchorClientId element.
    ''' </summary>
    Public Shared Function GetPayPalExpressCheckOutScript(Amount As String, CurrencyISO As String, APISignatures As String, LiveMode As Boolean,
                                                          HF_PayPalID As String, anchorClientId As String) As String
        ' Amount is formatted as en-US currency, then trimmed here and on the next line: "25"
        ' becomes "$25.00", then "$25", then "25", and "19.9" becomes "19.90". Values of 1000 or
        ' more keep the group separator, so 1500 gives "1,500".
        Amount = Amount.ToDouble.ToString("C", Globalization.CultureInfo.CreateSpecificCulture("en-US")).Replace(".00", "")
        Amount = Amount.Replace(" ", "").Replace("$", "")
        Dim PayPalScript As String = ""
        ' The head loads checkout.js from the public script host, and the body opens with the
        ' container the button renders into.
        PayPalScript &= "<!DOCTYPE html>" & vbCrLf & "<head>" & vbCrLf & "<meta http-equiv=""X-UA-Compatible"" content=""IE=edge"" />" & vbCrLf & "<meta name=""viewport"" content=""width=device-width, initial-scale=1"">" & vbCrLf & "<script src='https://www.paypalobjects.com/api/checkout.js'></script>" & vbCrLf & "</head><body>" & vbCrLf & vbCrLf
        ' The payment callback creates a single transaction whose total and currency are the
        ' trimmed Amount and CurrencyISO, and commit true shows the pay-now wording on the button.
        PayPalScript &= "<div id='paypal-button-container'></div>" & vbCrLf & "<script>" & vbCrLf & vbCrLf & "paypal.Button.render({" & vbCrLf & "env: '" & IIf(LiveMode, "production", "sandbox") & "', // sandbox | production" & vbCrLf &
                vbCrLf & "// PayPal Client IDs - replace with your own" & vbCrLf & "// Create a PayPal app: https://developer.paypal.com/developer/applications/create" & vbCrLf &
                vbCrLf & "client: {" & vbCrLf & IIf(LiveMode, "production: '" & APISignatures & "'", "sandbox: '" & APISignatures & "'") & vbCrLf & "}," & vbCrLf & vbCrLf & "" &
                "// Show the buyer a 'Pay Now' button in the checkout flow" & vbCrLf & vbCrLf & "commit: true," & vbCrLf & vbCrLf & "// payment() is called when the button is clicked" & vbCrLf & vbCrLf &
                "payment: function(data, actions) {" & vbCrLf & vbCrLf & "// Make a call to the REST api to create the payment" & vbCrLf & vbCrLf & "return actions.payment.create({" & vbCrLf &
                "payment: {" & vbCrLf & "   transactions: [" & vbCrLf & "{" & vbCrLf & "amount: { total: '" & Amount & "', currency: '" & CurrencyISO & "' }" & vbCrLf & "}" & vbCrLf & "]" & vbCrLf & "}" & vbCrLf & "});" & vbCrLf & "},"
        ' onAuthorize writes the approval data as JSON into the HF_PayPalID element through a
        ' jQuery selector, then executes the payment and clicks the anchorClientId element only
        ' once that succeeds.
        PayPalScript &= vbCrLf & vbCrLf & "// onAuthorize() is called when the buyer approves the payment" & vbCrLf & vbCrLf & "onAuthorize: function(data, actions) {" & vbCrLf & vbCrLf & "$('#" & HF_PayPalID & "').val(JSON.stringify(data));" &
                            " //alert($('#" & HF_PayPalID & "').val());" & vbCrLf & "// Make a call to the REST api to execute the payment" & vbCrLf & vbCrLf &
                            "return actions.payment.execute().then(function() {" & vbCrLf & "document.getElementById('" & anchorClientId & "').click();" &
                            " //window.alert('Payment Complete!');" & vbCrLf & "});" & vbCrLf & "}" & vbCrLf & "}, '#paypal-button-container');" & vbCrLf & "</script>" & vbCrLf
        PayPalScript &= "</body>"

        Return PayPalScript
    End Function
#End Region

End Class
