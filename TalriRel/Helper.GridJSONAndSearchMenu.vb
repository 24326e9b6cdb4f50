Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.Utility.Extensions
Imports Newtonsoft.Json

Partial Public Class Helper

    ''' <summary>
    ''' Holds the characters that UrlEncode copies through unchanged. Any character not found in
    ''' this string is written as a percent escape instead.
    ''' </summary>
    Private Shared unreservedChars As String

#Region "Grid Push Notification ..."
    ''' <summary>
    ''' Builds the JSON for a status filter drop-down in the shape {show, initialValue,
    ''' items:[{text,value}]}, which the other builders in this region also use. Here show is always
    ''' True and initialValue is "-1".
    ''' </summary>
    Public Shared Function FillStatusJSON() As String
        Dim Show As Boolean = True
        Dim InitialValue As String = "-1"

        Dim mainObject = New Newtonsoft.Json.Linq.JObject()
        Dim itemsArray = New Newtonsoft.Json.Linq.JArray()

        ' Enum.GetValues returns the members sorted by underlying value. Each item's text is the
        ' member name with underscores turned into spaces, and its value is the numeric text, so a
        ' member named On_Hold with value 3 becomes {"text":"On Hold","value":"3"}.
        For Each _status As Integer In [Enum].GetValues(GetType(Hosting.Constants.ServiceStatus))
            itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                         New Newtonsoft.Json.Linq.JProperty("text", DirectCast(_status, RendaVik.TalriRel.BusinessObjects.Hosting.Constants.ServiceStatus).ToString.Replace("_", " ")),
                         New Newtonsoft.Json.Linq.JProperty("value", _status.ToString())
                         }))
        Next
        ' The prompt item goes at the end of the array, not the start. It is tied to the initial
        ' selection by its value "-1", which matches initialValue, and not by its position.
        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                     New Newtonsoft.Json.Linq.JProperty("text", My.Resources.Content.SelectStatus),
                     New Newtonsoft.Json.Linq.JProperty("value", "-1")
                     }))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("show", Show)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("initialValue", InitialValue)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("items", DirectCast(itemsArray, Newtonsoft.Json.Linq.JToken))))

        Return Newtonsoft.Json.JsonConvert.SerializeObject(mainObject)

    End Function
#End Region

#Region "GetSubResellersJSON"
    ''' <summary>
    ''' Builds the sub-reseller filter JSON. An empty CompanyId falls back to the session company.
    ''' Any session company other than "1" then replaces the caller's value, so only a company "1"
    ''' session can list the sub-resellers of another company.
    ''' </summary>
    Public Shared Function GetSubResellersJSON(ByVal CompanyId As String) As String

        If CompanyId = "" Then CompanyId = System.Web.HttpContext.Current.Session("CompanyId")
        If System.Web.HttpContext.Current.Session("CompanyId") <> "1" Then CompanyId = System.Web.HttpContext.Current.Session("CompanyId")

        Dim Show As Boolean = False
        Dim InitialValue As String = "-1"

        Dim mainObject = New Newtonsoft.Json.Linq.JObject()
        Dim itemsArray = New Newtonsoft.Json.Linq.JArray()
        ' For sub-reseller or customer logins, a single blank-text item is returned and show stays
        ' False, which hides the filter. For a sub-reseller, initialValue and the item value are
        ' the session EmployeeId, which pins the filter to that user. For customer logins, both
        ' stay "-1".
        If IsSubReseller = True OrElse IsLoggedInAsCustomer Then
            If IsSubReseller = True Then InitialValue = System.Web.HttpContext.Current.Session("EmployeeId")
            itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                          New Newtonsoft.Json.Linq.JProperty("text", ""),
                          New Newtonsoft.Json.Linq.JProperty("value", InitialValue)
                          }))
        Else
            ' In the visible case the list starts with the "-1" prompt, followed by a fixed entry
            ' valued "0" and then one entry per sub-reseller row.
            itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                      New Newtonsoft.Json.Linq.JProperty("text", My.Resources.Content.SelectSubReseller),
                      New Newtonsoft.Json.Linq.JProperty("value", "-1")
                      }))

            itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                        New Newtonsoft.Json.Linq.JProperty("text", My.Resources.Content.GN0000918),
                        New Newtonsoft.Json.Linq.JProperty("value", "0")
                        }))

            ' Each row is shown as "FirstName LastName[Email]" with EmployeeID as the value. For
            ' example, the parts A, B and c produce the text "A B[c]". An empty table leaves only
            ' the two fixed entries.
            Dim ResellersSubResellers As DataTable = RendaVik.TalriRel.DBCore.Order.GetSubResellersAgainstCompanyID(CompanyId)

            For Each row As DataRow In ResellersSubResellers.Rows
                itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                        New Newtonsoft.Json.Linq.JProperty("text", row("FirstName") & " " & row("LastName") & "[" & row("Email") & "]"),
                        New Newtonsoft.Json.Linq.JProperty("value", row("EmployeeID"))
                        }))
            Next
            ' show is set to True only on this branch, so the client shows the filter only for
            ' users who are neither sub-resellers nor logged in as a customer.
            Show = True
        End If
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("show", Show)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("initialValue", InitialValue)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("items", DirectCast(itemsArray, Newtonsoft.Json.Linq.JToken))))

        Return Newtonsoft.Json.JsonConvert.SerializeObject(mainObject)

    End Function
