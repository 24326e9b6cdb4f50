' Computes and displays prices for add-on and domain TLD orders, and writes and reads the cookies
' that carry login, session-timeout, locale and date-format data. The billing methods read rates
' from data-layer readers and pass them through Utility price routines. They then write
' currency-prefixed figures into the page controls the caller supplies, and they show or hide rows
' according to whether the buyer is a reseller. The cookie methods share the
' Application("SessionTimeOut") value, so a timeout saved by UpdateSessionTimeoutFromAccessControl
' sets the expiry of later auth cookies. The last members delegate file parsing to Utility and
' split a price workbook into one DataSet per matched currency.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.HttpContext
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports BusinessObjects
Imports RendaVik.O365.DataModels

Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports RendaVik.TalriRel.Utility

Partial Public Class Helper

#Region " AddOn Billing"
    ''' <summary>
    ''' Takes Price, Setup and Discount from the caller and fills the add-on price table for the
    ''' chosen quantity. Markup and ComissioninPercentage are only looked up for non-reseller buyers
    ''' and stay 0 otherwise, so the income cell shows 0 for resellers. Figures are multiplied by
    ''' TxBx_Quantity, a string that VB converts at run time, so a non-numeric quantity throws.
    ''' </summary>
    Public Shared Sub HandleAddOnBilling(ByRef AddOnTypeId As String, ByVal ResellerType As Boolean, ByVal CompanyId As String, _
                                     ByRef Setup As Double, ByRef Price As Double, ByRef Discount As Double, ByRef HTxBx_CS As HtmlInputHidden, _
                                     ByRef HTxBx_OPrice As HtmlInputHidden, ByRef TempOPrice As Double, ByVal TxBx_Quantity As String, _
                                     ByRef TxBx_SetupPrice As TextBox, ByRef TxBx_Paid As TextBox, _
                                     ByRef TD_Setup As HtmlGenericControl, ByRef TD_Discount As HtmlGenericControl, _
                                     ByRef TD_Price As HtmlGenericControl, ByRef TD_Total As HtmlGenericControl, _
                                     ByVal Tr_Discount As HtmlGenericControl, ByVal Tr_YouGet As HtmlGenericControl, _
                                     ByRef TD_Income As HtmlGenericControl)

        Dim objSDReader As SqlDataReader

        Dim orgPrice As Double = 0
        orgPrice = Price
        Dim OPrice As Double = Price
        Dim ComissioninPercentage As Double = 0
        Dim Markup As Double = 0

        If ResellerType = False Then

            ' Read's result is not checked, so if the add-on type has no row for this company, the
            ' column reads below throw.
            objSDReader = AddOns.GetAddonType(AddOnTypeId, CompanyId)
            objSDReader.Read()
            Markup = objSDReader("Markup")
            ComissioninPercentage = objSDReader("ComissioninPercentage")
            Dim PlanAddOn As Boolean = objSDReader("PlanAddOn")
            objSDReader.Close()

            ' Whatever values Price, Discount and OPrice hold after this call are what the cells
            ' below display.
            Utility.GetPrice(Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage)
            orgPrice = Price

            ' Non-reseller buyers cannot edit the setup or paid amounts, and they see the "you
            ' get" and income figures instead of the discount row.
            TxBx_SetupPrice.Enabled = False
            TxBx_Paid.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True
        Else
            Utility.GetPrice(Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If
        ' Session EmployeeId "-1" hides the "you get" row in both branches, because this check
        ' runs after the reseller split.
        If HttpContext.Current.Session("EmployeeId") = "-1" Then
            Tr_YouGet.Visible = False
        End If
        TxBx_Paid.Text = HTxBx_CS.Value & " " & FormatNumber(OPrice, -1)
        TxBx_SetupPrice.Text = HTxBx_CS.Value & " " & FormatNumber(Setup, -1)

        ' Each line total is rounded on its own, for example Price 9.99 with quantity "3" gives
        ' 29.97.
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Price * TxBx_Quantity), -1)
        TD_Setup.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Setup * TxBx_Quantity), -1)
        TD_Discount.InnerText = FormatNumber(Discount, -1) & "%"
        ' The total adds the two rounded parts. With OPrice 9.99, Setup 5 and quantity "3", that
        ' is 29.97 + 15 = 44.97.
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(OPrice * TxBx_Quantity) + Utility.RoundTo2(Setup * TxBx_Quantity), -1)
        ' The income is the per-unit markup plus commission times the trimmed quantity. With
        ' Markup 2, commission 1.5 and quantity "4 ", it shows 14.
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2((Markup + ComissioninPercentage) * TxBx_Quantity.Trim()), -1)
    End Sub
