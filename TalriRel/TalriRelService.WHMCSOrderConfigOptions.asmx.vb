' Applies an order's configurable options and custom fields, sent as XML key/value nodes, to an
' existing hosting subscription and reports the outcome as a ResponseArguments. When the custom
' field mailplatform is present, only a MimeCastAccount for the domain is rebuilt from the
' positive numeric options, and then the method returns. Otherwise the package and subscription
' are resolved from WProductId and WServiceId, and the options are ordered by quantity. Each key
' then adjusts or adds an addon, manages an O365 subscription, or is kept as an "mc-" id for a
' MimeCastAccount saved after the loop. ActResponse is shared throughout: steps replace it, and
' most failures return at once.
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Xml
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions
Imports DBCore = RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting.Constants
Imports System.Web.HttpContext
Imports RendaVik.O365.DataModels.Enums
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "WHMCS Integration Methods"

    ''' <summary>
    ''' The SoapHeader attribute binds the incoming header to MPHeader. MPHeader supplies the
    ''' authentication token, employee id and company id that the lookups and log lines below use.
    ''' configoptions and customfields are typed Object, and the body reads them only when their
    ''' runtime type is an XmlNode array.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to submit whmcs order in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function SubmitWHMCSOrderConfigOptions(ByVal WServiceId As String, ByVal WProductId As String, ByVal configoptions As Object, ByVal customfields As Object, ByVal domain As String) As BusinessObjects.ResponseArguments
        ' ActResponse starts as Success, so a request without configurable options gets success
        ' back untouched. The method name is read through reflection and carried in the responses
        ' and log entries.
        Dim ActResponse As BusinessObjects.ResponseArguments = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Success, ResponseCodes.Success.ToString, True)
        ' Because of AndAlso, Validate runs only when a header was supplied. If either check
        ' fails, the request goes to the InvalidCredentials response at the end, with underscores
        ' stripped from the enum name.
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' With no configurable options there is nothing to apply: custom fields are not read,
            ' nothing is logged, and the initial Success response is returned.
            If configoptions Is Nothing Then
                Return ActResponse
            Else
                ' Custom fields are keyed by the text before the first "|", so
                ' "companyregistrationnumber|Reg No" is stored as "companyregistrationnumber".
                ' Keys keep their case, so later lookups such as "mailplatform" and
                ' "adminpassword" must match exactly. Two fields that share a key after the split
                ' make Hashtable.Add throw, and this method does not catch that.
                Dim options As Hashtable = New Hashtable
                ' Each node is cast to XmlElement and must contain "key" and "value" children.
                ' When one is missing, indexing (0) yields Nothing and reading InnerText throws.
                ' Any other runtime type of customfields leaves options empty.
                If customfields IsNot Nothing AndAlso customfields.[GetType]() Is GetType(XmlNode()) Then
                    Dim objects = TryCast(customfields, XmlNode())
                    For Each element As XmlNode In objects
                        Dim tmpel As XmlElement = CType(element, XmlElement)
                        Dim key As String = tmpel.GetElementsByTagName("key")(0).InnerText
                        Dim value As String = tmpel.GetElementsByTagName("value")(0).InnerText
                        key = If(key.Contains("|"), key.Split("|")(0), key)
                        options.Add(key, value)
                    Next
                End If
                ' This entry is written whether or not any custom field was read.
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "custom fields were fetched successfully", True)

                ' Config option keys are lower-cased and trimmed, and values are trimmed, so "
                ' Disk Space " = " 5 " becomes "disk space" = "5". Keys that collide after this
                ' normalisation make Dictionary.Add throw. This dictionary feeds the sorted loop
                ' further down; the email-security-only mode builds its own filtered copy instead.
                Dim configOptionsdict As New Dictionary(Of String, String)
                If configoptions IsNot Nothing Then
                    If configoptions.[GetType]() Is GetType(XmlNode()) Then
                        Dim objects = TryCast(configoptions, XmlNode())
                        For Each element As XmlNode In objects
                            Dim tmpel As XmlElement = CType(element, XmlElement)
                            configOptionsdict.Add(tmpel.GetElementsByTagName("key")(0).InnerText.ToLower.Trim(), tmpel.GetElementsByTagName("value")(0).InnerText.Trim())
                        Next
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "Configurable options were fetched successfully", True)
                Else
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "No configurable options were received", True)
                End If

                '=================Handling MimeCast products if exists in configoptions===============
                If options.ContainsKey("mailplatform") = True Then
                    ' The presence of the mailplatform custom field, whatever its value, selects a
                    ' mode that updates only the MimeCastAccount. The package, subscription, addon
                    ' and O365 handling below never runs, because this block ends in Return. Any
                    ' exception raised inside is turned into a Failure response instead of
                    ' escaping the web method.
                    Try
                        ' Only options whose value parses as an Integer above 0 are kept, with the
                        ' key lower-cased and trimmed. For example, "spam" = "25" is kept, while
                        ' "archive" = "0" and "notes" = "n/a" are dropped.
                        Dim mimcastdictOptions As New Dictionary(Of String, String)
                        If configoptions IsNot Nothing Then
                            If configoptions.[GetType]() Is GetType(XmlNode()) Then
                                Dim objects = TryCast(configoptions, XmlNode())
                                For Each element As XmlNode In objects
                                    Dim tmpel As XmlElement = CType(element, XmlElement)
                                    Dim qty As Integer = 0
                                    ' Elements without a value child, or with empty value text,
                                    ' are skipped before parsing and never reach the dictionary.
                                    If tmpel.GetElementsByTagName("value") IsNot Nothing AndAlso tmpel.GetElementsByTagName("value")(0) IsNot Nothing _
                                    AndAlso Not String.IsNullOrEmpty(tmpel.GetElementsByTagName("value")(0).InnerText) Then
                                        If Integer.TryParse(tmpel.GetElementsByTagName("value")(0).InnerText, qty) = True Then
                                            If qty > 0 Then mimcastdictOptions.Add(tmpel.GetElementsByTagName("key")(0).InnerText.ToLower.Trim(), tmpel.GetElementsByTagName("value")(0).InnerText.Trim())
                                        End If
                                    End If
                                Next
                            End If
                            If mimcastdictOptions.Count > 0 Then

                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast products from Configurable options were fetched successfully", Utility.IsExtendedLoggingEnabled)
                                ' The account must already exist: it is looked up by the header's
                                ' company and the domain argument. A blank domain or an empty
                                ' result throws, and the outer Catch reports that as Failure. Only
                                ' the first returned account is used.
                                Dim existingmimecastAccounts As List(Of DBCore.MimeCastAccount) = DBCore.MimeCastAccount.GETMimeCastAccounts(0, MPHeader.CompanyId, " ", domain, 0)
                                If existingmimecastAccounts.Count < 1 OrElse String.IsNullOrWhiteSpace(domain) Then Throw New Exception("MimeCast account was not found for given domain")
                                Dim mmacc As DBCore.MimeCastAccount = existingmimecastAccounts(0)
                                ' The custom field companyregistrationnumber is required in this
                                ' mode, even though its value is not written to the account here.
                                If Not options.ContainsKey("companyregistrationnumber") OrElse Not options.ContainsKey("mailplatform") Then Throw New Exception("One or more required custom fields are missing in order request, please see MimeCast configuration guide for required custom fields settings.")
                                If existingmimecastAccounts.Count < 1 Then Throw New Exception("MimeCast account not found on control server.")
                                mmacc = existingmimecastAccounts(0)

                                Dim product As String
                                ' The user count and both package lists are cleared first, so the
                                ' order replaces whatever the account held. A product absent from
                                ' this request is dropped from the account on save.
                                mmacc.NumberOfUsers = 0
                                mmacc.PackagesIds = String.Empty
                                mmacc.Packages = String.Empty
                                For Each product In mimcastdictOptions.Keys
                                    ' Every kept option must carry the same user count. The values
                                    ' are strings compared with numbers, so VB converts them
                                    ' numerically. Trace: "spam" = "25" sets NumberOfUsers to 25,
                                    ' and "archive" = "25" passes. A third option at "10" differs
                                    ' from 25 and throws, so nothing is saved.
                                    If mmacc.NumberOfUsers <> 0 AndAlso mimcastdictOptions(product) <> 0 AndAlso mimcastdictOptions(product) <> mmacc.NumberOfUsers Then
                                        Throw New Exception("All selected products of MimeCast should have same value for number of users quantity.")
                                    End If
                                    If mimcastdictOptions(product) > 0 Then
                                        mmacc.NumberOfUsers = mimcastdictOptions(product)

                                        ' Product ids are collected into PackagesIds, which
                                        ' replaces the stored list, separated by commas. The
                                        ' leading comma is trimmed afterwards, e.g. "" then "a"
                                        ' then "b" gives ",a,b" and then "a,b".
                                        If product.Contains("|") Then
                                            mmacc.PackagesIds = String.Format("{0},{1}", mmacc.PackagesIds, product.Split("|")(0))
                                        Else
                                            mmacc.PackagesIds = String.Format("{0},{1}", mmacc.PackagesIds, product)
                                        End If
                                    End If
                                Next

                                mmacc.PackagesIds = mmacc.PackagesIds.Trim(",")
                                ' GetMimeCastAPISettings is opened and read only to prove that API
                                ' settings exist for the company; no value is taken from it. A
                                ' message containing "no record" is reported as missing settings
                                ' and anything else as a validation error. Both abort the save
                                ' through the outer Catch.
                                Dim whmcsSettings As DBCore.MimeCast = New DBCore.MimeCast(MPHeader.CompanyId)
                                Try
                                    Using sdr = whmcsSettings.GetMimeCastAPISettings(MPHeader.CompanyId)
                                        sdr.Read()
                                        sdr.Close()
                                    End Using
                                Catch ex As Exception
                                    If ex.Message.ToLower.Contains("no record") Then Throw New Exception("MimeCast API settings were not found", ex)
                                    Throw New Exception("Error in validating MimeCast API settings in control panel, Details: " & ex.Message, ex)
                                End Try

                                Try
                                    ' The catalogue from GetProducts is parsed as JSON, and its
                                    ' data[0].products object is walked as id/name pairs. Each id
                                    ' found inside PackagesIds by a substring test adds "name[id]"
                                    ' to Packages, so the result follows catalogue order. Example:
                                    ' PackagesIds "12,56" with products
                                    ' {"56":"Archive","12":"Spam"} gives ",Archive[56],Spam[12]",
                                    ' which becomes "Archive[56],Spam[12]" after the trim.
                                    Dim mimcastproducts As JObject = JObject.Parse(whmcsSettings.GetProducts())("data")(0)("products")
                                    For Each productPair As KeyValuePair(Of String, JToken) In mimcastproducts
                                        Dim productid As String = productPair.Key
                                        Dim productText As String = productPair.Value.ToString()
                                        If mmacc.PackagesIds.Contains(productid) Then mmacc.Packages = String.Format("{0},{1}[{2}]", mmacc.Packages, productText, productid)
                                    Next
                                    mmacc.Packages = mmacc.Packages.Trim(","c)

                                Catch ex As Exception
                                    ' If the catalogue cannot be fetched or parsed, Packages falls
                                    ' back to the bare id list, so the account can still be saved.
                                    mmacc.Packages = mmacc.PackagesIds
                                End Try

                                ' SaveUpdateAccount reports a rejected save in its returned text
                                ' instead of throwing. Any occurrence of "errors", in any case, is
                                ' treated as failure and returned at once with the message passed
                                ' through TrimStartString.
                                Dim saveresp As String = mmacc.SaveUpdateAccount(True, DBCore.SystemSettings.GetSystemAuditAccount(mmacc.CustomerId, mmacc.CompanyId))
                                If saveresp.ToLower().Contains("errors") Then
                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in updating MimeCast account, Details: " & Utility.TrimStartString(saveresp, "error"), False)
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                    Return ActResponse
                                Else
                                    ' On success, execution falls through to the Return after the
                                    ' Try block, which hands this response back.
                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Success, "MimeCast account updated successfully", True)
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                End If

                            Else
                                ' If no option has a positive whole-number value, there is nothing
                                ' to apply: IncompleteData is reported and the account is left as
                                ' it was.
                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.IncompleteData, "No MimeCast products via WHMCS configurable options were received", False)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                            End If
                        Else
                            ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.IncompleteData, "No MimeCast products via WHMCS configurable options were received", False)
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                        End If
                    Catch ex As Exception
                        ' Exceptions from the account lookup, the required-field check, the
                        ' equal-quantity rule, the settings check or the save all end here as a
                        ' Failure carrying the exception message.
                        ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in updating MimeCast account. Details: " & ex.Message, False)
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                    End Try
                    Return ActResponse
                End If

                '=================** Handling MimeCast products if exists in configoptions ===============

                Dim dcpromo As Boolean = False
                ' The general path starts here. The package linked to WProductId for the header's
                ' company provides the type, package id and reseller flag that the rest of the
                ' method depends on.
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "finding associated talrirel product for whmcs product: " & WProductId, True)
                Dim MPType As String
                Dim MPPackageId As String
                Try
                    ' Only the first row is read. PackageTypeId becomes MPType, which selects the
                    ' subscription lookup, the addon list and the O365 branch. PackageId drives
                    ' the O365 catalogue lookups, and ResellerPackage is kept in dcpromo for the
                    ' O365 quantity, suspend, resume and subscribe calls.
                    Using sdr As SqlDataReader = DBCore.Products.GetPackageByWHMCS_ProdId(WProductId, MPHeader.CompanyId)
                        sdr.Read()
                        MPType = sdr.Item("PackageTypeId")
                        MPPackageId = sdr.Item("PackageId")
                        dcpromo = sdr.Item("ResellerPackage")
                        sdr.Close()
                    End Using
                Catch ex As Exception
                    ' A message containing "no records found" means no package is linked to the
                    ' product and maps to DataNotFound; any other error maps to response code 8.
                    ' Either way the method logs and returns before touching any subscription.
                    If ex.Message.ToLower.Contains("no records found") Then
                        ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.DataNotFound, "associated talrirel product/package id was not found", False)
                    Else
                        ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, CType(8, ResponseCodes), "Error in finding TalriRel prod.id. Details: " & ex.Message, False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, True)
                    Return ActResponse
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "fetching talrirel subscription info for whmcs hosting id: " & WServiceId, True)
                Dim SubsId As Integer
                Dim CustId As Integer
                Dim CompanyId As Integer
                Try
                    ' If the reader has no rows, or the call throws with "no records found",
                    ' SubsId, CustId and CompanyId keep the default 0 and processing continues
                    ' with those values. In the empty-reader case the log line below still runs
                    ' and reports subscription id 0. Only other errors stop the method, with code
                    ' 8.
                    Using dbRead = DBCore.Subscriptions.GetWHMCSToMPHostingByWHMCSHostingAndHostingTypeId(WServiceId, MPType, MPHeader.CompanyId)
                        If dbRead.HasRows Then
                            dbRead.Read()
                            SubsId = dbRead.Item("MPHostingId")
                            CustId = dbRead.Item("MPCustomerId")
                            CompanyId = dbRead.Item("CompanyId")
                            dbRead.Close()
                        End If
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "talrirel subscription info for whmcs hosting id: " & WServiceId & " found successfully with subscriptionid: " & SubsId & " and subscription type: " & MPType, True)
                    End Using
                Catch ex As Exception
                    If Not ex.Message.ToLower.Contains("no records found") Then
                        ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, CType(8, ResponseCodes), "Error in fetching talrirel subscription for whmcs hosting: " & WServiceId & ". Details: " & ex.Message, False)
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "Error in fetching talrirel subscription for whmcs hosting: " & WServiceId, True)
                        Return ActResponse
                    End If
                End Try

                ' AddOnsYN lists the addons available to this subscription under the company from
                ' the mapping row, not the header's company. Option keys are matched against their
                ' names further down.
                Dim AddOnsYN As List(Of BusinessObjects.Hosting.AddOnInfo) = BusinessObjects.Hosting.AddOnInfo.GetListBySubscriptionId(CompanyId, SubsId, False, MPType)

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "fetching configurable options if any", True)

                ' ActResponse is reset to Success before the per-option loop. Most failures inside
                ' the loop return immediately. Successful addon subscriptions and failed addon
                ' cancellations overwrite ActResponse while the loop continues, so its final state
                ' comes from the last such step.
                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Success, ResponseCodes.Success.ToString, True)
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "Finding addon with name specified in whmcs configurable options", True)
                'the below sortdictionary code block was run to order dictionary list based on values (configoptions values always have priority i.e. If value is greater than 1 then that option)
                'has more priority than lower value.
                Dim sortDic = configOptionsdict
                ' keys starts in insertion order and stays that way if the values cannot be
                ' sorted.
                Dim keys As String() = sortDic.Keys.ToArray()
                Dim values As Integer()

                ' WHMCS (addonUI alternative) QTY values 1,2,3 etc
                Try
                    ' Options are ordered by numeric value, largest first, and keys are re-read
                    ' from the rebuilt dictionary. Example: {"disk":"2","ram":"8","cpu":"4"}
                    ' yields ram, cpu, disk. A value that Convert.ToInt32 cannot read, such as
                    ' "abc" or "", throws while ToDictionary runs, and control moves to the
                    ' fallback below.
                    sortDic = configOptionsdict.OrderByDescending(Function(pair) Convert.ToInt32(pair.Value)).[Select](Function(pair) pair).ToDictionary(Function(p) p.Key, Function(p) p.Value)
                    keys = sortDic.Keys.ToArray()
                Catch
                    Try
                        ' The fallback converts the same values again, so a value that broke the
                        ' first sort also throws here. The empty Catch then leaves keys in
                        ' insertion order, and the loop still runs.
                        values = Array.ConvertAll(configOptionsdict.Values.ToArray(), Function(v) Convert.ToInt32(v))
                        Array.Sort(keys, values)
                        Array.Reverse(keys)
                    Catch
                    End Try
                End Try
                'the above sortdictionary code block was run to order dictionary list based on values.

                'keeps record of products assigned in this run of script, it is used for adding other system products linked to offers e.g mimecast security.
                'bug fixing issue record:14387
                Dim cspofferids As Hashtable = New Hashtable

                For Each key As String In keys
                    ' Keys of the form "mc-<number>" are not applied as addons; they are collected
                    ' for the MimeCastAccount step after the loop. They are keyed by the number
                    ' re-rendered through Integer.Parse, so "mc-012" with value "25" is stored as
                    ' "12" = "25". A key like "mc-12|Spam" fails TryParse on "12|Spam" and is
                    ' handled as an ordinary option. Two keys that normalise to the same number
                    ' make Hashtable.Add throw.
                    If key.ToString().ToLower.StartsWith("mc-") AndAlso Integer.TryParse(key.ToString().Split("-")(1), 0) Then
                        cspofferids.Add(Integer.Parse(key.ToString().Split("-")(1)).ToString(), configOptionsdict(key))
                    Else
                        'Search for WHMCS configurable Options (resources/services) 
                        Dim OptionValue As String = IIf(configOptionsdict(key) Is Nothing, "0", configOptionsdict(key))
                        ' Missing or empty values count as "0", and a value that does not parse as
                        ' an Integer also leaves qty at 0. So "abc" is treated as a request for
                        ' zero units: an existing addon is reduced to 0 and cancelled, an existing
                        ' O365 offer is suspended or cancelled, and nothing new is subscribed.
                        OptionValue = IIf(String.IsNullOrEmpty(configOptionsdict(key)), "0", configOptionsdict(key))
                        Dim qty As Integer
                        If Not Integer.TryParse(OptionValue, qty) Then qty = 0

                        ' Addon names and option keys are compared lower-cased with spaces
                        ' removed, so "extra disk" and "extradisk" both match an addon named
                        ' "Extra Disk". Find returns the first addon with that normalised name.
                        If AddOnsYN.Exists(Function(x) Utility.Replace(x.AddOnName.ToLower, " ", "") = Utility.Replace(key.ToString.ToLower, " ", "")) Then
                            Dim addon As BusinessObjects.Hosting.AddOnInfo = AddOnsYN.Find(Function(x) Utility.Replace(x.AddOnName.ToLower, " ", "") = Utility.Replace(key.ToString.ToLower, " ", ""))
                            Dim found As Boolean = False

                            'following logic is added to check if addon is already subscribed, but cancelled in control panel, in that case
                            'it should be re-subscribed.
                            Try
                                'following code of block is added to deal with re-signup case, in case of re-signup prior sold addon ids and hosting id is passed back to create account code
                                'to ensure proper association of addons subscription to respective new hosting,
                                'in case hosting signup is NOT re-signup, user action buy more addons on existing hosting would not cross this condition

                                Dim dt As DataTable = DBCore.AddOns.GetAccountAddOns(MPType, SubsId)
                                ' A Nothing or empty table leaves found False, so a positive
                                ' quantity subscribes a new addon below.
                                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                    Dim dv2 As DataView = dt.DefaultView
                                    ' Only rows that are not cancelled, for this addon type and
                                    ' this subscription's customer, count as an existing purchase.
                                    ' The first such row supplies the sold addon id and its stored
                                    ' Quantity.
                                    dv2.RowFilter = "AddOnTypeID = " & addon.GetAddOnTypeId & " AND IsCancelled = 0 AND CustomerID = " & CustId
                                    'issue 0008364 case, in case addontype id is assigned but it was not found in existing purchased addons
                                    If dv2.Count > 0 Then
                                        found = True
                                        'addons can only be created as fresh if "subscription type is hosting and destination type is fresh" (create account script runs in this case )
                                        'otherwise they should be updated which script is update account script in case of update order form
                                        Dim soldaddonId As Integer = dv2(0).Item("SoldAddOnID")
                                        Dim dbQty As Integer = dv2(0).Item("Quantity")
                                        Dim addonstatus As ServiceStatus
                                        Using sdr As SqlDataReader = DBCore.AddOns.GetSoldAddOn(soldaddonId)
                                            sdr.Read()
                                            ' The sold addon's Status decides whether it is
                                            ' reused. CancelByProvider or FraudByProvider resets
                                            ' found, so a positive quantity subscribes a fresh
                                            ' addon below instead of editing the old one.
                                            addonstatus = CType(sdr.Item("Status"), ServiceStatus)
                                            sdr.Close()
                                        End Using
                                        If addonstatus = ServiceStatus.CancelByProvider OrElse addonstatus = ServiceStatus.FraudByProvider Then
                                            found = False
                                        Else
                                            Dim isConfigOptionAddon As Boolean = False
                                            Try
                                                ' If the sold addon has a mapping row under hosting
                                                ' type 15, isConfigOptionAddon is set and this
                                                ' method leaves that addon's quantity as it is. A
                                                ' "no records found" exception is read as no
                                                ' mapping; any other error is rethrown.
                                                Using sdr As SqlDataReader = DBCore.Subscriptions.GetWHMCSToMPHostingByMPHostingAndHostingTypeId(soldaddonId, 15, CompanyId)
                                                    If sdr.HasRows Then
                                                        isConfigOptionAddon = True
                                                        sdr.Close()
                                                    End If
                                                End Using
                                            Catch ex As Exception
                                                If Not ex.Message.ToLower.Contains("no records found") Then
                                                    Throw New Exception("Error in verifying existing sold addon origin (WHMCS addon or configurable option). Details: " & ex.Message)
                                                End If
                                            End Try
                                            If isConfigOptionAddon = False Then
                                                ' The new quantity is stored first, and the decrease
                                                ' check follows. Trace for a decrease from 5 to 3:
                                                ' the quantity is stored as 3 and usage is
                                                ' recomputed. If over-used rows remain, 5 is written
                                                ' back and NoRecordAddonQtyReduction is returned;
                                                ' otherwise 3 stands. Increases are written with no
                                                ' further checks.
                                                If qty <> dbQty Then
                                                    'update qty here manually
                                                    DBCore.Subscriptions.UpdateSoldAddonQuantity(Nothing, soldaddonId, qty)
                                                    If qty < dbQty Then
                                                        Dim ds2 As DataTable = Nothing
                                                        Try
                                                            ' Errors while refreshing and reading over-used
                                                            ' resources are swallowed. ds2 then stays Nothing,
                                                            ' and the decrease is accepted.
                                                            DBCore.Queue.GetSubscriptionsOverUsed(WHMCSLogFile, False, SubsId, MPType)
                                                            ds2 = DBCore.Subscriptions.GetSubscriptionResourcesOverUsed(Nothing, MPType, SubsId)
                                                        Catch : End Try
                                                        If Not ds2 Is Nothing Then
                                                            Dim dv As DataView = ds2.DefaultView
                                                            ' Rows whose Allocation or NetAllocation is '-1' are
                                                            ' excluded before counting, so only the remaining
                                                            ' rows can block the decrease.
                                                            dv.RowFilter = "Allocation <> '-1' and NetAllocation <> '-1'"
                                                            ds2 = dv.ToTable

                                                            If ds2.Rows.Count > 0 Then
                                                                'updated qty by admin forcefully, enable checks for qty decrease
                                                                DBCore.Subscriptions.UpdateSoldAddonQuantity(Nothing, soldaddonId, dbQty)
                                                                ' This response names "Decrease Addon Quantity" as
                                                                ' its source instead of the method name.
                                                                ActResponse = New BusinessObjects.ResponseArguments("Decrease Addon Quantity", ResponseCodes.NoRecordAddonQtyReduction, "Cannot decrease addon/config options quantity. See resource usage in control panel. ", False)

                                                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, True)
                                                                ' After the old quantity is restored, the over-use
                                                                ' data is refreshed once more, again ignoring
                                                                ' errors, before the failure is returned.
                                                                Try
                                                                    DBCore.Queue.GetSubscriptionsOverUsed(WHMCSLogFile, False, SubsId, MPType)
                                                                    ds2 = DBCore.Subscriptions.GetSubscriptionResourcesOverUsed(Nothing, MPType, SubsId)
                                                                Catch : End Try
                                                                Return ActResponse
                                                            End If
                                                        End If
                                                        ' A decrease to 0 that passed the usage check also
                                                        ' cancels the sold addon. ProcessAddOnAccount is
                                                        ' queued with the returned AssociatedKey only when
                                                        ' that cancellation succeeds. A failed cancellation
                                                        ' is not returned at once: it stays in ActResponse
                                                        ' while the loop moves on, and the final success
                                                        ' rewrite leaves it in place.
                                                        If qty = 0 Then
                                                            ActResponse = UpdateSubscriptionStatus(soldaddonId, 15, ServiceActions.CancelByProvider, "Addon cancel via WHMCS", False)
                                                            If ActResponse.ResponseStatus Then
                                                                Dim que As New DBCore.Queue
                                                                que.ProcessAddOnAccount(CompanyId, ActResponse.AssociatedKey, 0, 15, soldaddonId, "1", 0, False, String.Empty, True)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any other error while checking the existing addon is rethrown
                                ' with context. Nothing in this method catches it, so it leaves
                                ' the web method as an exception rather than a ResponseArguments.
                                If Not ex.Message.ToLower.Contains("no records found") Then
                                    Throw New Exception("Error in verifying whether addon is already assigned. Details: " & ex.Message)
                                End If
                            End Try
                            'issue id = 0008364 case
                            'works the same as explained in above issue 0008364 case
                            If found = False AndAlso qty > 0 Then
                                ' A new addon is subscribed only for a positive quantity with no
                                ' usable existing purchase. The first payment group and its first
                                ' billing cycle are used, and indexing (0) assumes each has at
                                ' least one entry. The addon is linked to SubsId and MPType for
                                ' CustId and starts today.
                                Dim pg As BusinessObjects.PaymentGroup = BusinessObjects.Hosting.AddOnInfo.GetPaymentGroupsOfAddOn(addon.AddOnId, CompanyId)(0)
                                Dim cycle As BusinessObjects.Hosting.BillingCycle = BusinessObjects.Hosting.AddOnInfo.GetBillingCycleOfAddOn(addon.AddOnId, pg.PaymentGroupId, CompanyId)(0)

                                Dim addonHosting As BusinessObjects.Hosting.AddOnHosting = New BusinessObjects.Hosting.AddOnHosting()
                                addonHosting.AddOnId = addon.AddOnId
                                addonHosting.AddOnQuantity = qty
                                addonHosting.CustomerId = CustId
                                addonHosting.LinkedSubscriptionId = SubsId
                                addonHosting.LinkedServiceType = MPType
                                addonHosting.CompanyId = CompanyId
                                addonHosting.CycleId = cycle.CycleId
                                addonHosting.PaymentGroupId = pg.PaymentGroupId
                                addonHosting.SignUpDate = Date.Today

                                ActResponse = addonHosting.SubscribeHosting(MPHeader.EmployeeId, False, False)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, True)
                                ' A failed subscription returns at once. A successful one stays in
                                ' ActResponse while the remaining keys are processed.
                                If Not ActResponse.ResponseStatus Then Return ActResponse
                            End If
                        Else
                            'if MP type was office365 (O365) modifoes
                            If MPType = "21" Then
                                ' This branch is reached only for keys that match no addon when
                                ' MPType is "21". The key is split as offer#parent, and the offer
                                ' part as name:term:cycle. Example: "e1 addon:p1m:monthly#e1"
                                ' gives offerName "e1 addon", addOnName "e1", upgradedFrom "p1m"
                                ' and termduration "monthly". Keys arrive lower-cased from
                                ' configOptionsdict. A key without "#" has no parent, and one
                                ' without ":" carries no term.
                                Dim offerName As String
                                Dim addOnName As String
                                If key.ToString().Trim().Contains("#") Then
                                    offerName = key.ToString().Trim().Split("#")(0).Trim()
                                    addOnName = key.ToString().Trim().Split("#")(1).Trim()
                                Else
                                    offerName = key.ToString()
                                    addOnName = String.Empty
                                End If
                                Dim upgradedFrom As String = String.Empty
                                Dim termduration As String = String.Empty
                                Dim relatedTermBillings() As String = Nothing
                                If offerName.Contains(":") Then
                                    relatedTermBillings = offerName.Split(":")
                                    offerName = relatedTermBillings(0)
                                    upgradedFrom = relatedTermBillings(1)
                                    If relatedTermBillings.Length > 2 Then
                                        termduration = relatedTermBillings(2)
                                    End If
                                End If

                                Dim SOid As Integer
                                Dim O365Hosting As BusinessObjects.Hosting.SaaSHosting.O365Hosting = Nothing
                                Try
                                    ' The O365Hosting record is found from SubsId and loaded again
                                    ' for every such key. Any failure here, including a missing
                                    ' row, ends the method with code 8 before any offer changes.
                                    Using sdr As SqlDataReader = DBCore.O365Hosting.GetHostingInfo(SubsId)
                                        sdr.Read()
                                        SOid = CInt(sdr.Item("O365HostingId"))
                                        sdr.Close()
                                    End Using
                                    O365Hosting = New BusinessObjects.Hosting.SaaSHosting.O365Hosting(SOid)
                                Catch ex As Exception
                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, CType(8, ResponseCodes), "Error in fetching O365 subscription detail. Error: " & ex.Message, False)
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                    Return ActResponse
                                End Try

                                Dim subscription As BusinessObjects.Hosting.SaaSHosting.O365Subscription = Nothing
                                ' When both term and cycle are present, an existing subscription
                                ' must match the name, UpgradedFrom and the billing cycle. A cycle
                                ' text that Enum.Parse rejects leaves BillTermType at None.
                                ' Without them, the first subscription with the offer name is
                                ' taken.
                                If Not String.IsNullOrEmpty(upgradedFrom) AndAlso Not String.IsNullOrEmpty(termduration) Then
                                    Dim BillTermType As RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType = RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType.None
                                    Try
                                        BillTermType = CType([Enum].Parse(GetType(RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType), termduration, True), RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType)
                                    Catch
                                    End Try
                                    subscription = O365Hosting.O365SubscriptionsList.FirstOrDefault(Function(s) s.OfferName = offerName AndAlso s.UpgradedFrom = upgradedFrom AndAlso BillTermType = s.BillingDetails.BillingCycleType.Value)

                                Else
                                    subscription = O365Hosting.O365SubscriptionsList.FirstOrDefault(Function(s) s.OfferName = offerName)
                                End If
                                ' An existing subscription with a stored detail id is modified;
                                ' otherwise the offer is treated as new and subscribed when qty is
                                ' positive. Commercial SaaS products and other offers follow
                                ' parallel steps that differ in the resume and suspend calls they
                                ' use.
                                If Not subscription Is Nothing AndAlso subscription.O365HostingDetailId > 0 Then
                                    'handle provisioning in here too
                                    If subscription.IsCommercialSaaSProduct Then
                                        'do upgrade/downgrade 
                                        If CInt(qty) = CInt(subscription.Quantity) AndAlso subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Active Then
                                            ' An unchanged quantity on an active subscription
                                            ' needs no work, so the key is skipped.
                                            Continue For
                                        End If

                                        If qty > 0 Then
                                            If subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Suspended Then
                                                'resume offer
                                                Try
                                                    ' A suspended subscription is resumed before its
                                                    ' quantity is changed. The provider call comes
                                                    ' first; then the local record is set Active with
                                                    ' SubsAction Invalid and saved. A provider failure
                                                    ' returns before local state changes.
                                                    BusinessObjects.O365.CSP.CSPOperations.ResumeSubscription(O365Hosting, subscription)
                                                    subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Active
                                                    subscription.SubsAction = O365SubscriptionActions.Invalid
                                                    subscription.UpdateSubscription(Nothing)

                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in resuming O365 subscription [" & offerName & "]. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                            ' A quantity change goes through
                                            ' UpdateSubscriptionQuantity and is then saved with
                                            ' UpdateSubscription. Any error returns Failure naming
                                            ' the offer.
                                            If qty <> CInt(subscription.Quantity) Then
                                                'change quantity
                                                Try
                                                    subscription.UpdateSubscriptionQuantity(qty, False, False, MPHeader.EmployeeId, False, Date.Today, dcpromo, AuditAccount)
                                                    subscription.UpdateSubscription(Nothing)
                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in updating O365 subscription [" & offerName & "] quantity. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                        Else
                                            ' A quantity of 0 or less, which includes a negative
                                            ' number parsed from the option, ends a commercial
                                            ' subscription. Suspend is called with the hosting's
                                            ' deferred-billing setting, and only after it succeeds
                                            ' is the local status set to Cancelled and saved.
                                            If qty < 1 Then
                                                'cancel/suspend offer
                                                Dim isDefBill As Boolean = DBCore.O365Hosting.GetDeferBillingEnabled(Nothing, SOid)
                                                Try

                                                    subscription.Suspend(Nothing, O365Hosting.PartnerProfileId, O365Hosting.MSTenantID.ToString(), "cancelled via whmcs config option when quantity is set to less than 0", Date.Today, False, False, MPHeader.EmployeeId, dcpromo, O365Hosting.CustomerId, False, "WHMCS", AuditAccount, isDefBill, O365Hosting.CompanyId, False, False, subscription.SubscriptionSetupDate)
                                                    subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Cancelled
                                                    subscription.UpdateSubscription(Nothing)

                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in cancelling O365 subscription [" & offerName & "]. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                        End If
                                    Else
                                        If CInt(qty) = CInt(subscription.Quantity) AndAlso subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Active Then
                                            Continue For
                                        End If

                                        If qty > 0 Then
                                            If subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Suspended Then
                                                'resume offer
                                                Try
                                                    ' Other offers resume through the subscription
                                                    ' itself, using the header's company. Unlike the
                                                    ' commercial path, no local status is set here
                                                    ' before the quantity check.
                                                    subscription.Resume(O365Hosting.PartnerProfileId, O365Hosting.MSTenantID.ToString(), Date.Now, False, False, MPHeader.CompanyId, dcpromo, AuditAccount)

                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in resuming O365 subscription [" & offerName & "]. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                            If qty <> CInt(subscription.Quantity) Then
                                                'change quantity
                                                Try
                                                    subscription.UpdateSubscriptionQuantity(qty, False, False, MPHeader.EmployeeId, False, Date.Today, dcpromo, AuditAccount)
                                                    subscription.UpdateSubscription(Nothing)
                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in updating O365 subscription [" & offerName & "] quantity. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                            'if qty = subscription.Quantity Then do nothing as no change in quantity
                                        Else
                                            ' For other offers, a quantity below 1 suspends rather
                                            ' than cancels. The local status is set to Suspended
                                            ' before Suspend is called, and the record is saved
                                            ' afterwards. An exception returns Failure naming the
                                            ' offer.
                                            If qty < 1 Then
                                                'cancel/suspend offer
                                                Try
                                                    Dim isDefBill As Boolean = DBCore.O365Hosting.GetDeferBillingEnabled(Nothing, SOid)
                                                    subscription.MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Suspended
                                                    subscription.Suspend(Nothing, O365Hosting.PartnerProfileId, O365Hosting.MSTenantID.ToString(), "suspended via whmcs config option when  quantity was set to 0", Date.Today, False, False, MPHeader.EmployeeId, dcpromo, O365Hosting.CustomerId, False, "WHMCS", AuditAccount, isDefBill, O365Hosting.CompanyId, False, False, subscription.SubscriptionSetupDate)
                                                    subscription.UpdateSubscription(Nothing)

                                                Catch ex As Exception
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in suspending O365 subscription [" & offerName & "]. Error: " & ex.Message, False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                            End If
                                        End If

                                    End If

                                Else
                                    'subscribe offer 
                                    If qty > 0 Then
                                        ' A new offer is subscribed only for a positive quantity;
                                        ' qty of 0 or less with no existing subscription does
                                        ' nothing. Two catalogues are loaded for the package:
                                        ' third-party SKUs filtered by PPPId, ProdDetailId and
                                        ' IsRemovedFromBackend, and the package's priced offers. A
                                        ' failure in either load leaves it Nothing, and the method
                                        ' returns DataNotFound.
                                        Dim duration As RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType
                                        Dim csp3rdPartyOffers As DataTable = Nothing
                                        Dim offersDt As DataTable = Nothing
                                        Try
                                            csp3rdPartyOffers = BusinessObjects.O365.CSP.CSPOperations.GetCSPPlan3rdPartyProducts(Nothing, MPHeader.CompanyId, O365Hosting.PartnerProfileId, O365Hosting.CountryId, O365Hosting.LocaleId, O365Hosting.PaymentGroupId, MPPackageId, String.Empty, String.Empty, String.Empty, -1, -1, False, -1)
                                            csp3rdPartyOffers.DefaultView.RowFilter = "PPPId > 0 AND ProdDetailId > 0 AND IsRemovedFromBackend = 0"
                                            csp3rdPartyOffers = csp3rdPartyOffers.DefaultView.ToTable()
                                        Catch
                                        End Try
                                        Try
                                            offersDt = BusinessObjects.O365.CSP.CSPOperations.GetAllCSPPackageOffersWithPrice(MPPackageId, O365Hosting.PaymentGroupId, O365Hosting.CycleId, O365Hosting.CountryId, O365Hosting.LocaleId)
                                        Catch
                                        End Try

                                        If offersDt Is Nothing OrElse csp3rdPartyOffers Is Nothing Then
                                            ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.DataNotFound, "offers/products for associated package not found.", False)
                                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                            Return ActResponse
                                        End If

                                        ' addedO365offers holds what this key sends to
                                        ' SubscribeOffers: either the offer alone, or a newly
                                        ' found parent followed by the addon.
                                        Dim addedO365offers As List(Of BusinessObjects.Hosting.SaaSHosting.O365Subscription) = New List(Of BusinessObjects.Hosting.SaaSHosting.O365Subscription)
                                        Dim validOfferCSPPackage As DataRow() = Nothing

                                        If Not offersDt Is Nothing Then
                                            ' Package offers are matched on CustomOfferName.
                                            ' Single quotes are doubled, so a name like "o'brien"
                                            ' forms a valid DataTable filter literal.
                                            validOfferCSPPackage = offersDt.Select("CustomOfferName = '" & offerName.Replace("'", "''") & "'")
                                        End If
                                        Dim validSkuOfferCSPPackage As DataRow() = Nothing

                                        ' The SKU catalogue is used only when no package offer
                                        ' matched and a term segment was given. The term must be
                                        ' P1M or P1Y in any case, and the third segment must parse
                                        ' as a billing cycle other than None. Trace: "e1:p1m" has
                                        ' two segments, so relatedTermBillings(2) throws inside
                                        ' the Try and the request gets the invalid billing cycle
                                        ' response.
                                        If Not csp3rdPartyOffers Is Nothing AndAlso (validOfferCSPPackage Is Nothing OrElse validOfferCSPPackage.Length < 1) AndAlso Not String.IsNullOrEmpty(upgradedFrom) Then
                                            If relatedTermBillings.Length < 2 Then
                                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.IncompleteData, "Selected product [" & offerName & "]  does not contain Term duration and/or billing cycle. Specify as Prod Title:TermDuration:BillingCycle e.g. Office 365 E1:P1M-Monthly. See Integration guide for possible values for Term duration (Commitment) and billing cycles", False)
                                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                Return ActResponse
                                            Else
                                                If Not upgradedFrom.Equals("P1M", StringComparison.OrdinalIgnoreCase) AndAlso Not upgradedFrom.Equals("P1Y", StringComparison.OrdinalIgnoreCase) Then
                                                    'invalid value
                                                    ActResponse = New BusinessObjects.ResponseArguments("SubmitWHMCSOrder", ResponseCodes.IncompleteData, "Selected product [" & offerName & "]  has invalid Term duration specified. Please specify 'P1M' or 'P1Y'", False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End If

                                                Try
                                                    duration = CType([Enum].Parse(GetType(RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType), relatedTermBillings(2), True), RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType)
                                                    If duration = RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType.None Then Throw New ArgumentException("Unknown billing cycle type")
                                                Catch
                                                    ActResponse = New BusinessObjects.ResponseArguments("SubmitWHMCSOrder", ResponseCodes.IncompleteData, "Selected product [" & offerName & "]  has invalid billing cycle specified. Please specify 'Monthly', 'Annual', 'OneTime' or 'None'", False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End Try
                                                ' SKU rows match when either ProdTitle or SkuTitle
                                                ' equals the name. offerName is then rebuilt into
                                                ' its full "name:term:cycle" form, which later
                                                ' messages show.
                                                validSkuOfferCSPPackage = csp3rdPartyOffers.Select("PPPId > 0 AND ProdDetailId > 0 AND IsRemovedFromBackend = 0 AND (ProdTitle = '" & offerName.Replace("'", "''") & "' OR SkuTitle = '" & offerName.Replace("'", "''") & "')")
                                                offerName = String.Join(":", relatedTermBillings)
                                            End If
                                        End If
                                        Dim newMPoffer As BusinessObjects.Hosting.SaaSHosting.O365Subscription
                                        If Not validOfferCSPPackage Is Nothing AndAlso validOfferCSPPackage.Length > 0 Then
                                            ' A package offer becomes a new O365Subscription with
                                            ' no detail id, an empty provider subscription id and
                                            ' status Invalid. Its quantity comes from the option
                                            ' and its unit price from the catalogue row. It
                                            ' reaches the provider only through SubscribeOffers
                                            ' below.
                                            newMPoffer = New BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                        .IsProvisioned = False,
                                        .IsUpgraded = False,
                                        .MSOfferId = validOfferCSPPackage(0)("MSOfferId").ToString(),
                                        .MSSubscriptionId = Guid.Empty,
                                        .MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Invalid,
                                        .MSOfferName = validOfferCSPPackage(0)("MSOfferName").ToString(),
                                        .O365HostingDetailId = 0,
                                        .O365HostingId = O365Hosting.O365HostingId,
                                        .O365ParentSubscriptionId = Guid.Empty,
                                        .OfferId = CInt(validOfferCSPPackage(0)("OfferId")),
                                        .OfferName = validOfferCSPPackage(0)("CustomOfferName").ToString(),
                                        .Quantity = qty,
                                        .SubscriptionName = validOfferCSPPackage(0)("CustomOfferName").ToString(),
                                        .SubscriptionSetupDate = Date.Today,
                                        .UnitPrice = CDbl(validOfferCSPPackage(0)("UnitPrice")),
                                        .UpgradedFrom = 0
                                    }
                                        ElseIf Not validSkuOfferCSPPackage Is Nothing AndAlso validSkuOfferCSPPackage.Length > 0 Then
                                            ' A SKU's available prices come from the row's
                                            ' PackagePriceDetails JSON. For a company id above 1
                                            ' that is not a commission reseller, the list is
                                            ' narrowed to the prices selected for that reseller. A
                                            ' PackagePriceDetails column supplies the whole list
                                            ' from the first row; otherwise each row's
                                            ' BillingDetails is added. Entries not
                                            ' IsSelectedInPackage are then dropped.
                                            Dim skuPriceList As List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo))(validSkuOfferCSPPackage(0)("PackagePriceDetails"))
                                            Dim billingDetails As RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo
                                            If MPHeader.CompanyId > 1 AndAlso Not DBCore.Clients.IsCommissionReseller(MPHeader.CompanyId) Then
                                                Dim dbSkuPriceList As List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo) = New List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)
                                                Using sdr As SqlDataReader = DBCore.O365Hosting.GetResellerCSPAllocatedProductDetails(Nothing, MPHeader.CompanyId, O365Hosting.PartnerProfileId, O365Hosting.CountryId, O365Hosting.LocaleId, validSkuOfferCSPPackage(0)("ProdId"), validSkuOfferCSPPackage(0)("SkuId"))
                                                    While sdr.Read
                                                        If sdr.HasColumn("PackagePriceDetails") Then
                                                            dbSkuPriceList = JsonConvert.DeserializeObject(Of List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo))(sdr("PackagePriceDetails"))
                                                            Exit While
                                                        ElseIf sdr.HasColumn("BillingDetails") Then
                                                            dbSkuPriceList.Add(JsonConvert.DeserializeObject(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)(sdr("BillingDetails")))
                                                        End If
                                                    End While
                                                    sdr.Close()
                                                End Using
                                                dbSkuPriceList = dbSkuPriceList.FindAll(Function(rp) rp.IsSelectedInPackage = True)
                                                Dim lstToRemove = New List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)
                                                ' Package prices whose billing cycle and commitment
                                                ' term pair is absent from the reseller's selection
                                                ' are removed. Example: prices Monthly/P1M and
                                                ' Annual/P1Y with only Monthly/P1M selected leave
                                                ' just Monthly/P1M. The removals are collected first
                                                ' because the list cannot change while it is being
                                                ' enumerated.
                                                For Each skuPrice As RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo In skuPriceList
                                                    If Not dbSkuPriceList.Exists(Function(x) x.BillingCycleType = skuPrice.BillingCycleType AndAlso x.CommitmentTerm = skuPrice.CommitmentTerm) Then
                                                        lstToRemove.Add(skuPrice)
                                                    End If
                                                Next
                                                For Each skuPriceToRemove In lstToRemove
                                                    skuPriceList.Remove(skuPriceToRemove)
                                                Next
                                            End If
                                            ' The requested cycle and term must exist among the
                                            ' remaining prices; otherwise IncompleteData is
                                            ' returned with the cycle shown as its integer value.
                                            ' The matching price supplies SalePrice and
                                            ' BillingDetails for the new subscription.
                                            If Not skuPriceList.Exists(Function(x) x.BillingCycleType = duration AndAlso x.CommitmentTerm = upgradedFrom) Then
                                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.IncompleteData, "Selected product [" & offerName & "] with term duration '" & upgradedFrom & "' and billing cycle '" & CType(duration, Integer) & "'  does not exist in associated server package", False)
                                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                Return ActResponse
                                            End If
                                            billingDetails = skuPriceList.Find(Function(x) x.BillingCycleType = duration AndAlso x.CommitmentTerm = upgradedFrom)
                                            ' A SKU offer is recorded with MSOfferId
                                            ' "ProdId:SkuId", ProdDetailId as OfferId, the first
                                            ' key segment as SubscriptionName, and
                                            ' IsCommercialSaaSProduct set. That flag routes later
                                            ' updates of this subscription through the commercial
                                            ' branch above.
                                            newMPoffer = New BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                                .IsProvisioned = False,
                                                .IsUpgraded = False,
                                                .MSOfferId = String.Format("{0}:{1}", validSkuOfferCSPPackage(0)("ProdId"), validSkuOfferCSPPackage(0)("SkuId")),
                                                .MSSubscriptionId = Guid.Empty,
                                                .MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Invalid,
                                                .MSOfferName = validSkuOfferCSPPackage(0)("SkuTitle"),
                                                .O365HostingDetailId = 0,
                                                .O365HostingId = O365Hosting.O365HostingId,
                                                .O365ParentSubscriptionId = Guid.Empty,
                                                .OfferId = CInt(validSkuOfferCSPPackage(0)("ProdDetailId")),
                                                .OfferName = validSkuOfferCSPPackage(0)("SkuTitle"),
                                                .ParentOfferId = 0,
                                                .Quantity = qty,
                                                .SubscriptionName = relatedTermBillings(0),
                                                .SubscriptionSetupDate = Date.Today,
                                                .UnitPrice = billingDetails.SalePrice,
                                                .UpgradedFrom = 0,
                                                .IsCommercialSaaSProduct = True,
                                                .BillingDetails = billingDetails,
                                                .DiscountInPercent = 0,
                                                .IsTrial = CBool(validSkuOfferCSPPackage(0)("IsTrial")),
                                                .SubscriptionProvVars = New SerializableDictionary(Of String, String)
                                            }
                                        Else
                                            ' Neither catalogue matched the name, so nothing is
                                            ' subscribed, and the remaining keys and the "mc-"
                                            ' step are not processed.
                                            ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "O365 offer [" & offerName & "] was not found in associated server package.", False)
                                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                            Return ActResponse
                                        End If
                                        If Not String.IsNullOrEmpty(addOnName) Then
                                            ' A parent name after "#" is accepted only for a
                                            ' package offer flagged IsAddOn, so SKU matches never
                                            ' qualify. A parent already on the hosting lends its
                                            ' OfferId and provider subscription id. Otherwise the
                                            ' parent is looked up among the package offers and
                                            ' queued ahead of the addon with the same quantity,
                                            ' and the addon points at it by OfferId only. A parent
                                            ' found nowhere returns Failure.
                                            If validOfferCSPPackage Is Nothing OrElse validOfferCSPPackage.Length < 1 OrElse Not Convert.ToBoolean(validOfferCSPPackage(0)("IsAddOn")) Then
                                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "O365 offer [" & offerName & "] is marked as addon for [" & addOnName & "] in request, but selected offer is not marked as AddOn on server.", False)
                                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                Return ActResponse
                                            End If
                                            If O365Hosting.O365SubscriptionsList.Exists(Function(s) s.OfferName = addOnName) Then
                                                Dim parentOffer = O365Hosting.O365SubscriptionsList.Find(Function(s) s.OfferName = addOnName)
                                                newMPoffer.ParentOfferId = parentOffer.OfferId
                                                newMPoffer.O365ParentSubscriptionId = parentOffer.MSSubscriptionId
                                                addedO365offers.Add(newMPoffer)
                                            Else
                                                Dim validParentOfferCSPPackage As DataRow() = offersDt.Select("CustomOfferName = '" & addOnName.Replace("'", "''") & "'")
                                                If Not validParentOfferCSPPackage Is Nothing AndAlso validParentOfferCSPPackage.Length > 0 Then
                                                    addedO365offers.Add(New BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                                        .IsProvisioned = False,
                                                        .IsUpgraded = False,
                                                        .MSOfferId = validParentOfferCSPPackage(0)("MSOfferId").ToString(),
                                                        .MSSubscriptionId = Guid.Empty,
                                                        .MSStatus = RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus.Invalid,
                                                        .MSOfferName = validParentOfferCSPPackage(0)("MSOfferName").ToString(),
                                                        .O365HostingDetailId = 0,
                                                        .O365HostingId = O365Hosting.O365HostingId,
                                                        .O365ParentSubscriptionId = Guid.Empty,
                                                        .OfferId = CInt(validParentOfferCSPPackage(0)("OfferId")),
                                                        .OfferName = validParentOfferCSPPackage(0)("CustomOfferName").ToString(),
                                                        .ParentOfferId = 0,
                                                        .Quantity = qty,
                                                        .SubscriptionName = validParentOfferCSPPackage(0)("CustomOfferName").ToString(),
                                                        .SubscriptionSetupDate = Date.Today,
                                                        .UnitPrice = CDbl(validParentOfferCSPPackage(0)("UnitPrice")),
                                                        .UpgradedFrom = 0
                                                    })
                                                    newMPoffer.ParentOfferId = CInt(validParentOfferCSPPackage(0)("OfferId"))
                                                    addedO365offers.Add(newMPoffer)
                                                Else
                                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "O365 parent offer [" & addOnName & "] for addon offer [" & offerName & "] was not found in associated server package", False)
                                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                    Return ActResponse
                                                End If
                                            End If
                                        Else
                                            'dont find any parent so add directly
                                            newMPoffer.ParentOfferId = 0
                                            addedO365offers.Add(newMPoffer)
                                        End If
                                        ' All queued offers go to SubscribeOffers in one call. On
                                        ' success they are appended to the loaded subscription
                                        ' list; on failure the method returns and later keys are
                                        ' not processed.
                                        If addedO365offers.Count > 0 Then
                                            Try
                                                O365Hosting.SubscribeOffers(MPHeader.EmployeeId, False, Date.Today, Guid.Empty, addedO365offers, dcpromo)
                                                O365Hosting.O365SubscriptionsList.AddRange(addedO365offers)
                                            Catch ex As Exception
                                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in subscribing new offers. Error: " & ex.Message, False)
                                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                                Return ActResponse
                                            End Try
                                        End If
                                    End If
                                End If
                            End If

                        End If

                    End If
                Next

                ' The collected "mc-" ids are applied after every other key. They need a domain
                ' and a non-empty companyregistrationnumber custom field. If either is missing,
                ' this is only logged, and ActResponse keeps the loop's result.
                If cspofferids.Count > 0 Then
                    If Not String.IsNullOrEmpty(domain) Then
                        If options.ContainsKey("companyregistrationnumber") = True AndAlso Not String.IsNullOrEmpty(options("companyregistrationnumber")) Then

                            Try
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast products found in package configurable options", Utility.IsExtendedLoggingEnabled)

                                Dim existingmimecastAccounts As List(Of DBCore.MimeCastAccount) = DBCore.MimeCastAccount.GETMimeCastAccounts(0, MPHeader.CompanyId, " ", domain, 0)
                                Dim mmacc As DBCore.MimeCastAccount

                                ' An existing account for the domain is reused with its code and
                                ' id. Otherwise a new account is built around the default
                                ' technical contact, and a missing default (ContactId below 1)
                                ' aborts with Failure.
                                If existingmimecastAccounts.Count > 0 Then
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast account already exists", Utility.IsExtendedLoggingEnabled)
                                    mmacc = existingmimecastAccounts(0)
                                    mmacc.AccountCode = existingmimecastAccounts(0).AccountCode
                                    mmacc.AccountId = existingmimecastAccounts(0).AccountId
                                Else
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast account does not exist previously, creating new account", Utility.IsExtendedLoggingEnabled)
                                    mmacc = New DBCore.MimeCastAccount()
                                    Dim defaultTechContact As DBCore.MimeCastTechnicalContacts = New DBCore.MimeCastTechnicalContacts()
                                    Try
                                        defaultTechContact = defaultTechContact.GETDefaultMimeCastTechnicalContacts()
                                    Catch ex As Exception
                                        Throw New Exception("Error in finding default technical contact for creating account. Details: " & ex.Message, ex)
                                    End Try
                                    If defaultTechContact.ContactId < 1 Then Throw New Exception("Default contact not found, please mark a technical contact as default in control panel and then try again.")
                                    mmacc.ContactEmail = defaultTechContact.ContactEmail
                                    mmacc.ContactId = defaultTechContact.ContactId
                                    mmacc.ContactName = defaultTechContact.ContactName
                                    mmacc.AccountCode = String.Empty
                                    mmacc.AccountId = 0
                                End If

                                ' Contact and address details are copied from the customer
                                ' resolved by the subscription mapping, overwriting those on an
                                ' existing account. The company id comes from the header.
                                Dim cust As BusinessObjects.Customer = BusinessObjects.Customer.GetCustomer(CustId)
                                mmacc.CustomerId = CustId
                                mmacc.Address = cust.Address1
                                mmacc.City = cust.City
                                mmacc.CompanyId = MPHeader.CompanyId
                                mmacc.CompanyName = cust.CompanyName
                                mmacc.CompanyRegistrationNumber = options("companyregistrationnumber")
                                mmacc.Country = cust.Country.CountryISOCode
                                mmacc.IsDeleted = False
                                mmacc.maximumRetention = 36160
                                ' The admin password is taken from the adminpassword custom field
                                ' when given, otherwise from the panel's MimeCastFixedPassword
                                ' setting, otherwise it is generated. An existing account's
                                ' password is replaced the same way.
                                If options("adminpassword") IsNot Nothing AndAlso Not String.IsNullOrEmpty(options("adminpassword")) Then
                                    mmacc.Password = options.Item("adminpassword")
                                Else
                                    If Not String.IsNullOrEmpty(Utility.GetRegistryKeyValueFromPanel("MimeCastFixedPassword")) Then
                                        mmacc.Password = Utility.GetRegistryKeyValueFromPanel("MimeCastFixedPassword")
                                    Else
                                        mmacc.Password = Utility.GetRandomPassword()
                                    End If
                                End If
                                ' Phone is the country code with "+", "." and every "00" removed,
                                ' followed by the number without "+", "." or "-". Example: code
                                ' "+44" and phone "123.456-789" give "44123456789".
                                mmacc.Phone = cust.PhoneCountryCode.Replace("+", "").Replace(".", "").Replace("00", "") & cust.Phone.Replace("+", "").Replace(".", "").Replace("-", "")
                                mmacc.PrimaryDomainName = domain
                                ' The mail platform follows the package type: MPType is compared
                                ' with the ServiceTypes values, and any other type leaves it
                                ' NotSpecified.
                                Select Case MPType
                                    Case ServiceTypes.Office365
                                        mmacc.SelectedMailPlatform = MailPlatform.o365
                                    Case ServiceTypes.SharedExchangeMailBox
                                        mmacc.SelectedMailPlatform = MailPlatform.Exhange
                                    Case Else
                                        mmacc.SelectedMailPlatform = MailPlatform.NotSpecified
                                End Select

                                mmacc.State = cust.State.StateName
                                mmacc.UmbrellaAccounts = String.Empty
                                mmacc.UserName = cust.CompanyName
                                ' A blank company name falls back to the first and last names
                                ' joined by a space.
                                If mmacc.UserName.Trim = "" Then mmacc.UserName = cust.FirstName & " " & cust.LastName
                                mmacc.Zip = cust.Zip

                                mmacc.NumberOfUsers = 0
                                mmacc.PackagesIds = String.Empty
                                mmacc.Packages = String.Empty
                                ' Same equal-quantity rule as the email-security-only mode: every
                                ' "mc-" option with a positive value must carry the same user
                                ' count. A value that is not numeric throws on the comparison, and
                                ' the account is not saved. The ids replace any PackagesIds
                                ' stored on an existing account.
                                For Each product As String In cspofferids.Keys
                                    If mmacc.NumberOfUsers <> 0 AndAlso cspofferids(product) <> 0 AndAlso cspofferids(product) <> mmacc.NumberOfUsers Then
                                        Throw New Exception("All selected products of MimeCast should have same value for number of users quantity.")
                                    End If

                                    If cspofferids(product) > 0 Then
                                        mmacc.NumberOfUsers = cspofferids(product)
                                        If product.Contains("|") Then
                                            mmacc.PackagesIds = String.Format("{0},{1}", mmacc.PackagesIds, product.Split("|")(0).Replace("mc-", "", True))
                                        Else
                                            mmacc.PackagesIds = String.Format("{0},{1}", mmacc.PackagesIds, product.Replace("mc-", "", True))
                                        End If

                                    End If
                                Next
                                ' As in the email-security-only mode, the API settings are
                                ' checked, package names are built from the catalogue with the
                                ' bare ids as fallback, and the account is saved.
                                mmacc.PackagesIds = mmacc.PackagesIds.Trim(",")
                                Dim whmcsSettings As DBCore.MimeCast = New DBCore.MimeCast(MPHeader.CompanyId)
                                Try
                                    Using sdr = whmcsSettings.GetMimeCastAPISettings(MPHeader.CompanyId)
                                        sdr.Read()
                                        sdr.Close()
                                    End Using
                                Catch ex As Exception
                                    If ex.Message.ToLower.Contains("no record") Then Throw New Exception("MimeCast API settings were not found", ex)
                                    Throw New Exception("Error in validating MimeCast API settings in control panel, Details: " & ex.Message, ex)
                                End Try

                                Try
                                    Dim mimcastproducts As JObject = JObject.Parse(whmcsSettings.GetProducts())("data")(0)("products")
                                    For Each productPair As KeyValuePair(Of String, JToken) In mimcastproducts
                                        Dim productid As String = productPair.Key
                                        Dim productText As String = productPair.Value.ToString()
                                        If mmacc.PackagesIds.Contains(productid) Then mmacc.Packages = String.Format("{0},{1}[{2}]", mmacc.Packages, productText, productid)
                                    Next
                                    mmacc.Packages = mmacc.Packages.Trim(","c)

                                Catch ex As Exception
                                    mmacc.Packages = mmacc.PackagesIds
                                End Try

                                Dim saveresp As String = mmacc.SaveUpdateAccount(True, DBCore.SystemSettings.GetSystemAuditAccount(mmacc.CustomerId, mmacc.CompanyId))
                                ' The save result is judged by the "errors" text. A failure is
                                ' stored in ActResponse but not returned, so the final success
                                ' rewrite leaves it in place.
                                If Not saveresp.ToLower().Contains("errors") Then
                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Success, "MimeCast account updated successfully", True)
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                Else
                                    ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in saving MimeCast account, Details: " & Utility.TrimStartString(saveresp, "errors:"), False)
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                                End If

                            Catch ex As Exception
                                ' Any exception in this step, such as the equal-quantity rule or a
                                ' missing default contact, becomes Failure. Addon and O365 changes
                                ' made earlier in the call are not undone.
                                ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Failure, "Error in saving MimeCast account, Details: " & ex.Message, False)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, ActResponse.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                            End Try
                        Else
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast products found in package configurable options, but company registration number product custom field is missing.", Utility.IsExtendedLoggingEnabled)
                        End If

                    Else
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, MethodInfo.GetCurrentMethod().Name, Nothing, Nothing, "MimeCast products found in package configurable options, but domain name is missing", Utility.IsExtendedLoggingEnabled)
                    End If
                End If
                ' Only a result that is still successful is replaced by the summary message.
                ' Failed addon cancellations and failed account saves that did not return keep
                ' their own response.
                If ActResponse.ResponseStatus Then ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.Success, "Config options updated on server.", True)
            End If

        Else
            ActResponse = New BusinessObjects.ResponseArguments(MethodInfo.GetCurrentMethod().Name, ResponseCodes.InvalidCredentials, ResponseCodes.InvalidCredentials.ToString.Replace("_", ""), False)
        End If

        Return ActResponse
    End Function

#End Region

End Class