#End Region

#Region "GetResellerTypesJSON"
    ''' <summary>
    ''' Builds the reseller-type filter JSON with three fixed items: the prompt "-1", the
    ''' subscription label "1" and the commission label "0". The labels come from company "1"
    ''' settings and can be overridden by that language's reseller sign-up settings.
    ''' </summary>
    Public Shared Function GetResellerTypesJSON() As String
        Dim Show As Boolean = False
        Dim InitialValue As String = "-1"

        Dim mainObject = New Newtonsoft.Json.Linq.JObject()
        Dim itemsArray = New Newtonsoft.Json.Linq.JArray()

        Dim companySettingDataRow As DataRow
        Dim LanguageID As Integer = 0
        ' Always reads company "1" settings, whatever the session company is. The LanguageID found
        ' here chooses which sign-up settings row is consulted below.
        companySettingDataRow = RendaVik.TalriRel.DBCore.SystemSettings.GetCompanySettingsRow("1")
        LanguageID = companySettingDataRow("LanguageID")
        Dim commissionResellerLabel As String = companySettingDataRow("CommissionResellerLabel")
        Dim subscriptionResellerLabel As String = companySettingDataRow("SubscriptionResellerLabel")

        ' Any failure while reading the sign-up settings is swallowed, and the company-setting
        ' labels stay in place. An error in the company settings read above is outside this Try
        ' and propagates to the caller.
        Try
            Dim resellerSetting As DataTable = RendaVik.TalriRel.DBCore.SystemSettings.GetResellerSignupSettings(LanguageID)
            If resellerSetting IsNot Nothing AndAlso resellerSetting.Rows.Count > 0 Then
                Dim row As DataRow = resellerSetting.Rows(0)
                subscriptionResellerLabel = row("SubscriptionResellerLabel")
                commissionResellerLabel = row("CommissionResellerLabel")
            End If
        Catch
        End Try

        ' The filter is shown only to a company "1" session with a positive EmployeeId. AndAlso
        ' checks for Nothing first, so a missing EmployeeId never reaches the numeric comparison.
        If System.Web.HttpContext.Current.Session("CompanyId") = "1" AndAlso Not System.Web.HttpContext.Current.Session("EmployeeId") Is Nothing _
            AndAlso System.Web.HttpContext.Current.Session("EmployeeId") > 0 Then Show = True
        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", My.Resources.Content.String547),
                       New Newtonsoft.Json.Linq.JProperty("value", "-1")
                        }))

        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                        New Newtonsoft.Json.Linq.JProperty("text", subscriptionResellerLabel),
                        New Newtonsoft.Json.Linq.JProperty("value", "1")}))

        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                        New Newtonsoft.Json.Linq.JProperty("text", commissionResellerLabel),
                        New Newtonsoft.Json.Linq.JProperty("value", "0")}))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("show", Show)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("initialValue", InitialValue)))
        mainObject.Add((New Newtonsoft.Json.Linq.JProperty("items", DirectCast(itemsArray, Newtonsoft.Json.Linq.JToken))))

        Return Newtonsoft.Json.JsonConvert.SerializeObject(mainObject)

    End Function
#End Region

#Region "Pager Settings"

    ''' <summary>
    ''' Resolves the grid's rows per page. It first tries the NumberOfRows key of the
    ''' TalriRel_PageSize cookie, then parses the cookie's first value, then uses the company
    ''' default. The result is also stored in Session("GridPageSize"). With no declared return type,
    ''' the function returns Object holding an Integer.
    ''' </summary>
    Public Shared Function GetGridPageSize()


        Dim rowsPerPageDefault As Integer = 10
        If System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize") IsNot Nothing Then
            If System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize")("NumberOfRows") IsNot Nothing Then
                ' The cookie text is converted to Integer on assignment. This line is outside any
                ' Try, so a non-numeric NumberOfRows value throws to the caller rather than
                ' falling back.
                rowsPerPageDefault = System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize")("NumberOfRows")
            Else
                Try
                    ' When the key is missing, the first value is URL-decoded and split on "=",
                    ' and the part after it is used. For example, a decoded first value of
                    ' "NumberOfRows=25" gives 25. Text without "=" or with a non-numeric part
                    ' falls back to the company's configured rows per page.
                    rowsPerPageDefault = CInt(System.Web.HttpUtility.UrlDecode(System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize").Values(0)).Split("="c)(1))
                Catch
                    rowsPerPageDefault = RendaVik.TalriRel.DBCore.SystemSettings.GetRowsPerPage(System.Web.HttpContext.Current.Session("CompanyId"))
                End Try
            End If
        Else
            ' With no cookie at all, the company default is loaded and then written back as a
            ' cookie, so later requests take the cookie path. SetGridPageSize also sets the
            ' session value, which the line after the If sets again.
            rowsPerPageDefault = RendaVik.TalriRel.DBCore.SystemSettings.GetRowsPerPage(System.Web.HttpContext.Current.Session("CompanyId"))
            SetGridPageSize(rowsPerPageDefault)
        End If

        System.Web.HttpContext.Current.Session("GridPageSize") = rowsPerPageDefault

        Return rowsPerPageDefault
    End Function

    ''' <summary>
    ''' Persists the page size in three places. It goes into a new cookie with Expires set to
    ''' DateTime.MaxValue, into the session, and into the current request's cookie, so a
    ''' GetGridPageSize call later in the same request reads the new size.
    ''' </summary>
    Public Shared Sub SetGridPageSize(ByVal newSize As Integer)

        Dim newCookie As System.Web.HttpCookie = New System.Web.HttpCookie("TalriRel_PageSize")

        newCookie("NumberOfRows") = newSize
        newCookie.Expires = DateTime.MaxValue
        System.Web.HttpContext.Current.Response.AppendCookie(newCookie)

        System.Web.HttpContext.Current.Session("GridPageSize") = newSize
        ' The request cookie is updated only when it already has a NumberOfRows key. A request
        ' cookie in the unkeyed form keeps its old value, so a GetGridPageSize call later in this
        ' request still parses the old number.
        If System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize") IsNot Nothing Then
            If System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize")("NumberOfRows") IsNot Nothing Then
                System.Web.HttpContext.Current.Request.Cookies("TalriRel_PageSize")("NumberOfRows") = newSize
            End If
        End If

    End Sub