#End Region
#Region " Domain TLD Billing "
    ''' <summary>
    ''' This overload targets HtmlTableCell and HtmlTableRow controls. For a non-reseller, it takes
    ''' the discount off OPrice only, leaves Price undiscounted and shows Discount as 0. TLDID,
    ''' CycleId, Price, Discount and Transfer are ByRef, so the caller sees the values loaded from
    ''' the database.
    ''' </summary>
    Public Shared Sub HandleDomainTLDBilling(ByVal OrderType As String, _
                                ByRef TLDID As String, ByRef PGID As String, ByRef CycleId As String, ByVal ResellerType As Boolean,
                                ByVal CompanyId As String, ByRef Price As Double, ByRef Discount As Double,
                                ByRef HTxBx_CS As HtmlInputHidden, ByRef HTxBx_OPrice As HtmlInputHidden,
                                ByRef TxBx_Price As TextBox, ByRef TD_Discount As HtmlTableCell, ByRef TD_Price As HtmlTableCell, ByRef TD_Total As HtmlTableCell,
                                ByVal Tr_Discount As HtmlTableRow,
                                ByVal Tr_YouGet As HtmlTableRow,
                                ByRef TD_Income As HtmlTableCell,
                                ByRef Transfer As Double, ByRef TD_TransferPrice As HtmlTableCell)
        Dim objSDReader As SqlDataReader

        Dim orgPrice As Double = 0
        ' A real cycle id loads its own row and replaces CycleId, TLDID, Transfer, Price and
        ' Discount. A cycle id of "-1" only fetches the transfer price by TLDID and PGID and keeps
        ' the caller's Price and Discount.
        If CycleId <> "-1" Then
            Try
                objSDReader = DomainHostingBilling.GetDomainPrice(CycleId)
                objSDReader.Read()
                CycleId = objSDReader("CycleId")
                TLDID = objSDReader("TLDID")
                Transfer = objSDReader("TransferPrice")
                Price = objSDReader("Price")
                Discount = objSDReader("Discount")
                objSDReader.Close()
            Catch ex As Exception
                ' The bare Throw passes the data-layer exception up with its stack unchanged, so a
                ' missing price row stops the whole render.
                Throw
            End Try
        Else
            Try
                objSDReader = Domain.GetDomainRenewalTransferPrice(TLDID, PGID)
                objSDReader.Read()
                Transfer = objSDReader("TransferPrice")
                objSDReader.Close()
            Catch ex As Exception
                Throw
            End Try
        End If

        objSDReader = Nothing
        orgPrice = Price
        If OrderType = "1" Then
            orgPrice += Transfer
        End If
        Dim OPrice As Double = Price

        Dim ComissioninPercentage As Double = 0
        Dim Markup As Double = 0

        If ResellerType = False Then

            objSDReader = Domain.GetAllFromHB_tblDomainTLDsAgainst_TLDID(TLDID, CompanyId)
            objSDReader.Read()
            Markup = objSDReader("Markup")
            ComissioninPercentage = objSDReader("ComissioninPercentage")
            objSDReader.Close()

            ' The discount is applied before GetPriceTLD, and then Discount is zeroed so it is not
            ' applied twice. With Price 20 and Discount 10, OPrice becomes 18 and the discount
            ' cell shows 0%.
            OPrice = OPrice - (Price * Discount / 100)
            OPrice = Utility.RoundTo2(OPrice)
            Discount = 0

            Utility.GetPriceTLD(OrderType, Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage, Transfer)

            orgPrice = Price

            TxBx_Price.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True
        Else
            Utility.GetPriceTLD(OrderType, Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage, Transfer)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If
        If HttpContext.Current.Session("EmployeeId") = "-1" Then
            Tr_YouGet.Visible = False
        End If
        TxBx_Price.Text = HTxBx_CS.Value & " " & FormatNumber(OPrice, -1)
        ' The hidden field keeps the final OPrice for the page to read back on postback.
        HTxBx_OPrice.Value = OPrice
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Price, -1)
        TD_Discount.InnerText = FormatNumber(Discount, -1) & "%"
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(OPrice, -1)
        ' Unlike the add-on income, this figure is not multiplied by any quantity.
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Markup + ComissioninPercentage, -1)
        TD_TransferPrice.InnerText = HTxBx_CS.Value & " " & FormatNumber(Transfer, -1)

    End Sub


    ''' <summary>
    ''' This overload targets HtmlGenericControl elements, and its discount handling differs from
    ''' the overload above. Only when OrderType is "1" is the discount folded into Price itself,
    ''' before the reseller split. In every other case Discount reaches GetPriceTLD unchanged, for
    ''' resellers and non-resellers alike.
    ''' </summary>
    Public Shared Sub HandleDomainTLDBilling(ByVal OrderType As String, _
                                ByRef TLDID As String, ByRef PGID As String, ByRef CycleId As String, ByVal ResellerType As Boolean,
                                ByVal CompanyId As String, ByRef Price As Double, ByRef Discount As Double,
                                ByRef HTxBx_CS As HtmlInputHidden, ByRef HTxBx_OPrice As HtmlInputHidden,
                                ByRef TxBx_Price As TextBox, ByRef TD_Discount As HtmlGenericControl, ByRef TD_Price As HtmlGenericControl, ByRef TD_Total As HtmlGenericControl,
                                ByVal Tr_Discount As HtmlGenericControl,
                                ByVal Tr_YouGet As HtmlGenericControl,
                                ByRef TD_Income As HtmlGenericControl,
                                ByRef Transfer As Double, ByRef TD_TransferPrice As HtmlGenericControl)
        Dim objSDReader As SqlDataReader

        Dim orgPrice As Double = 0
        If CycleId <> "-1" Then
            Try
                objSDReader = DomainHostingBilling.GetDomainPrice(CycleId)
                objSDReader.Read()
                CycleId = objSDReader("CycleId")
                TLDID = objSDReader("TLDID")
                Transfer = objSDReader("TransferPrice")
                Price = objSDReader("Price")
                Discount = objSDReader("Discount")
                objSDReader.Close()
            Catch ex As Exception
                Throw
            End Try
        Else
            Try
                objSDReader = Domain.GetDomainRenewalTransferPrice(TLDID, PGID)
                objSDReader.Read()
                Transfer = objSDReader("TransferPrice")
                objSDReader.Close()
            Catch ex As Exception
                Throw
            End Try
        End If

        objSDReader = Nothing
        orgPrice = Price
        If OrderType = "1" Then
            ' For example, Price 12.345 with Discount 10 gives 12.345 - 1.2345 = 11.1105 before
            ' RoundTo2. Discount is then cleared, so later figures do not take it off again.
            Price = Utility.RoundTo2(Price - ((Price * Discount) / 100))
            Discount = 0
            orgPrice = Price
            orgPrice += Transfer
        End If
        Dim OPrice As Double = Price

        Dim ComissioninPercentage As Double = 0
        Dim Markup As Double = 0

        ' Non-resellers get the company's markup and commission for this TLD. Resellers keep both
        ' at 0 and see the discount row instead.
        If ResellerType = False Then

            objSDReader = Domain.GetAllFromHB_tblDomainTLDsAgainst_TLDID(TLDID, CompanyId)
            objSDReader.Read()
            Markup = objSDReader("Markup")
            ComissioninPercentage = objSDReader("ComissioninPercentage")
            objSDReader.Close()

            Utility.GetPriceTLD(OrderType, Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage, Transfer)

            orgPrice = Price

            TxBx_Price.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True
        Else
            Utility.GetPriceTLD(OrderType, Discount, Price, Markup, ResellerType, OPrice, ComissioninPercentage, Transfer)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If
        If HttpContext.Current.Session("EmployeeId") = "-1" Then
            Tr_YouGet.Visible = False
        End If
        TxBx_Price.Text = HTxBx_CS.Value & " " & FormatNumber(OPrice, -1)
        HTxBx_OPrice.Value = OPrice
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Price, -1)
        TD_Discount.InnerText = FormatNumber(Discount, -1) & "%"
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(OPrice, -1)
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Markup + ComissioninPercentage, -1)
        TD_TransferPrice.InnerText = HTxBx_CS.Value & " " & FormatNumber(Transfer, -1)

    End Sub

