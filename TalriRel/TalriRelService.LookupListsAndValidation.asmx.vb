Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web.Caching
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.DataModels
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Variable created to save the audit account format in a variable so that it does not need
    ''' to be constructed repeatedly for every function.
    ''' </summary>
    ''' <remarks></remarks>
    Private _AuditAccount As String

#Region "Helper Methods"

#Region "Fill Methods"

#Region "System Settings"


    ''' <summary>
    ''' Builds the subscription dropdown as JSON. It starts with three fixed options, then adds one
    ''' option per active package type, but only when that module is enabled for the session and the
    ''' customer's access templates allow it.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function FillSubscriptionOptionsForDC()

        ' The whole body runs as a lambda handed to InPageScriptMethodExecutor.Execute, and the
        ' JSON string the lambda returns becomes the result of the web method.
        Return InPageScriptMethodExecutor.Execute(
            Function()
                ' Runs before any Resources.Content string is read, so the option texts below are
                ' looked up under the culture it sets.
                SetThreadCulture()

                Dim mainJson As New JObject()
                Dim subsriptionOptionsJsonArr As New JArray()
                ' AddFirst prepends, so the three calls end up in reverse order: value "2"
                ' (String038) comes first, then "1" (String039), then "0" (String040). Options
                ' added later with Add are appended after these three.
                subsriptionOptionsJsonArr.AddFirst(New JObject(New JProperty("text", Resources.Content.String040), New JProperty("value", "0")))
                subsriptionOptionsJsonArr.AddFirst(New JObject(New JProperty("text", Resources.Content.String039), New JProperty("value", "1")))
                subsriptionOptionsJsonArr.AddFirst(New JObject(New JProperty("text", Resources.Content.String038), New JProperty("value", "2")))
                ' The empty DataSet is handed to GetPackageTypes, and the DataSet it returns
                ' replaces it. Only its first table is read below.
                Dim packageTypes As New DataSet
                Dim customerAccessTemplates As AccessTemplates
                Try
                    ' Read once before the loop and reused for every row. When it is Nothing,
                    ' every module-level check below adds the option without a template
                    ' restriction.
                    customerAccessTemplates = Helper.CustomerAccessTemplates
                    packageTypes = Products.GetPackageTypes(packageTypes, "productTypes")
                    For Each dr As DataRow In packageTypes.Tables(0).Rows
                        ' Inactive package types are skipped entirely, so their options never
                        ' appear whatever the session settings are.
                        If dr("IsActive") = True Then
                            If dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.Exchange Then
                                ' The Exchange option needs the ExEnabled session flag, position 0
                                ' of the MdlInfo session value equal to "1", and (if templates
                                ' exist) ExchManagement. Only then is value "3" appended.
                                If Session("ExEnabled") = True Then
                                    ' MdlInfo is read by position. In this method, position 0
                                    ' gates Exchange, 4 gates Lync, 2 gates SharePoint and 3 gates
                                    ' CRM, RDS and WorkFromHome.
                                    If System.Web.HttpContext.Current.Session("MdlInfo")(0) = "1" Then

                                        ' This pattern repeats for each package type: no templates
                                        ' means the option is allowed, and templates present means
                                        ' the matching permission flag must be True.
                                        If customerAccessTemplates IsNot Nothing Then
                                            If customerAccessTemplates.ExchManagement Then
                                                ' Both branches add the same text/value pair. They
                                                ' differ only in whether a template permission was
                                                ' checked first.
                                                subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String037), New JProperty("value", "3")))
                                            End If
                                        Else
                                            subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String037), New JProperty("value", "3")))
                                        End If
                                    End If
                                End If

                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.Azure Then
                                ' Office 365 is gated by the company's module info looked up from
                                ' the session CompanyId, not by MdlInfo. It produces value "7".
                                If Helper.GetModuleInfo(Session("CompanyId")).IsOffice365Enabled Then
                                    If customerAccessTemplates IsNot Nothing Then
                                        If customerAccessTemplates.AllowO365Management Then
                                            subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.O365SvcEnabled), New JProperty("value", "7")))
                                        End If
                                    Else
                                        subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.O365SvcEnabled), New JProperty("value", "7")))
                                    End If

                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.Lync Then
                                ' Session("OCS") holds a pipe-delimited string, and its first
                                ' segment is converted with CBool. For example, "True|..." passes
                                ' and "False|..." stops here. A missing session entry raises an
                                ' exception, which the Catch below rethrows.
                                If CBool(Session("OCS").ToString.Split("|")(0)) Then
                                    If System.Web.HttpContext.Current.Session("MdlInfo")(4) = "1" Then
                                        If customerAccessTemplates IsNot Nothing Then
                                            If customerAccessTemplates.AllowLyncManage Then
                                                ' Lync maps to value "4". The value numbers are not
                                                ' in package-type order, so the client must match on
                                                ' value and not on position.
                                                subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String036), New JProperty("value", "4")))
                                            End If
                                        Else
                                            subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String036), New JProperty("value", "4")))
                                        End If
                                    End If
                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.Sharepoint Then
                                ' SharePoint follows the same pipe-delimited session check as
                                ' Lync, using the SP entry and MdlInfo position 2, and yields
                                ' value "5".
                                If CBool(Session("SP").ToString.Split("|")(0)) Then
                                    If System.Web.HttpContext.Current.Session("MdlInfo")(2) = "1" Then
                                        If customerAccessTemplates IsNot Nothing Then
                                            If customerAccessTemplates.AllowSPManagement Then
                                                subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String035), New JProperty("value", "5")))
                                            End If
                                        Else
                                            subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String035), New JProperty("value", "5")))
                                        End If
                                    End If
                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.MSCRM Then
                                ' CRM uses the CRM session entry and MdlInfo position 3, and
                                ' yields value "6".
                                If CBool(Session("CRM").ToString.Split("|")(0)) Then
                                    If System.Web.HttpContext.Current.Session("MdlInfo")(3) = "1" Then
                                        If customerAccessTemplates IsNot Nothing Then
                                            If customerAccessTemplates.AllowCRMManagement Then
                                                subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String034), New JProperty("value", "6")))
                                            End If
                                        Else
                                            subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.String034), New JProperty("value", "6")))
                                        End If
                                    End If


                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.ActiveDirectory Then
                                ' Active Directory has no session or module gate; only the
                                ' ADManage template flag (when templates exist) decides whether
                                ' value "8" is added.
                                If customerAccessTemplates IsNot Nothing Then
                                    If customerAccessTemplates.ADManage Then
                                        subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.ADServiceENabled), New JProperty("value", "8")))
                                    End If
                                Else
                                    subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.ADServiceENabled), New JProperty("value", "8")))
                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.RDS Then
                                ' RDS is added as value "9" only when MdlInfo position 3 equals
                                ' "9". No template check is made here.
                                If System.Web.HttpContext.Current.Session("MdlInfo")(3) = "9" Then

                                    subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.strRDSServiceEnabled), New JProperty("value", "9")))
                                End If
                            ElseIf dr("PackageTypeId") = RendaVik.TalriRel.Utility.Constants.PackageTypes.WorkFromHome Then
                                ' WorkFromHome is added as value "10" only when MdlInfo position 3
                                ' equals "8". Because it tests the same position as RDS and CRM,
                                ' at most one of RDS and WorkFromHome can appear.
                                If System.Web.HttpContext.Current.Session("MdlInfo")(3) = "8" Then
                                    subsriptionOptionsJsonArr.Add(New JObject(New JProperty("text", Resources.Content.strWFHServiceEnabled), New JProperty("value", "10")))
                                End If

                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' A bare Throw rethrows the original exception with its stack trace, so any
                    ' failure reaches the executor wrapper unchanged and no partial list is
                    ' returned.
                    Throw
                End Try

                packageTypes = Nothing

                ' The client receives show=True, initialValue "0" (which selects the String040
                ' entry, third in the list) and the items array.
                mainJson.Add(New JProperty("show", True))
                mainJson.Add(New JProperty("initialValue", "0"))
                mainJson.Add(New JProperty("items", subsriptionOptionsJsonArr))

                ' The JObject is serialized to a string, so callers receive JSON text rather than
                ' an object graph.
                Return JsonConvert.SerializeObject(mainJson)
            End Function)

    End Function


    ''' <summary>
    ''' Get the account status list form all account statuses except active and returns it in JSON format.
    ''' </summary>
    ''' <returns>Returns a JSON Array of Account Status Objects</returns>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function GetAccountStatuses()

        ' Builds a status dropdown from the ServiceStatus enum rather than the database, so adding
        ' an enum member automatically adds an option.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' Called through Helper explicitly, while the other
                                                      ' methods here call SetThreadCulture unqualified.
                                                      ' Either way it runs before the resource strings are
                                                      ' read.
                                                      Helper.SetThreadCulture()
                                                      ' Json element for reference data
                                                      Dim container As New JObject()
                                                      ' The SelectStatus placeholder is added with value
                                                      ' "0" before the enum loop, so it always comes
                                                      ' first.
                                                      Dim itemsArray As New JArray()
                                                      ' Place a default 'All Statuses' option
                                                      itemsArray.Add(New JObject(New JProperty("text", Resources.Content.SelectStatus), New JProperty("value", "0")))
                                                      ' Add an option for all possible account statuses
                                                      For Each value As Integer In [Enum].GetValues(GetType(BusinessObjects.Hosting.Constants.ServiceStatus))
                                                          ' Create a JSON object for each possible account status
                                                          Dim item As New JObject()
                                                          ' The display text is the enum member name with
                                                          ' underscores turned into spaces; for example, a
                                                          ' member named A_B is shown as "A B". The value is
                                                          ' the member's integer.
                                                          item("text") = [Enum].GetName(GetType(BusinessObjects.Hosting.Constants.ServiceStatus), value).Replace("_", " ")
                                                          item("value") = value
                                                          ' Add the account status object to the array
                                                          itemsArray.Add(item)
                                                      Next
                                                      ' Add the set of account statuses to the container
                                                      container.Add(New JProperty("show", False))
                                                      ' Unlike the other lists here, this container is
                                                      ' sent with show=False. initialValue "0" matches the
                                                      ' placeholder's value.
                                                      container.Add(New JProperty("initialValue", "0"))
                                                      container.Add(New JProperty("items", itemsArray))
                                                      ' Serialize the account status options to JSON
                                                      Return JsonConvert.SerializeObject(container)
                                                  End Function)
    End Function

    ''' <summary>
    ''' Gets the country list available in the database.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function FillCountries()

        ' Builds the country dropdown from a data reader, turning each row into a text/value pair
        ' of CountryName and CountryId.
        Return InPageScriptMethodExecutor.Execute(
            Function()
                SetThreadCulture()

                Dim container As New JObject()
                Dim itemsArray As New JArray()

                ' The Using block disposes the reader even if a row conversion throws. The
                ' explicit Close inside it only ends reading earlier.
                Using countries As SqlDataReader = SystemSettings.GetCountries()
                    While countries.Read()
                        ' Items keep the order in which the reader returns rows, so any sorting
                        ' must come from SystemSettings.GetCountries.
                        itemsArray.Add(New JObject(New JProperty("text", countries("CountryName")), New JProperty("value", countries("CountryId"))))
                    End While
                    countries.Close()
                End Using

                ' Add the default text
                itemsArray.AddFirst(New JObject(New JProperty("text", Resources.Content.SelectCountry), New JProperty("value", "0")))
                ' Add the set of locations to the container    
                container.Add(New JProperty("show", True))
                ' initialValue "0" selects the placeholder, so no country is preselected.
                container.Add(New JProperty("initialValue", "0"))
                container.Add(New JProperty("items", itemsArray))


                Return JsonConvert.SerializeObject(container)
            End Function)
    End Function


    ''' <summary>
    ''' Gets the language list available in the database.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function FillLanguages(CompanyId As String)

        ' Builds the language dropdown for the given CompanyId. The value is LanguageCode, not a
        ' numeric id.
        Return InPageScriptMethodExecutor.Execute(
            Function()
                Helper.SetThreadCulture()
                Dim container As New JObject()
                Dim itemsArray As New JArray()

                ' CompanyId is passed as received. The set of languages returned depends on that
                ' argument, not on the session company.
                Using languages As SqlDataReader = SystemSettings.GetLanguages(CompanyId)
                    While languages.Read()

                        ' The text column is read by the literal name shown. The reader returned
                        ' by GetLanguages must expose a column with exactly that name, or the
                        ' indexer throws.
                        itemsArray.Add(New JObject(New JProperty("text", languages("LanguageName & ' (' & LanguageCode & ')'")), New JProperty("value", languages("LanguageCode"))))

                    End While
                    languages.Close()
                End Using

                ' Add the set of locations to the container
                container.Add(New JProperty("show", True))
                ' No initialValue is added here, unlike the other dropdowns, so the client's
                ' default selection applies.
                container.Add(New JProperty("items", itemsArray))

                Return JsonConvert.SerializeObject(container)
            End Function)
    End Function
    ''' <summary>
    ''' Function to get list of all timezones in Vue
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function FillTimeZones()

        ' Builds the full time-zone list and preselects the session company's default time zone.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      SetThreadCulture()

                                                      Dim container As New JObject()
                                                      Dim itemsArray As New JArray()

                                                      Try
                                                          ' Each item's value is TimeZoneId. The initialValue
                                                          ' set below must be of the same kind to match an
                                                          ' item.
                                                          Using timezones As SqlDataReader = SystemSettings.GetTimeZones()
                                                              While timezones.Read()
                                                                  itemsArray.Add(New JObject(New JProperty("text", timezones("TimeZoneTime")), New JProperty("value", timezones("TimeZoneId"))))
                                                              End While
                                                          End Using

                                                          ' The default comes from a second query keyed on the
                                                          ' session CompanyId.
                                                          Using rdTimezones As SqlDataReader = SystemSettings.GetCompanyDefaultTimezone(System.Web.HttpContext.Current.Session("CompanyId"))
                                                              ' The Boolean result of Read is ignored. If the
                                                              ' company has no default row, reading the column on
                                                              ' the next line throws and the Catch rethrows it.
                                                              rdTimezones.Read()
                                                              ' initialValue is added before show and items, so it
                                                              ' appears first in the serialized object; the client
                                                              ' reads keys by name.
                                                              container.Add(New JProperty("initialValue", rdTimezones("TimeZoneId")))
                                                              rdTimezones.Close()

                                                          End Using

                                                          ' show and items are added only after both readers
                                                          ' succeed, so a failure never yields a half-built
                                                          ' container.
                                                          container.Add(New JProperty("show", True))
                                                          container.Add(New JProperty("items", itemsArray))

                                                      Catch ex As Exception

                                                          ' Rethrows unchanged so the executor wrapper sees
                                                          ' the original exception and stack trace.
                                                          Throw

                                                      End Try
                                                      ' Serializes whatever the container holds; on the
                                                      ' success path that is initialValue, show and items.
                                                      Return JsonConvert.SerializeObject(container)
                                                  End Function)

    End Function
#End Region
#End Region
    '<summary>
    ' Method to get customer time zone
    '</summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function GetCustomerTimeZone(customerId As Integer)
        ' Builds the same time-zone list as FillTimeZones but preselects the zone stored on one
        ' customer instead of the company default.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      SetThreadCulture()

                                                      Dim container As New JObject()
                                                      Dim itemsArray As New JArray()
                                                      ' This reader is not wrapped in Using and is
                                                      ' released only by the explicit Close after the
                                                      ' loop.
                                                      Dim timeZones As SqlDataReader
                                                      timeZones = SystemSettings.GetTimeZones()
                                                      While timeZones.Read()
                                                          ' The value here is the TimeZone column, not
                                                          ' TimeZoneId as in FillTimeZones. That lets it match
                                                          ' the customer's TimeZone value used as initialValue
                                                          ' below.
                                                          itemsArray.Add(New JObject(New JProperty("text", timeZones("TimeZoneTime")), New JProperty("value", timeZones("TimeZone"))))
                                                      End While
                                                      timeZones.Close()

                                                      ' The customer row is fetched by the integer
                                                      ' customerId argument. Read's result is not checked,
                                                      ' so a missing customer makes the column read throw.
                                                      Using customer As SqlDataReader = Clients.GetCustomerByCustomerId(customerId)
                                                          customer.Read()
                                                          ' The customer's stored TimeZone becomes
                                                          ' initialValue, so the client preselects the item
                                                          ' whose value equals it.
                                                          container.Add(New JProperty("initialValue", customer("TimeZone")))
                                                      End Using
                                                      container.Add(New JProperty("show", True))
                                                      container.Add(New JProperty("items", itemsArray))
                                                      ' Returns the serialized container, which holds
                                                      ' initialValue, show and items.
                                                      Return JsonConvert.SerializeObject(container)
                                                  End Function)

    End Function

#End Region

#Region "Clients"
    ''' <summary>
    ''' This method generates the Vue Grid Markup for the clients list dashboard page.
    ''' </summary>
    ''' <param name="CompanyId">The current Company Id against which the grid is populated</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function GetClientGrid(CompanyId As String)
        'Derived from checkes based upon method parameters
        CompanyId = RendaVik.TalriRel.Utility.Utility.Sanitize(CompanyId)

        ' Returns a grid definition (pager, sort and columns) rather than row data. The CompanyId
        ' argument, sanitized above, is not used inside the lambda.
        Return InPageScriptMethodExecutor.Execute(
            Function()
                ' Sets the culture before the resource-based column titles and pager labels are
                ' read.
                SetThreadCulture()

                ' ClientMode is set to False on a new grid. The pager object is always created,
                ' even when paging is then disabled.
                Dim vueGrid As New Vue.Grid
                vueGrid.ClientMode = False
                vueGrid.pager = New Vue.GridPager

                ' A positive configured page size turns paging on and sizes pages with it. Zero or
                ' a negative value leaves pager.Allowed False, and the other pager fields stay
                ' unset.
                If Helper.GetGridPageSize > 0 Then
                    vueGrid.pager.Allowed = True
                    vueGrid.pager.Of = Resources.Content.String308
                    ' Paging starts at offset 0, the first page.
                    vueGrid.pager.Offset = 0
                    ' PerPage receives a resource string, so it carries label text rather than the
                    ' numeric size, which is held in Size.
                    vueGrid.pager.PerPage = Resources.Content.AD0000302
                    vueGrid.pager.Showing = Resources.Content.Showing
                    vueGrid.pager.Size = Helper.GetGridPageSize
                Else
                    vueGrid.pager.Allowed = False
                End If

                ' Sort preferences are looked up by page path and grid id. When none are saved,
                ' the default is customerid descending.
                vueGrid.sort = Helper.GetVueGridSortPreferences("~/rcc/clients/clientslist.aspx.vb", "gv_list", "customerid", System.Web.UI.WebControls.SortDirection.Descending)

                vueGrid.schema = New Vue.GridSchema
                Dim gridColumns As New List(Of Vue.GridColumn)

                ' Column keys must match the property names in the row data the client binds to
                ' this grid. The titles come from resources so they follow the thread culture.
                gridColumns.Add(New Vue.GridColumn With {.Key = "select", .Title = Resources.Content.GN0000370, .Type = Vue.ColumnType.checkbox, .CssClass = "col-xs-1"}) 'Select
                ' companyid is sent in the schema but marked not viewable, so it is available to
                ' the client without being shown as a column.
                gridColumns.Add(New Vue.GridColumn With {.Key = "companyid", .Viewable = False}) 'Company Id
                gridColumns.Add(New Vue.GridColumn With {.Key = "status", .Title = Resources.Content.String385, .CssClass = "col-sm-1 hidden-xs"}) 'Account Status
                gridColumns.Add(New Vue.GridColumn With {.Key = "customerid", .Title = Resources.Content.GN0000678, .CssClass = "col-xs-1 hidden-xs"}) 'Customer Id
                gridColumns.Add(New Vue.GridColumn With {.Key = "customernumber", .Title = Resources.Content.GN000924, .CssClass = "col-xs-1 hidden-xs"}) 'Customer Account Number
                ' Each column's CssClass holds the responsive width and visibility classes, so
                ' columns marked hidden-xs disappear on the smallest screens.
                gridColumns.Add(New Vue.GridColumn With {.Key = "whmcs_userid", .Title = Resources.Content.USM0159, .CssClass = "col-xs-1 hidden-xs"}) 'WHMCS User ID
                gridColumns.Add(New Vue.GridColumn With {.Key = "name", .Title = Resources.Content.GN000170, .CssClass = "col-sm-2 col-xs-3"}) 'Client Name
                gridColumns.Add(New Vue.GridColumn With {.Key = "custcompanyname", .Title = Resources.Content.GN00001077, .CssClass = "col-sm-2 col-xs-3"}) 'CustomerCompanyName
                ' The column list order here is the order in which the schema lists the columns.
                vueGrid.schema.Columns = gridColumns

                ' Converted by Helper.ParseToCamelCaseJSON instead of JsonConvert, so property
                ' names such as ClientMode reach the client in camel case.
                Return Helper.ParseToCamelCaseJSON(vueGrid)
            End Function)
    End Function


#End Region

    ''' <summary>
    ''' Exposes the encrypted audit string that the parameterless Validate stores in _AuditAccount.
    ''' It stays Nothing until a Validate call reaches that assignment on this instance.
    ''' </summary>
    Public ReadOnly Property AuditAccount As String
        Get
            ' Returns the stored field as is; nothing is rebuilt per call.
            Return _AuditAccount
        End Get
    End Property

#Region " Webservicemanager Authorization "

    ''Overiding emthod, that takes Authentication token for firther processing on subsequent webservice calls
    Private Function Validate(ByRef token As String) As Boolean
        ' Starts as False and is then overwritten by the header-based Validate, whose result this
        ' overload returns unchanged.
        Dim isAuthenticate As Boolean = False
        isAuthenticate = Validate()
        ' A new token is issued only when the caller supplied none. An existing token is passed
        ' through untouched.
        If String.IsNullOrEmpty(token) Then
            ' A new GUID string is used as the cache key, so collisions with existing entries are
            ' practically impossible.
            token = Guid.NewGuid.ToString()
            ' Maps the token to the header's user name with no absolute expiry and a 60-minute
            ' sliding window, so each cache access within an hour keeps the entry alive. Cache.Add
            ' does not replace an existing key.
            HttpRuntime.Cache.Add(token, MPHeader.UserName, Nothing, Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(60), Caching.CacheItemPriority.Normal, Nothing)
            ' The token is written back to the header as well as to the ByRef argument, so both
            ' the caller and later processing can see it.
            MPHeader.SetAuthenticationToken(token)
        End If
        Return isAuthenticate
    End Function

    ''' <summary>
    ''' Add a user with administrative information about customer and logged in user , also validate requests origins
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <SoapHeader("MPHeader")>
    Private Function Validate() As Boolean
        ' All three conditions must hold (header present, user name and password non-empty).
        ' Otherwise no lookup is made and the method falls through to return False.
        If MPHeader IsNot Nothing AndAlso Not String.IsNullOrEmpty(MPHeader.UserName) AndAlso Not String.IsNullOrEmpty(MPHeader.UserPassword) Then
            Dim apiEmployee As SqlDataReader = Nothing
            Try
                ' The credentials are checked by the data layer. Any exception from here down to
                ' the IP check falls to the Catch, and the method then returns False.
                apiEmployee = RendaVik.TalriRel.DBCore.SystemSettings.AuthenticateAPIRequest(MPHeader.UserName, MPHeader.UserPassword)
                ' Read's result is not checked. If no matching row exists, the column reads below
                ' throw, which ends in a False result.
                apiEmployee.Read()
                ' Fields are parsed from strings, so a non-numeric CompanyId or EmployeeId throws
                ' and likewise ends in False.
                MPHeader.SetCompanyInfo(Integer.Parse(apiEmployee("CompanyId").ToString))
                MPHeader.SetEmployeeInfo(Integer.Parse(apiEmployee("EmployeeId").ToString), apiEmployee("FirstName") & " " & apiEmployee("LastName"))
                ' The allowed-IP list is copied out before the reader is closed, because the
                ' reader cannot be read after Close.
                Dim APIAllowedIPs As String = apiEmployee("APIAllowedIPs").ToString
                apiEmployee.Close()
                ' Impersonation is honoured only when the authenticated company id is 1 and
                ' ImpersonateAsResellerId is non-zero. Every other caller keeps the identity set
                ' above.
                If MPHeader.CompanyId = 1 AndAlso MPHeader.ImpersonateAsResellerId <> 0 Then
                    Try
                        Dim OwnerCompanyId As String = String.Empty
                        Dim OwnerEmailAddress As String = String.Empty
                        Using resellerCustomer As SqlDataReader = Clients.GetCustomerByCustomerId(MPHeader.ImpersonateAsResellerId)
                            resellerCustomer.Read()
                            ' An OwnerId of "0" leaves OwnerCompanyId empty, so the company and
                            ' employee set from the credentials remain in effect.
                            If resellerCustomer("OwnerId") <> "0" Then
                                OwnerCompanyId = resellerCustomer("OwnerId")
                            End If
                            resellerCustomer.Close()
                        End Using
                        If Not String.IsNullOrEmpty(OwnerCompanyId) Then
                            ' The header's company is switched to the reseller's owner company
                            ' before its admin employee is looked up, so the audit string below
                            ' records the impersonated identity.
                            MPHeader.SetCompanyInfo(OwnerCompanyId)
                            Using RsCompanyAdmin As SqlDataReader = Clients.GetAdminEmployeeofCompany(OwnerCompanyId)
                                RsCompanyAdmin.Read()
                                MPHeader.SetEmployeeInfo(RsCompanyAdmin("EmployeeID"), RsCompanyAdmin("FirstName") & " " & RsCompanyAdmin("LastName"))
                                RsCompanyAdmin.Close()
                            End Using
                        End If
                    Catch Ex As Exception
                        ' If the lookup fails after the header's company has changed from 1,
                        ' validation fails. If the company is still 1, the error is swallowed and
                        ' validation continues with the original identity.
                        If MPHeader.CompanyId <> 1 Then Return False
                    End Try
                End If
                Dim Source As String = RendaVik.TalriRel.Utility.Constants.LoginType.API.ToString
                Dim AuditAccount As String = Source & "|API|" & MPHeader.EmployeeId & "|" & Context.Request.UserHostAddress.ToLower & "|" & MPHeader.CompanyId & "|API"
                ' Stored encrypted on the instance before the IP check, so AuditAccount is set
                ' even when the IP check then fails.
                _AuditAccount = RendaVik.TalriRel.Utility.Utility.Encrypt(AuditAccount)
                Dim ipas As List(Of String) = Helper.GetClientIPsList()
                If Not String.IsNullOrEmpty(APIAllowedIPs) Then
                    Dim valid As Boolean = False
                    For Each apiAllIP As String In APIAllowedIPs.Trim.Trim(",").Split(",")
                        ' An entry matches only if it is exactly equal to one of the client IPs
                        ' from Helper.GetClientIPsList; no ranges or wildcards are interpreted.
                        If ipas.Exists(Function(step1) (step1 = apiAllIP.Trim())) Then
                            valid = True
                            Exit For
                        End If
                    Next
                    ' With a non-empty allow list, the result depends only on whether some entry
                    ' matched.
                    Return valid
                End If
                ' An empty APIAllowedIPs value means no IP restriction, so authenticated
                ' credentials alone succeed.
                Return True
            Catch ex As Exception
            Finally
                If apiEmployee IsNot Nothing AndAlso Not apiEmployee.IsClosed Then
                    apiEmployee.Close()
                End If
                apiEmployee = Nothing
            End Try
        End If
        ' Reached when the header check fails or when any exception was caught above.
        Return False
    End Function
    ''' <summary>
    ''' Validate_Customer's_Company
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    ''' <remarks></remarks>
    Private Function ValidateCustomerCompany(ByVal CustomerId As Integer) As ResponseArguments
        ' Stays Nothing only if neither branch assigns it. In practice the Try or the Catch always
        ' sets it.
        Dim result As ResponseArguments = Nothing
        Try
            Using requestCustomer As SqlDataReader = Clients.GetCustomerByCustomerId(CustomerId)
                requestCustomer.Read()
                ' The customer's CompanyID must equal the company on the header, which may be an
                ' impersonated owner company set in Validate.
                If MPHeader.CompanyId <> requestCustomer("CompanyID") Then
                    result = New ResponseArguments("Validate customer company", ResponseCodes.NoAccess, "Invalid customer, record does not belong to current company.", False)
                Else
                    result = New ResponseArguments("Validate customer company", ResponseCodes.Success, "validated successfully.", True)
                End If
                requestCustomer.Close()
            End Using

        Catch ex As Exception
            ' A data-layer exception whose message contains "no records found" is reported as
            ' NoAccess, just like a customer from another company, so the caller cannot tell the
            ' two apart.
            If ex.Message.ToLower.Contains("no records found") Then
                result = New ResponseArguments("Validate customer company", ResponseCodes.NoAccess, "Invalid customer, record does not belong to current company.", False)
            Else
                ' Any other exception is reported with the Exception response code instead of
                ' NoAccess.
                result = New ResponseArguments("Validate customer company", ResponseCodes.Exception, "Error in validating customer company.", False)
            End If

        End Try
        ' Always a ResponseArguments whose last constructor argument is True only on a company
        ' match.
        Return result
    End Function
    ''' <summary>
    ''' Validate_AD_OrgId's_Company
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    ''' <remarks></remarks>
    Private Function ValidateADOrgCompany(ByVal HostedOrgId As Integer) As ResponseArguments
        ' Every path below assigns result, so it is always set before the Return.
        Dim result As ResponseArguments

        ' Ids of zero or below are rejected as missing arguments without touching the database.
        If CustomExtension.IsNull(HostedOrgId) OrElse HostedOrgId < 1 Then
            result = New ResponseArguments("Validating hosted org id", ResponseCodes.MissingArguments, "Hosted Org Id is missing", False)
        Else
            Try
                Dim customerID As Integer = 0
                Using requestADOrg As SqlDataReader = ActiveDirectory.GetHostedOrg(HostedOrgId)
                    requestADOrg.Read()
                    ' The hosted org's owning customer id is read first. Ownership is then decided
                    ' by the customer check rather than by the org itself.
                    customerID = requestADOrg("CustomerID")
                    requestADOrg.Close()
                End Using
                ' Delegates to ValidateCustomerCompany, so a successful org lookup returns that
                ' method's codes and messages.
                result = ValidateCustomerCompany(customerID)
            Catch ex As Exception
                ' Any failure looking up the org, including a missing row, is reported as an
                ' Exception code, not as NoAccess.
                result = New ResponseArguments("Validating hosted org id", ResponseCodes.Exception, "Error in validating Hosted Org Id", False)
            End Try
        End If
        ' Returns the missing-argument, delegated or exception result.
        Return result
    End Function

#End Region

End Class