#End Region

#Region "Modifications for VUEJS"
    ''' <summary>
    ''' Loads the saved sort for this page, grid and session AuditAccount, and uses only the first
    ''' row. Any exception, including an empty DataSet with no table, returns the caller's defaults
    ''' for both key and direction.
    ''' </summary>
    Public Shared Function GetVueGridSortPreferences(PageUrl As String, GridName As String, DefaultExpr As String, DefaultDir As System.Web.UI.WebControls.SortDirection) As RendaVik.TalriRel.DataModels.Vue.GridSort
        Dim myGridSort As New RendaVik.TalriRel.DataModels.Vue.GridSort
        Try
            Dim dsSortPref As New DataSet
            RendaVik.TalriRel.DBCore.SystemSettings.GetSortPreferences(PageUrl,
                                                          GridName,
                                                          System.Web.HttpContext.Current.Session("AuditAccount"),
                                                          dsSortPref,
                                                          "SortPref")
            If dsSortPref.Tables(0).Rows.Count > 0 Then
                Dim SortDirectionPref As String = dsSortPref.Tables(0).Rows(0)("SortDirection")
                ' The stored text is kept as written when it equals asc or desc in any case, so
                ' "DESC" stays "DESC". Any other text, for example "up", is replaced by
                ' DefaultDir.
                myGridSort.Dir = IIf(SortDirectionPref.ToLower = "asc" OrElse SortDirectionPref.ToLower = "desc", SortDirectionPref, DefaultDir)
                myGridSort.Key = dsSortPref.Tables(0).Rows(0)("SortExpression")
            End If
            dsSortPref = Nothing
            ' An empty stored SortExpression resets the direction to DefaultDir as well. A valid
            ' stored direction is therefore discarded when no key was saved.
            If String.IsNullOrEmpty(myGridSort.Key) Then
                myGridSort.Dir = DefaultDir
                myGridSort.Key = DefaultExpr
            End If
        Catch ex As Exception
            myGridSort.Dir = DefaultDir
            myGridSort.Key = DefaultExpr
        End Try

        Return myGridSort
    End Function

    ''' <summary>
    ''' Serializes any object with camelCase property names, so a property SortKey is written as
    ''' "sortKey". Only names change; values go through Json.NET's default handling.
    ''' </summary>
    Public Shared Function ParseToCamelCaseJSON(Obj As Object) As String
        Dim myObj = Obj
        Dim jss As New JsonSerializerSettings
        jss.ContractResolver = New Newtonsoft.Json.Serialization.CamelCasePropertyNamesContractResolver
        Return JsonConvert.SerializeObject(myObj, jss)
    End Function

#End Region

#Region "Company and Customer Validation"

    ''' <summary>
    ''' A company "1" session always passes. For any other session, the check fails only when the
    ''' page company differs from the session CompanyId and the page customer also differs from the
    ''' session OwnerId, so matching either one is enough to pass.
    ''' </summary>
    Public Shared Function IsCompanyAndCustomerValid(pageCustomerId As String, pageCompanyId As String) As Boolean
        Dim isValid As Boolean = True
        If System.Web.HttpContext.Current.Session("CompanyId") <> "1" Then
            If System.Web.HttpContext.Current.Session("CompanyId") <> pageCompanyId AndAlso System.Web.HttpContext.Current.Session("OwnerId") <> pageCustomerId Then
                isValid = False
            End If
        End If
        Return isValid
    End Function