#End Region

#Region " Write Authentication Cookie "

    ''' <summary>
    ''' Builds the "TalriRel" cookie with the account, an encrypted identity value, the contact
    ''' flag, the cart id, the core version and the locale. The expiry comes from the shared session
    ''' timeout, and the cookie is added to Res.
    ''' </summary>
    Public Shared Sub WriteAuthCookie(ByRef Res As HttpResponse, ByVal AuditAccount As String, ByVal Email As String, ByVal UserType As String, ByVal UserId As String, ByVal CompanyId As String, ByVal CartId As String, ByVal IsContactOfCustomer As Boolean, ByVal LocaleId As String)

        Dim U As HttpCookie = New HttpCookie("TalriRel")
        U("AuditAccount") = AuditAccount
        U("U") = Utility.Encrypt(Email & "|" & UserType & UserId & "|" & CompanyId)
        U("IsContactOfCustomer") = Utility.ConvertBoolToInteger(IsContactOfCustomer)
        U("CartId") = CartId
        U("MPVersion") = Utility.CoreVersion()

        Try
            ' The timeout is read from the panel registry on every call and cached in Application
            ' state, where UpdateSessionTimeoutFromAccessControl also writes.
            HttpContext.Current.Application("SessionTimeOut") = Utility.GetRegistryKeyValueFromPanel("SessionTimeOut")
            ' When no value exists, "0" is stored in the registry, recorded for load-balanced
            ' panels and cached locally, so the next call finds it set.
            If HttpContext.Current.Application("SessionTimeOut") = Nothing Then
                'Call bll for storing and getting broadcastinforegistryupdate
                Utility.SetRegistryKeyInPanel("SessionTimeOut", "0")  'this registry should be created when creating host.
                LoadBalancer.InsertRegistryUpdates("SOFTWARE\RendaVik\TalriRel\SessionTimeOut", "0")   'insert that this registry is set to 0
                HttpContext.Current.Application("SessionTimeOut") = "0"   'also set for singlePanel non loadBalanced environment

            End If
        Catch ex As Exception

            ' Any registry or load-balancer failure falls back to "0", which gives the one-year
            ' cookie below.
            HttpContext.Current.Application("SessionTimeOut") = "0"

        End Try


        ' The cached value may be the string "0", which VB converts for this numeric comparison.
        ' Any other value is treated as minutes, so "30" expires the cookie after 30 minutes.
        If HttpContext.Current.Application("SessionTimeOut") = 0 Then
            U.Expires = DateTime.Now.AddDays(365)
        Else
            U.Expires = DateTime.Now.AddMinutes(HttpContext.Current.Application("SessionTimeOut"))
        End If
        ' The Secure flag is set only when the current request arrived over https, so cookies
        ' written over plain http stay unsecured.
        If (HttpContext.Current.Request.Url.AbsoluteUri.StartsWith("https://")) Then
            U.Secure = True
        End If

        U("LocaleId") = LocaleId
        Res.Cookies.Add(U)

    End Sub
#End Region



#Region "SaveSessionLog"
    ''' <summary>
    ''' Saves one session-detail row at login, but only when none of the EmployeeToClient,
    ''' REmployeeToClient or PreviousEmployee session keys is set and the session settings exist.
    ''' </summary>
    Public Shared Sub SaveSessionLog(LoggedInViaADAccount As Boolean, LoginType As String, Email As String)
        Dim SessionSettings As Hb_tblSessionSettings = CommonEF.GetSessionSettings
        ' And, unlike AndAlso, evaluates every operand, so all three session reads run even when
        ' an earlier one fails.
        If System.Web.HttpContext.Current.Session("EmployeeToClient") Is Nothing And System.Web.HttpContext.Current.Session("REmployeeToClient") Is Nothing And System.Web.HttpContext.Current.Session("PreviousEmployee") Is Nothing And SessionSettings IsNot Nothing Then
            Dim SessionLogInfo As New Hb_tblSessionDetails
            SessionLogInfo.Id = 0
            SessionLogInfo.Account = Email.Trim
            SessionLogInfo.AccountType = LoginType
            SessionLogInfo.LoggedInViaADAccount = LoggedInViaADAccount
            SessionLogInfo.CompanyId = System.Web.HttpContext.Current.Session("CompanyId")
            SessionLogInfo.CustomerId = System.Web.HttpContext.Current.Session("CustomerId")
            SessionLogInfo.StartDateTimeUtc = DateTime.UtcNow
            ' At creation the end time and last-interaction time both equal the start time.
            SessionLogInfo.EndDateTimeUtc = SessionLogInfo.StartDateTimeUtc
            SessionLogInfo.LastInteractionDateTimeUtc = SessionLogInfo.StartDateTimeUtc
            SessionLogInfo.SessionId = System.Web.HttpContext.Current.Session.SessionID
            SessionLogInfo.IP = GetClientIP()
            SessionLogInfo.Activity = ""

            Dim ltCookie As HttpCookie = HttpContext.Current.Request.Cookies("Login")
            SessionLogInfo.LoginId = ""

            ' The browser field is stored as "name|platform" from the request's browser
            ' capabilities.
            SessionLogInfo.BrowserInfo = System.Web.HttpContext.Current.Request.Browser.Browser & "|" & System.Web.HttpContext.Current.Request.Browser.Platform
            CommonEF.SaveSessionDetail(SessionLogInfo)
        End If

    End Sub
#End Region

#Region "Update AccessControl Cookie"
    ''' <summary>
    ''' Saves a new timeout to the panel registry and Application state, then re-sends the request's
    ''' TalriRel cookie with an expiry recomputed under the same 0-means-one-year rule as
    ''' WriteAuthCookie.
    ''' </summary>
    Public Shared Sub UpdateSessionTimeoutFromAccessControl(ByVal SessionTimeOut As String)
        ' This requires the TalriRel cookie on the request; without it, setting Expires below
        ' throws.
        Dim U As HttpCookie = HttpContext.Current.Request.Cookies("TalriRel")
        Try

            Utility.SetRegistryKeyInPanel("SessionTimeOut", SessionTimeOut)  'this registry should be created when creating host.
            LoadBalancer.InsertRegistryUpdates("SOFTWARE\RendaVik\TalriRel\SessionTimeOut", SessionTimeOut)
            HttpContext.Current.Application("SessionTimeOut") = SessionTimeOut   'also set for singlePanel non loadBalanced environment

        Catch ex As Exception

            ' If the registry or load-balancer write fails, the value is still cached for this
            ' application, so cookies use it until the next restart.
            HttpContext.Current.Application("SessionTimeOut") = SessionTimeOut
        End Try


        If HttpContext.Current.Application("SessionTimeOut") = 0 Then
            U.Expires = DateTime.Now.AddDays(365)
        Else
            U.Expires = DateTime.Now.AddMinutes(HttpContext.Current.Application("SessionTimeOut"))
        End If
        If HttpContext.Current.Request.Url.AbsoluteUri.StartsWith("https://") Then U.Secure = True
        HttpContext.Current.Response.Cookies.Add(U)
    End Sub
