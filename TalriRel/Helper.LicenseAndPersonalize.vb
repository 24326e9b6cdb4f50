' Helper methods that reshape price DataSets, write and read CSV files, re-activate the license,
' and load per-company branding and locale into the ASP.NET session. The price parser turns each
' currency-matched table into a two-table DataSet: one header row, then one row per offer. Both
' license methods build the same padded key from stored license fields and the installation id,
' send it through LicenseV2.ActivateLicenseViaWrapper, and store the response with UpdateLicense.
' They call Work, or WorkApplication and WorkCache, only after that succeeds; failures are logged
' to Logs\License.log. Personalize needs a live HttpContext with CompanyId in session, reads
' several database rows in a fixed order, and ends with a block of session writes.
Imports System.Text
Imports System.Web
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DataModels
Imports System.Web.UI
Imports RendaVik.O365.DataModels
Imports System.IO
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.RemoteServer
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Google.Authenticator

Partial Public Class Helper

    ''' <summary>
    ''' Each entry in currencies is split on "|" into code, price group id and price group name, and
    ''' the code is matched case-insensitively as a substring of each table's name. For example,
    ''' "usd|12|Retail" matches a table named "Prices_USD", giving pgId "12" and pgName "Retail".
    ''' Tables that match no entry produce no DataSet, so the result can be shorter than
    ''' dsPrices.Tables and is empty when nothing matches.
    ''' </summary>
    Public Shared Function ParseCSPOfferPricesDataSetTechData(dsPrices As DataSet, currencies As List(Of String)) As List(Of DataSet)
        Dim ResultList As New List(Of DataSet)
        For Each dt As DataTable In dsPrices.Tables
            Dim pgId As String = "0"
            Dim pgName As String = String.Empty
            Dim priceFoundForCurrency As Boolean = False
            For Each cur As String In currencies
                ' The first matching currency wins because of Exit For. An entry with fewer than
                ' three "|" parts throws IndexOutOfRangeException once it matches.
                If dt.TableName.ToLower.Contains(cur.Split("|"c)(0).ToLower) Then
                    priceFoundForCurrency = True
                    pgId = cur.Split("|"c)(1)
                    pgName = cur.Split("|"c)(2)
                    Exit For
                End If
            Next
            ''Skip the table if the price for currency not found.
            If Not priceFoundForCurrency Then
                Continue For
            End If
            ' Each result DataSet holds two tables in a fixed order: index 0 is the single detail
            ' row (currency, PGId, PGName) and index 1 holds the offers.
            Dim dsOfferPrice As New DataSet
            Dim dtOfferPriceDetail As New DataTable
            dtOfferPriceDetail.Columns.Add("currency")
            dtOfferPriceDetail.Columns.Add("PGId")
            dtOfferPriceDetail.Columns.Add("PGName")
            Dim drCurrency As DataRow
            drCurrency = dtOfferPriceDetail.NewRow()
            ' The currency value is read from column index 1 of the first row, so a matched table
            ' with no rows throws here.
            drCurrency("currency") = dt.Rows.Item(0).Item(1)
            drCurrency("PGId") = pgId
            drCurrency("PGName") = pgName
            dtOfferPriceDetail.Rows.Add(drCurrency)
            dsOfferPrice.Tables.Add(dtOfferPriceDetail)
            Dim dtOfferPrice As New DataTable
            dtOfferPrice.Columns.Add("OfferDisplayName")
            dtOfferPrice.Columns.Add("OfferID")
            dtOfferPrice.Columns.Add("ListPrice")
            dtOfferPrice.Columns.Add("ERPPrice")
            ' Every source row, the first one included, becomes an offer row. Values are copied by
            ' position from columns 0, 1, 5 and 6, so the source table needs at least seven
            ' columns.
            For Each dr As DataRow In dt.Rows
                Dim drOfferPrice As DataRow
                drOfferPrice = dtOfferPrice.NewRow()
                drOfferPrice("OfferDisplayName") = dr.Item(0)
                drOfferPrice("OfferID") = dr.Item(1)
                drOfferPrice("ListPrice") = dr.Item(5)
                drOfferPrice("ERPPrice") = dr.Item(6)
                dtOfferPrice.Rows.Add(drOfferPrice)
            Next
            dsOfferPrice.Tables.Add(dtOfferPrice)
            ResultList.Add(dsOfferPrice)
        Next
        Return ResultList
    End Function


    ''' <summary>
    ''' Builds the whole file in memory and then writes it in one call, so the file appears only
    ''' after every row has been formatted.
    ''' </summary>
    Public Shared Sub WriteDataTableToCSV(sourceTable As DataTable, FileName As String, IncludeHeader As Boolean)
        Dim output As StringBuilder = New StringBuilder()
        Dim numberOfColumns As Integer = sourceTable.Columns.Count
        If IncludeHeader Then

            For i As Integer = 0 To numberOfColumns - 1
                ' Header names are wrapped in double quotes and separated by commas. The last
                ' column gets no trailing comma.
                output.Append(ChrW(34) & sourceTable.Columns(i).ColumnName.ToString() & ChrW(34))

                If i = numberOfColumns - 1 Then
                    output.Append("")
                Else
                    output.Append(",")
                End If
            Next

            ' Lines end with CR LF, for the header and for every data row.
            output.Append(vbCr & vbLf)
        End If

        Dim row As DataRow
        For Each row In sourceTable.Rows
            For i As Integer = 0 To numberOfColumns - 1
                ' Every field is quoted, and embedded quotes are doubled. For example, He said
                ' "hi" is written as "He said ""hi""". A DBNull value becomes an empty quoted
                ' field, because its ToString is empty.
                output.Append(ChrW(34) & row(i).ToString().Replace(ChrW(34), ChrW(34) & ChrW(34)) & ChrW(34))

                If i = numberOfColumns - 1 Then
                    output.Append("")
                Else
                    output.Append(",")
                End If
            Next

            output.Append(vbCr & vbLf)
        Next

        ' File.WriteAllText replaces any existing file at FileName and writes UTF-8 without a byte
        ' order mark.
        File.WriteAllText(FileName, output.ToString())
    End Sub

    Public Shared Function GetDataTableFromCSVFile(csv_file_path As String) As DataTable
        Dim dt As DataTable = Utility.csvToDataTable(csv_file_path, True)
        Return dt
    End Function

    ''' <summary>
    ''' Unlike UpdateLicense, this rethrows on failure, so Work runs only after a successful
    ''' activation and store.
    ''' </summary>
    Public Sub SwitchExchangeLicense(Mode As Boolean)
        '' Mode = false for hosted
        '' Mode = true for perpetual
        Dim objLicenseV2 As RendaVik.TalriRel.DBCore.LicenseV2 = New RendaVik.TalriRel.DBCore.LicenseV2
        Dim ExProductId As Integer = 3 '' 3 Hosted 4 Perpetual
        Dim ExVersionId As Integer = 3

        If Mode = True Then
            ' Product and version ids change together, so both are 3 or both are 4.
            ExProductId = 4
            ExVersionId = 4
        End If

        Dim response As String
        Dim responseStatus As Boolean = True
        Dim responseException As String = ""

        Try
            Dim licenseData As String() = objLicenseV2.GetLicense()
            ' The key interleaves random filler with real data: 3 random characters,
            ' licenseData(0), 5 random characters, 4 characters of the installation id starting at
            ' index 3, 7 random characters, licenseData(1), then 1 random character. This needs
            ' GetRandomPassword to return at least 7 characters and the installation id to be at
            ' least 7 long.
            Dim encLicenseKey As String = Utility.GetRandomPassword().Substring(0, 3) & licenseData(0) &
                                    Utility.GetRandomPassword().Substring(0, 5) & objLicenseV2.GetInstallationId().Substring(3, 4) &
                                    Utility.GetRandomPassword().Substring(0, 7) & licenseData(1) &
                                    Utility.GetRandomPassword().Substring(0, 1)
            Dim installationID As String = objLicenseV2.GetInstallationId()


            ' The ids travel as a JSON string, for example {"ExProductId":4,"ExVersionId":4},
            ' passed as the last argument with the "Ex" tag.
            Dim obj As New JObject()
            obj("ExProductId") = ExProductId
            obj("ExVersionId") = ExVersionId
            Dim ObjStr As String = JsonConvert.SerializeObject(obj)

            ' CInt throws on non-numeric licenseData(0) or (1). That failure, like any other in
            ' this block, lands in the Catch.
            response = RendaVik.TalriRel.DBCore.LicenseV2.ActivateLicenseViaWrapper(CInt(licenseData(0)), CInt(licenseData(1)), installationID, encLicenseKey, licenseData(16), "Ex", ObjStr)
            ' The response is stored with licenseData(16), the same value sent to the activation
            ' call.
            objLicenseV2.UpdateLicense(licenseData(16), response, True)
            responseStatus = True

        Catch ex As Exception
            responseStatus = False
            Dim detailedException As String = ""
            If ex.InnerException Is Nothing Then
                detailedException = Utility.GetServerError(ex)
            Else
                ' The inner exception message is kept only in the log entry, not in the rethrown
                ' exception.
                detailedException = Utility.GetServerError(ex) & Resources.Content.SPT002529 & " " & ex.InnerException.Message
            End If
            Utility.LogEvent(Utility.GetBaseFolderPath & "Logs\License.log", Nothing, Nothing, "Update License", Nothing, Nothing, detailedException, True)

            responseException = Utility.GetServerError(ex)
            ' The new exception carries only the GetServerError text, so callers lose the original
            ' exception type and stack trace.
            Throw New Exception(responseException)
        End Try

        ' This is reached only when no exception occurred, so responseStatus is True here and only
        ' a Nothing response skips Work.
        If (responseStatus And response IsNot Nothing) Then
            Work()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key layout as SwitchExchangeLicense but sends the "control" tag with no JSON
    ''' payload. Errors are logged and swallowed inside the Try and raised only afterwards.
    ''' </summary>
    Public Sub UpdateLicense()
        Dim objLicenseV2 As RendaVik.TalriRel.DBCore.LicenseV2 = New RendaVik.TalriRel.DBCore.LicenseV2
        Dim response As String
        Dim responseStatus As Boolean = True
        Dim responseException As String = ""

        Try
            Dim licenseData As String() = objLicenseV2.GetLicense()
            Dim encLicenseKey As String = Utility.GetRandomPassword().Substring(0, 3) & licenseData(0) &
                                    Utility.GetRandomPassword().Substring(0, 5) & objLicenseV2.GetInstallationId().Substring(3, 4) &
                                    Utility.GetRandomPassword().Substring(0, 7) & licenseData(1) &
                                    Utility.GetRandomPassword().Substring(0, 1)
            Dim installationID As String = objLicenseV2.GetInstallationId()

            response = RendaVik.TalriRel.DBCore.LicenseV2.ActivateLicenseViaWrapper(CInt(licenseData(0)), CInt(licenseData(1)), installationID, encLicenseKey, licenseData(16), "control", Nothing)
            objLicenseV2.UpdateLicense(licenseData(16), response, True)
            responseStatus = True

        Catch ex As Exception
            responseStatus = False
            Dim detailedException As String = ""
            If ex.InnerException Is Nothing Then
                detailedException = Utility.GetServerError(ex)
            Else
                detailedException = Utility.GetServerError(ex) & Resources.Content.SPT002529 & " " & ex.InnerException.Message
            End If
            Utility.LogEvent(Utility.GetBaseFolderPath & "Logs\License.log", Nothing, Nothing, "Update License", Nothing, Nothing, detailedException, True)

            responseException = Utility.GetServerError(ex)
        End Try

        ' Both follow-up calls need a non-empty response. When activation returned an empty string
        ' without throwing, responseException is still "", so the thrown exception has an empty
        ' message.
        If (responseStatus And Not String.IsNullOrEmpty(response)) Then
            WorkApplication()
            WorkCache()
        Else
            Throw New Exception(responseException)
        End If
    End Sub

    ''' <summary>
    ''' Reads, in order: the session company, company "1" for the crash email, the language code,
    ''' the client matched by host, and the locale. Defaults are declared first, so any column that
    ''' is never read keeps its starting value.
    ''' </summary>
    Public Shared Sub Personalize()

        ' These two flags are cleared on every call, whatever the reads below return.
        HttpContext.Current.Session("LoggedInAsSuperAdminRole") = Nothing
        HttpContext.Current.Session("IsSubReseller") = Nothing

        Dim rdr As SqlDataReader = Nothing
        Dim companyLoaded As Boolean = False
        Dim LocaleId As String = ""
        Dim LanguageId As String = ""
        Dim DateFormat As String = ""
        Dim DateSeparater As String = ""
        Dim TimeZone As String = ""
        Dim CPLogo As String = ""
        ' The background defaults to the bundled login image and is replaced only by a non-blank
        ' CPBGImage or ClientCPBackground.
        Dim CPBackground As String = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() & "images/cp-login-bg.png"
        Dim CLoginLogo As String = ""
        Dim CFavicon As String = ""
        Dim CPBName As String = ""
        Dim CPCName As String = ""
        Dim CWURL As String = ""
        Dim WhiteLabelURL As String = ""
        Dim CCopyRight As String = ""
        Dim Show4thLevelLoginLink As Boolean = False
        Dim SendCrashEmailTo As String = String.Empty
        Dim PurchaseResourcesExternalLink As String = String.Empty
        Dim ShowLogoOnHeader As Boolean = False
        Dim SendEmailOptionChecked As Boolean = False
        Dim ExportFileAs As String = "0"

        Try
            ' Any failure in this block, including a missing company row or a null column cast to
            ' Boolean, jumps to the fallback below. Values read before the failure stay in the
            ' locals unless the company row was not read in full.
            rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
            ' The return value of Read is not checked, so a missing row surfaces as an exception
            ' on the first Item access.
            rdr.Read()
            LocaleId = rdr.Item("LocaleId")
            TimeZone = rdr.Item("TimeZone")
            CPLogo = rdr.Item("CPLogo")
            ShowLogoOnHeader = rdr.Item("ShowLogoOnHeader")
            CLoginLogo = rdr.Item("CLoginLogo")
            CFavicon = rdr.Item("CPFaviconImage")
            If rdr.Item("CPBGImage").ToString().Trim().Length > 0 Then
                CPBackground = rdr.Item("CPBGImage")
            End If
            CPBName = rdr.Item("CPBName")
            CPCName = rdr.Item("CName")
            CWURL = rdr.Item("CWURL")
            WhiteLabelURL = rdr.Item("WhiteLabelURL")
            CCopyRight = rdr.Item("CopyRightText")
            LanguageId = rdr.Item("LanguageId")
            Show4thLevelLoginLink = rdr.Item("Show4thLevelLoginLink")
            SendCrashEmailTo = rdr.Item("SendAppCrashEmailTo")
            PurchaseResourcesExternalLink = rdr.Item("PurchaseResourcesExternalLink")
            SendEmailOptionChecked = rdr.Item("SendEmailOptionChecked")
            ExportFileAs = rdr.Item("ExportFileAs")

            rdr.Close()
            ' Set only after every company column has been read and the reader closed. The Catch
            ' uses this flag to decide whether the built-in defaults overwrite the locals.
            companyLoaded = True

            ' always get crash emailto of Superadmin company id=1
            rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany("1") ' superadmin company
            rdr.Read()
            ' This replaces the per-company value read above with the value from company "1".
            SendCrashEmailTo = rdr.Item("SendAppCrashEmailTo") 'If 4th level login page is not configured, the crash email goes to Superadmin company Appcrashemailto.

            rdr.Close()

            rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetLanguage(LanguageId)
            rdr.Read()
            ' LanguageId switches from the stored id to the language Code, and that code is what
            ' goes into the Locale string.
            LanguageId = rdr.Item("Code")
            rdr.Close()

            Dim URL As String = "//" & HttpContext.Current.Request.Url.AbsoluteUri.ToString().Split("/"c)(2) & "/"
            ' A failure here, such as no matching client or a null column, leaves the company
            ' branding in place and does not reach the outer Catch.
            Try

                rdr = RendaVik.TalriRel.DBCore.Clients.GetCustomerByURL(URL)
                rdr.Read()

                ' Client branding overrides the company values only when the client has a
                ' white-label URL. Favicon, crash email and locale always stay with the company.
                If (rdr.Item("ClientWhiteLabelURL") <> "") Then
                    CPLogo = rdr.Item("ClientCPLogo")
                    CLoginLogo = rdr.Item("CLoginLogo")
                    ShowLogoOnHeader = rdr.Item("ShowLogoOnHeader")
                    CPBName = rdr.Item("ClientCPBName")
                    If rdr.Item("ClientCPBackground").ToString().Trim().Length > 0 Then
                        CPBackground = rdr.Item("ClientCPBackground")
                    End If
                    CPCName = rdr.Item("CompanyName")
                    CWURL = rdr.Item("ClientCWUrl")
                    WhiteLabelURL = rdr.Item("ClientWhiteLabelURL")
                    CCopyRight = rdr.Item("ClientCopyRightText")
                End If
                rdr.Close()
            Catch
                If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            End Try
        Catch ex As Exception
            ' Every reader in this method is closed on failure, so a failed read does not leave
            ' its reader open.
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            ' When the company row could not be read, the fallback goes into the local variables,
            ' which are copied into the session further down.
            If Not companyLoaded Then
                TimeZone = "Pacific Standard Time"
                CPLogo = Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
                CLoginLogo = Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
                ShowLogoOnHeader = False
                CPBName = "TalriRel"
                CPCName = "RendaVik, Inc."
                CWURL = "http://www.rendavik.com"
                WhiteLabelURL = "http://www.rendavik.com"
                CCopyRight = "&copy;&nbsp;" & DateTime.Now.Year()
                SendCrashEmailTo = String.Empty
                SendEmailOptionChecked = False
            End If
            ' These two session keys are written here on failure and written again unconditionally
            ' further down.
            HttpContext.Current.Session("PurchaseResourcesExternalLink") = PurchaseResourcesExternalLink
            HttpContext.Current.Session("ExportFileAs") = ExportFileAs
        End Try


        Try
            rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetLocale(LocaleId)
            rdr.Read()
            ' The session Locale is six "|"-separated parts: locale id, culture, language code,
            ' decimal separator, group separator and format string.
            HttpContext.Current.Session("Locale") = LocaleId & "|" & rdr.Item("Culture") & "|" & LanguageId & "|" & rdr.Item("Separater") & "|" & rdr.Item("GroupSeparater") & "|" & rdr.Item("FormatString")
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            ' If the locale lookup fails, the application-wide Locale is used instead.
            HttpContext.Current.Session("Locale") = HttpContext.Current.Application("Locale")
        End Try


        ' The session Locale is then replaced by GetLocaleStringFromCookie, and
        ' UpdateLocaleDateInfoInCookie is called afterwards.
        HttpContext.Current.Session("Locale") = GetLocaleStringFromCookie()
        UpdateLocaleDateInfoInCookie()

        HttpContext.Current.Session("TimeZone") = TimeZone
        HttpContext.Current.Session("CLogo") = CPLogo
        HttpContext.Current.Session("ShowLogoOnHeader") = ShowLogoOnHeader
        HttpContext.Current.Session("CLoginLogo") = CLoginLogo
        HttpContext.Current.Session("HFName") = RendaVik.TalriRel.Utility.Utility.HFVersion()
        HttpContext.Current.Session("CBackground") = CPBackground
        HttpContext.Current.Session("CFavicon") = CFavicon
        HttpContext.Current.Session("CPBName") = CPBName
        HttpContext.Current.Session("CPCName") = CPCName
        HttpContext.Current.Session("CWURL") = CWURL
        HttpContext.Current.Session("WhiteLabelURL") = WhiteLabelURL

        HttpContext.Current.Session("installURL") = Nothing
        ' installURL is recomputed from the session CompanyId on every call.
        HttpContext.Current.Session("installURL") = RendaVik.TalriRel.DBCore.Common.GetBaseURL(HttpContext.Current.Session("CompanyId"))
        HttpContext.Current.Session("CCopyRight") = CCopyRight
        HttpContext.Current.Session("Show4thLevelLoginLink") = Show4thLevelLoginLink
        HttpContext.Current.Session("SendCrashEmailTo") = SendCrashEmailTo
        HttpContext.Current.Session("PurchaseResourcesExternalLink") = PurchaseResourcesExternalLink
        HttpContext.Current.Session("SendEmailOptionChecked") = SendEmailOptionChecked
        ' Cached module data is cleared under a plain key and under one suffixed with the company
        ' id. For example, CompanyId 5 clears "CompanyModulesInfo5", so it is rebuilt for the
        ' current company.
        HttpContext.Current.Session("CompanyModulesInfo") = Nothing
        HttpContext.Current.Session("CompanyModulesInfo" & HttpContext.Current.Session("CompanyId")) = Nothing
        HttpContext.Current.Session("CustomerModulesInfo") = Nothing
        HttpContext.Current.Session("LoadStatsForCompany") = Nothing
        HttpContext.Current.Session("ExportFileAs") = ExportFileAs
        ' Module flags are read fresh for the session company after the caches above are cleared.
        Dim objModuleInfo As ModuleInfo = GetModuleInfo(HttpContext.Current.Session("CompanyId"))
        HttpContext.Current.Session("AdvancedBilling") = objModuleInfo.IsAdvancedBillingEnabled
        HttpContext.Current.Session("CaldavikCustomPagesEnabled") = objModuleInfo.IsCaldavikCustomPagesEnabled
        Dim objCustomPage As CustomPage = New CustomPage
        Dim Size As Integer = objCustomPage.GridPageSize

    End Sub
End Class