#End Region

    ''' <summary>
    ''' Reads the two-factor settings of company "1" only, whatever the session company is, and
    ''' returns the SMSEnabled column of the first row. A Nothing or empty table gives False.
    ''' </summary>
    Public Shared Function SMSEnabled() As Boolean
        Dim dt As New DataTable
        dt = RendaVik.TalriRel.DBCore.MFA.Get2FASettings("1")
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Return Convert.ToBoolean(dt.Rows(0)("SMSEnabled"))
        End If
        Return False
    End Function

    ''' <summary>
    ''' Turns action messages into HTML lines, each ending in &lt;br /&gt;. The resource named by
    ''' MessageText is looked up, and %action-text1% and %action-text2% are replaced by
    ''' Parameters(0) and Parameters(1). MessageCode 0 renders in bold, and any other code renders
    ''' in red.
    ''' </summary>
    Public Shared Function GetMessage(ByVal ListActionMessages As List(Of RendaVik.O365.DataModels.Entities.SP.ActionMessages)) As String

        Dim str As New System.Text.StringBuilder
        For Each objActionMessage As RendaVik.O365.DataModels.Entities.SP.ActionMessages In ListActionMessages
            ' A message whose resource key is missing ends processing at once. The text built so
            ' far is returned with a red not-found line added, and any remaining messages are
            ' dropped.
            If My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText) Is Nothing Then
                Return str.Append("<span style=color:Red>&raquo;&raquo;</span> <b style=color:Red>The resource string [" & objActionMessage.MessageText & "] is not found</b><br />").ToString
            ElseIf objActionMessage.MessageCode = 0 Then
                If objActionMessage.Parameters Is Nothing Then
                    str.Append("&raquo;&raquo; <b>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText) & "</b><br />")
                ElseIf objActionMessage.Parameters.Count = 1 Then
                    str.Append("&raquo;&raquo; <b>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText).Replace("%action-text1%", objActionMessage.Parameters(0)) & "</b><br />")
                ElseIf objActionMessage.Parameters.Count = 2 Then
                    str.Append("&raquo;&raquo; <b>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText).Replace("%action-text1%", objActionMessage.Parameters(0)).Replace("%action-text2%", objActionMessage.Parameters(1)) & "</b><br />")
                End If
            Else
                If objActionMessage.Parameters Is Nothing Then
                    str.Append("<span style=color:Red>&raquo;&raquo;</span> <b style=color:Red>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText) & "</b><br />")
                ElseIf objActionMessage.Parameters.Count = 1 Then
                    str.Append("<span style=color:Red>&raquo;&raquo;</span> <b style=color:Red>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText).Replace("%action-text1%", objActionMessage.Parameters(0)) & "</b><br />")
                ElseIf objActionMessage.Parameters.Count = 2 Then
                    str.Append("<span style=color:Red>&raquo;&raquo;</span> <b style=color:Red>" & My.Resources.Content.ResourceManager.GetString(objActionMessage.MessageText).Replace("%action-text1%", objActionMessage.Parameters(0)).Replace("%action-text2%", objActionMessage.Parameters(1)) & "</b><br />")
                End If
            End If
        Next

        Return str.ToString
    End Function

    ''' <summary>
    ''' Each character not listed in unreservedChars becomes "%" plus the uppercase hex of its Asc
    ''' code. For example, a space gives "%20" and "/" gives "%2F". Asc uses the current ANSI code
    ''' page, so a character is encoded from that code page rather than as UTF-8 bytes.
    ''' </summary>
    Public Shared Function UrlEncode(value As String) As String
        Dim result As New System.Text.StringBuilder()

        For Each symbol As Char In value
            If unreservedChars.IndexOf(symbol) <> -1 Then
                result.Append(symbol)
            Else
                result.Append("%" & String.Format("{0:X2}", Asc(symbol)))
            End If
        Next

        Return result.ToString()
    End Function

#Region "Pricing"
    ''' <summary>
    ''' For any company other than "1", returns the company's payment groups whose currency matches
    ''' the payment group of at least one of the reseller's own active subscriptions for this
    ''' package. Company "1" gets an empty list. A localized exception is thrown when the reseller
    ''' has no matching subscriptions or the payment-group lookup reports no record.
    ''' </summary>
    Public Shared Function ReturnResellerPaymentGroupsOfProviderEquivalent(CompanyId As String, PackageTypeId As String, CSPPartnerProfileId As Integer, CountryId As Integer, LocaleId As String) As _
        List(Of System.Web.UI.WebControls.ListItem)

        Dim PaymentGroups As New List(Of System.Web.UI.WebControls.ListItem)
        If CompanyId <> "1" Then
            Dim mypgIds As New List(Of String)
            Dim myProviderPGNames As New List(Of String)
            Dim dr As SqlClient.SqlDataReader = Nothing
            Dim ds_Subs As New DataSet
            Dim CustomerAccount As String = RendaVik.TalriRel.DBCore.ResellerHosting.GetCustomerAccountOfReseller(CompanyId)

            ' Fills the table "ResellerSubs" with the active subscriptions of the reseller's
            ' customer account for this package type. If that table is empty, the Else branch
            ' below throws noMathingSubsExistsUnderReseller.
            RendaVik.TalriRel.DBCore.ServiceHosting.GetActiveServiceHostingAndPlanByResellerCustomerId(Nothing, ds_Subs, "ResellerSubs", CustomerAccount, PackageTypeId)
            If ds_Subs IsNot Nothing AndAlso ds_Subs.Tables.Count > 0 AndAlso ds_Subs.Tables(0).Rows.Count > 0 Then
                For Each [sub] As DataRow In ds_Subs.Tables(0).Rows
                    Dim ServiceHostingId As String = [sub]("ServiceHostingId")
                    Dim PGId As String = 0

                    ' Package type 21 needs the partner profile, country and locale all to match
                    ' the subscription, while type 24 needs only the country. Other types or
                    ' mismatches add nothing, so mypgIds can stay empty even when subscriptions
                    ' exist.
                    If PackageTypeId = 21 AndAlso CSPPartnerProfileId = [sub]("PartnerProfileId") AndAlso CountryId = [sub]("CountryId") AndAlso LocaleId = [sub]("LocaleId") Then
                        dr = RendaVik.TalriRel.DBCore.O365Hosting.GetHostingInfo(ServiceHostingId)
                        Try
                            ' The result of Read is not checked before PGId is read. Finally
                            ' closes the reader even when that read throws, so the exception
                            ' leaves no open reader behind.
                            dr.Read()
                            PGId = dr("PGId")
                        Finally
                            dr.Close()
                        End Try

                        ' The provider payment-group names are collected only so the "no record"
                        ' error below can list them.
                        Dim ProviderPGName As String = RendaVik.TalriRel.DBCore.SystemSettings.GetPaymentGroup(PGId, String.Empty)
                        mypgIds.Add(PGId)
                        myProviderPGNames.Add(ProviderPGName)
                    ElseIf PackageTypeId = 24 AndAlso CountryId = [sub]("CountryId") Then
                        dr = RendaVik.TalriRel.DBCore.SIPHosting.GetSIPHosting(Nothing, 0, 0, ServiceHostingId)
                        Try
                            dr.Read()
                            PGId = dr("PGId")
                        Finally
                            dr.Close()
                        End Try

                        Dim ProviderPGName As String = RendaVik.TalriRel.DBCore.SystemSettings.GetPaymentGroup(PGId, String.Empty)
                        mypgIds.Add(PGId)
                        myProviderPGNames.Add(ProviderPGName)
                    Else
                    End If

                Next

                ds_Subs = New DataSet
                Try
                    ' Loads the company's own payment groups into a table named "PaymentGroups". A
                    ' "no record" failure here is translated by the Catch below.
                    ds_Subs = RendaVik.TalriRel.DBCore.SystemSettings.GetPaymentGroupsOfCompany(CompanyId, ds_Subs, "PaymentGroups")
                    For Each drPG As DataRow In ds_Subs.Tables(0).Rows
                        Dim found As Boolean = False
                        ' When BillingEnabled is present in the session and false, every company
                        ' payment group is accepted with no currency check. When it is absent or
                        ' true, the currency comparison below decides.
                        If (System.Web.HttpContext.Current.Session("BillingEnabled") IsNot Nothing) And Not Convert.ToBoolean(System.Web.HttpContext.Current.Session("BillingEnabled")) Then
                            found = True
                        Else
                            ' Currency symbols are compared case-insensitively, and the loop stops
                            ' at the first match, so "usd" matches a company group in "USD". If
                            ' mypgIds is empty, nothing matches and the method returns an empty
                            ' list without throwing.
                            For Each mypgId As String In mypgIds
                                dr = RendaVik.TalriRel.DBCore.SystemSettings.GetPaymentGroup(mypgId)
                                Dim ProviderCurrency As String = Nothing
                                Try
                                    dr.Read()
                                    ProviderCurrency = dr("CurrencySymbol")
                                Finally
                                    dr.Close()
                                End Try
                                dr = Nothing
                                If ProviderCurrency.Equals(drPG("CurrencySymbol").ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                    found = True
                                    Exit For
                                End If
                            Next
                        End If
                        If found Then
                            PaymentGroups.Add(New System.Web.UI.WebControls.ListItem(drPG("PGName"), drPG("PGID")))
                        End If
                    Next
                    ds_Subs = Nothing
                Catch ex As Exception
                    ' An exception whose message contains "no record" is rethrown as the localized
                    ' error, with the provider payment-group names joined by commas. Any other
                    ' exception propagates.
                    If ex.Message.ToLower.Contains("no record") Then
                        Throw New Exception(My.Resources.Content.noMatchingPGIdUnderReseller.Replace("%pgIds%", myProviderPGNames.ToSeperatedString(","c)))
                    Else
                        Throw ex
                    End If
                End Try

            Else
                Throw New Exception(My.Resources.Content.noMathingSubsExistsUnderReseller)
            End If
            ds_Subs = Nothing
        End If
        Return PaymentGroups
    End Function
#End Region

#Region "SearchMenu"
    ''' <summary>
    ''' Builds the search-menu JSON. A placeholder with an empty value comes first, then each
    ''' visible item whose URL looks like a page, in depth-first order with a parent before its
    ''' children. A hidden item skips its whole subtree.
    ''' </summary>
    Public Shared Function GetSearchMenuItems(menuItems As List(Of MenuItem)) As String
        Dim ScrMainObject = New Newtonsoft.Json.Linq.JObject()
        Dim itemsArray = New Newtonsoft.Json.Linq.JArray()

        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", "----" + My.Resources.Content.StrSearchInMenu + "----"),
                        New Newtonsoft.Json.Linq.JProperty("value", "")}))

        For Each mnuItem As MenuItem In menuItems
            If mnuItem.IsVisible Then
                Dim ItemUrl As String = mnuItem.ItemUrl
                ' This is a substring test, not a suffix test. ".asp" also matches ".aspx", ".htm"
                ' matches ".html", and URLs with query strings still match. Items whose URL fails
                ' the test are not added, but their children are still visited.
                If (ItemUrl.Contains(".aspx") OrElse ItemUrl.Contains(".htm") OrElse ItemUrl.Contains(".asp") OrElse ItemUrl.Contains(".ashx") OrElse ItemUrl.Contains(".php")) OrElse ItemUrl.Contains(".jsp") Then
                    If mnuItem.ItemParent IsNot Nothing Then
                        ' The text joins parent and child with a space so that searching for
                        ' either word finds the item. data-content holds a "Parent>Child"
                        ' breadcrumb.
                        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", [String].Format("{0} {1}", mnuItem.ItemParent.ItemText, mnuItem.ItemText)),
                        New Newtonsoft.Json.Linq.JProperty("value", mnuItem.ItemUrl),
                         New Newtonsoft.Json.Linq.JProperty("data-content", [String].Format("{0}>{1}", mnuItem.ItemParent.ItemText, mnuItem.ItemText))}))
                    Else
                        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", mnuItem.ItemText),
                        New Newtonsoft.Json.Linq.JProperty("value", mnuItem.ItemUrl),
                         New Newtonsoft.Json.Linq.JProperty("data-content", "")}))
                    End If
                End If

                'Now do it for subItems recursively
                GetSearchMenuSubItemList(mnuItem, itemsArray)
            End If
        Next
        ScrMainObject.Add((New Newtonsoft.Json.Linq.JProperty("initialValue", "")))
        ScrMainObject.Add((New Newtonsoft.Json.Linq.JProperty("items", DirectCast(itemsArray, Newtonsoft.Json.Linq.JToken))))

        Return Newtonsoft.Json.JsonConvert.SerializeObject(ScrMainObject)
    End Function

    ''' <summary>
    ''' Applies the same visibility and URL rules to ChildItems and appends into the shared array,
    ''' which keeps a pre-order sequence. The recursion goes as deep as the menu tree.
    ''' </summary>
    Private Shared Sub GetSearchMenuSubItemList(parentItem As MenuItem, itemsArray As Newtonsoft.Json.Linq.JArray)
        For Each subItem As MenuItem In parentItem.ChildItems
            If subItem.IsVisible Then
                Dim ItemUrl As String = subItem.ItemUrl
                If (ItemUrl.Contains(".aspx") OrElse ItemUrl.Contains(".htm") OrElse ItemUrl.Contains(".asp") OrElse ItemUrl.Contains(".ashx") OrElse ItemUrl.Contains(".php")) OrElse ItemUrl.Contains(".jsp") Then
                    If subItem.ItemParent IsNot Nothing Then
                        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", [String].Format("{0} {1}", subItem.ItemParent.ItemText, subItem.ItemText)),
                        New Newtonsoft.Json.Linq.JProperty("value", subItem.ItemUrl),
                         New Newtonsoft.Json.Linq.JProperty("data-content", [String].Format("{0}>{1}", subItem.ItemParent.ItemText, subItem.ItemText))}))
                    Else
                        itemsArray.Add(New Newtonsoft.Json.Linq.JObject(New Object() {
                       New Newtonsoft.Json.Linq.JProperty("text", subItem.ItemText),
                        New Newtonsoft.Json.Linq.JProperty("value", subItem.ItemUrl),
                         New Newtonsoft.Json.Linq.JProperty("data-content", "")}))
                    End If
                End If

                'Now do it for subItems recursively
                GetSearchMenuSubItemList(subItem, itemsArray)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Server-side counterpart of GetSearchMenuItems that fills a DropDownList directly. It clears
    ''' the existing items, adds a placeholder with an empty value, and applies the same visibility
    ''' and URL filtering. Child traversal is delegated to FillSearchMenuSubItemList.
    ''' </summary>
    Public Shared Sub FillSearchMenuItems(menuItems As List(Of MenuItem), Ddl_SearchMenu As System.Web.UI.WebControls.DropDownList)

        Ddl_SearchMenu.Items.Clear()
        Ddl_SearchMenu.Items.Add(New System.Web.UI.WebControls.ListItem("----" + My.Resources.Content.StrSearchInMenu + "----", String.Empty))

        For Each mnuItem As MenuItem In menuItems
            If mnuItem.IsVisible Then
                Dim ItemUrl As String = mnuItem.ItemUrl
                If (ItemUrl.Contains(".aspx") OrElse ItemUrl.Contains(".htm") OrElse ItemUrl.Contains(".asp") OrElse ItemUrl.Contains(".ashx") OrElse ItemUrl.Contains(".php")) OrElse ItemUrl.Contains(".jsp") Then
                    Dim ddlItem As System.Web.UI.WebControls.ListItem
                    If mnuItem.ItemParent IsNot Nothing Then
                        ddlItem = New System.Web.UI.WebControls.ListItem(String.Format("{0} {1}", mnuItem.ItemParent.ItemText, mnuItem.ItemText), mnuItem.ItemUrl)
                        ' Only items with a parent get a data-content attribute. It holds an HTML
                        ' span with a chevron icon between the parent and child text, in place of
                        ' the JSON version's ">" separator.
                        ddlItem.Attributes("data-content") = String.Format("<span>{0}&nbsp;<i class='glyphicon glyphicon-chevron-right'></i>&nbsp;{1}</span>", mnuItem.ItemParent.ItemText, mnuItem.ItemText)
                    Else
                        ddlItem = New System.Web.UI.WebControls.ListItem(mnuItem.ItemText, mnuItem.ItemUrl)
                    End If
                    Ddl_SearchMenu.Items.Add(ddlItem)
                End If

                'Now do it for subItems recursively
                FillSearchMenuSubItemList(mnuItem, Ddl_SearchMenu)
            End If
        Next

    End Sub


#End Region

End Class