#End Region

#Region "WriteTalriRelLocaleCookie"

    ''' <summary>
    ''' Stores the culture and UI culture in a "TalriRel_Locale" cookie. It never expires in
    ''' practice, because the expiry is DateTime.MaxValue.
    ''' </summary>
    Public Shared Sub WriteTalriRelLocaleCookie(ByRef Res As HttpResponse, ByVal CultureCode As String, ByVal UICultureCode As String)

        Dim L As HttpCookie = New HttpCookie("TalriRel_Locale")
        L("culture") = CultureCode
        L("uiculture") = UICultureCode
        L.Expires = DateTime.MaxValue
        ' The cookie is added both to the current context's response and to the Res passed in.
        HttpContext.Current.Response.Cookies.Add(L)
        Res.Cookies.Add(L)
    End Sub

    ''' <summary>
    ''' Returns a six-field string,
    ''' LocaleId|Culture|UICulture|Separater|GroupSeparater|FormatString. The UI culture comes from
    ''' the cookie and the rest from the locale row matching the cookie's culture. Without the
    ''' cookie, or on any lookup failure, it returns Session("Locale") unchanged.
    ''' </summary>
    Public Shared Function GetLocaleStringFromCookie() As String

        Dim retString As String = HttpContext.Current.Session("Locale")
        If HttpContext.Current.Request.Cookies("TalriRel_Locale") IsNot Nothing Then
            Dim dr As SqlDataReader = Nothing
            Dim LocaleCookie As HttpCookie = HttpContext.Current.Request.Cookies("TalriRel_Locale")
            Try
                Dim CultureCode As String = LocaleCookie("culture")
                Dim UICultureCode As String = LocaleCookie("uiculture")
                dr = SystemSettings.GetLocaleByCulture(CultureCode)
                dr.Read()
                retString = dr("LocaleId") & "|" & dr("Culture") & "|" & UICultureCode & "|" & dr("Separater") & "|" & dr("GroupSeparater") & "|" & dr("FormatString")
                dr.Close()
            Catch ex As Exception

            Finally
                ' Closing again in Finally covers the path where an exception skipped the close
                ' inside Try.
                If dr IsNot Nothing Then dr.Close()
            End Try
        End If
        Return retString
    End Function
#End Region


    ''' <summary>
    ''' Encodes the text as ISO-8859-1 bytes (code page 28591) and then as Base64, so the cookie
    ''' value holds only Base64 characters. Characters outside Latin-1 are replaced by the encoder's
    ''' fallback before encoding.
    ''' </summary>
    Private Shared Function EncodeForClientSide(ByVal toEncode As String) As String
        Dim toEncodeAsBAytes() As Byte = System.Text.Encoding.GetEncoding(28591).GetBytes(toEncode)
        Dim returnValue As String = System.Convert.ToBase64String(toEncodeAsBAytes)
        Return returnValue
    End Function

    ''' <summary>
    ''' Writes the current culture's short, long and full date patterns, locale and language into
    ''' the LocaleDateInfo cookie, valid for one year. It returns the unencoded JSON.
    ''' </summary>
    Public Shared Function UpdateLocaleDateInfoInCookie() As String

        ' Serialize to JSON:
        Dim json As String = String.Format("{{""pattern"": ""{0}"", ""longPattern"": ""{1}"", ""fullPattern"": ""{2}"", ""locale"": ""{3}"", ""language"": ""{4}""}}",
            GetCurrentCulture.DateTimeFormat.ShortDatePattern,
            GetCurrentCulture.DateTimeFormat.LongDatePattern,
            GetCurrentCulture.DateTimeFormat.FullDateTimePattern,
            Helper.GetCurrentLocale(),
            GetCurrentLanguage()
        )

        Dim LocaleDateInfoCookie As HttpCookie = System.Web.HttpContext.Current.Request.Cookies("LocaleDateInfo")
        ' An existing request cookie is reused, so its value and expiry are replaced rather than a
        ' second cookie being added.
        If LocaleDateInfoCookie Is Nothing Then
            LocaleDateInfoCookie = New HttpCookie("LocaleDateInfo")
        End If
        'The cookie will contain a JSON object with date format and locale information.
        'This is reference information that client-side scripts might need.
        'It can be used by client-side scripts to convert between string representations and Datetime values.
        'Base64 will be used to encode the JSON object.
        LocaleDateInfoCookie.Value = EncodeForClientSide(json)
        LocaleDateInfoCookie.Expires = DateTime.Now.AddYears(1)
        ' This cookie is always marked Secure, unlike the TalriRel cookie, so browsers do not
        ' keep it or return it on plain HTTP pages.
        LocaleDateInfoCookie.Secure = True
        System.Web.HttpContext.Current.Response.Cookies.Add(LocaleDateInfoCookie)
        Return json
    End Function

    ''' <summary>
    ''' Passes the file path and header flag straight to Utility.csvToDataTable.
    ''' </summary>
    Public Shared Function csvToDataTable(ByVal file__1 As String, ByVal isRowOneHeader As Boolean) As DataTable
        Dim resultdt As DataTable = Utility.csvToDataTable(file__1, isRowOneHeader)
        Return resultdt
    End Function

    ''' <summary>
    ''' The two Excel helpers delegate to Utility without changing arguments or results.
    ''' </summary>
    Public Shared Function excelToDataTable(ByVal FilePath As String, ByVal TopRowAsHeader As Boolean) As DataTable
        Return Utility.ExcelToDataTable(FilePath, TopRowAsHeader)
    End Function

    Public Shared Function ExcelSheetsToDTInDataSet(FilePath As String, TopRowAsHeader As Boolean) As DataSet
        Return Utility.ExcelSheetsToDTInDataSet(FilePath, TopRowAsHeader)
    End Function

    ''' <summary>
    ''' Each currencies entry is "match|PGId|PGName". For every sheet whose name contains a match
    ''' text, ignoring case, the method builds one DataSet holding a single-row currency table and a
    ''' price table. Sheets that match no entry are skipped, so the list may be shorter than
    ''' dsPrices.Tables.
    ''' </summary>
    Public Shared Function ParseCSPOfferPricesDataSet(ByVal dsPrices As DataSet, currencies As List(Of String)) As List(Of DataSet)
        Dim retLst As New List(Of DataSet)
        For Each dt As DataTable In dsPrices.Tables
            Dim pgID As String = "0"
            Dim pgName As String = String.Empty
            Dim Found As Boolean = False
            For Each currency As String In currencies
                ' The first matching entry wins. For example, "usd|2|US Dollar" matches a sheet
                ' named "Prices_USD", which gives PGId "2" and PGName "US Dollar".
                If dt.TableName.ToLower.Contains(currency.Split("|")(0).ToLower) Then
                    Found = True
                    pgID = currency.Split("|")(1)
                    pgName = currency.Split("|")(2)
                    Exit For
                End If
            Next
            If Not Found Then
                'not found currency
                Continue For
            End If
            Dim ds As New DataSet
            Dim dtCurrency As New DataTable
            Dim drCurrency As DataRow
            dtCurrency.Columns.Add("currency")
            dtCurrency.Columns.Add("PGId")
            dtCurrency.Columns.Add("PGName")

            drCurrency = dtCurrency.NewRow()
            ' The currency text is taken from the second cell of the sheet's first row, so a sheet
            ' with no rows throws here.
            drCurrency("currency") = dt.Rows(0)(1)
            drCurrency("PGId") = pgID
            drCurrency("PGName") = pgName

            dtCurrency.Rows.Add(drCurrency)
            ds.Tables.Add(dtCurrency)

            Dim dtPrices As New DataTable
            Dim drNewRow As DataRow
            dtPrices.Columns.Add("OfferDisplayName")
            dtPrices.Columns.Add("OfferID")
            dtPrices.Columns.Add("ListPrice")
            dtPrices.Columns.Add("ERPPrice")

            Dim RowCounter As Integer = 0
            For Each dr As DataRow In dt.Rows
                ' The first three rows are skipped. Each later row maps columns 3, 4, 9 and 10 to
                ' the offer name, offer id, list price and ERP price.
                If RowCounter >= 3 Then
                    drNewRow = dtPrices.NewRow()
                    drNewRow("OfferDisplayName") = dr(3)
                    drNewRow("OfferID") = dr(4)
                    drNewRow("ListPrice") = dr(9)
                    drNewRow("ERPPrice") = dr(10)
                    dtPrices.Rows.Add(drNewRow)
                End If
                RowCounter += 1
            Next

            ds.Tables.Add(dtPrices)
            retLst.Add(ds)
        Next
        Return retLst
    End Function
End Class
