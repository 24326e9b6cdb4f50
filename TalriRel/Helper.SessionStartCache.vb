' Fills the current session with branding, locale and licence state, using Session("CompanyId"),
' which must already be set. WorkCache first copies application-level values into the session. For
' any company id other than "1", it then reads that company's row, company "1"'s crash-email
' address, the language code and the locale through SystemSettings readers. When those reads fail,
' it falls back to built-in defaults or the application locale. After the session is filled it
' loads module info and throws to stop the caller when the licence is missing, expired or blocked.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports RendaVik.TalriRel.DBCore
Imports System.Web.UI
Imports RendaVik.TalriRel.Utility.Utility
Imports System.Web.Mail


Partial Public Class Helper

    ''' <summary>
    ''' Copies the application-wide branding, locale and licence flags into the session. For any
    ''' company other than "1", it then replaces the branding and locale with that company's own
    ''' values. Finally it loads module info and throws if the core licence is missing, expired or blocked.
    ''' </summary>
    Public Sub WorkCache()

        ' Every session starts from the application-wide values, so company "1" keeps exactly
        ' these, and other companies overwrite only the branding, locale and crash-email keys
        ' further down.
        HttpContext.Current.Session("TimeZone") = HttpContext.Current.Application("TimeZone")
        HttpContext.Current.Session("CLogo") = HttpContext.Current.Application("CLogo")
        HttpContext.Current.Session("CLoginLogo") = HttpContext.Current.Application("CLoginLogo")
        HttpContext.Current.Session("CBackground") = HttpContext.Current.Application("CBackground")
        HttpContext.Current.Session("CFavicon") = HttpContext.Current.Application("CFavicon")
        HttpContext.Current.Session("CPBName") = HttpContext.Current.Application("CPBName")
        HttpContext.Current.Session("CPCName") = HttpContext.Current.Application("CPCName")
        HttpContext.Current.Session("CWURL") = HttpContext.Current.Application("CWURL")
        HttpContext.Current.Session("WhiteLabelURL") = HttpContext.Current.Application("WhiteLabelURL")
        HttpContext.Current.Session("CCopyRight") = HttpContext.Current.Application("CCopyRight")
        HttpContext.Current.Session("Locale") = HttpContext.Current.Application("Locale")
        ' Runs right after Locale is assigned. It runs again after the company-specific Locale
        ' replaces this one, so every Locale value the session gets is followed by this call.
        UpdateLocaleDateInfoInCookie()
        HttpContext.Current.Session("PName") = HttpContext.Current.Application("PName")
        HttpContext.Current.Session("VName") = HttpContext.Current.Application("VName")
        ' The licence and module flags are copied as they are and are never overridden per
        ' company, so all companies in the application share one licence state.
        HttpContext.Current.Session("Exp") = HttpContext.Current.Application("Exp")
        HttpContext.Current.Session("Demo") = HttpContext.Current.Application("Demo")
        HttpContext.Current.Session("BCL") = HttpContext.Current.Application("BCL")
        HttpContext.Current.Session("Graced") = HttpContext.Current.Application("Graced")
        HttpContext.Current.Session("ExpDate") = HttpContext.Current.Application("ExpDate")
        HttpContext.Current.Session("ExEnabled") = HttpContext.Current.Application("ExEnabled")
        HttpContext.Current.Session("ExExp") = HttpContext.Current.Application("ExExp")
        HttpContext.Current.Session("ExGraced") = HttpContext.Current.Application("ExGraced")
        HttpContext.Current.Session("ExL") = HttpContext.Current.Application("ExL")
        HttpContext.Current.Session("ExSignL") = HttpContext.Current.Application("ExSignL")
        HttpContext.Current.Session("ExSignEnabled") = HttpContext.Current.Application("ExSignEnabled")
        HttpContext.Current.Session("ExSignExp") = HttpContext.Current.Application("ExSignExp")
        HttpContext.Current.Session("HMEnabled") = HttpContext.Current.Application("HMEnabled")
        HttpContext.Current.Session("HMExp") = HttpContext.Current.Application("HMExp")
        HttpContext.Current.Session("HMGraced") = HttpContext.Current.Application("HMGraced")
        HttpContext.Current.Session("HML") = HttpContext.Current.Application("HML")
        HttpContext.Current.Session("Blocked") = HttpContext.Current.Application("Blocked")
        HttpContext.Current.Session("ExImport") = HttpContext.Current.Application("ExImport")
        HttpContext.Current.Session("BB") = HttpContext.Current.Application("BB")
        HttpContext.Current.Session("SP") = HttpContext.Current.Application("SP")
        HttpContext.Current.Session("CRM") = HttpContext.Current.Application("CRM")
        HttpContext.Current.Session("OCS") = HttpContext.Current.Application("OCS")
        HttpContext.Current.Session("VPS") = HttpContext.Current.Application("VPS")
        HttpContext.Current.Session("CSP") = HttpContext.Current.Application("CSP")
        HttpContext.Current.Session("RDS") = HttpContext.Current.Application("RDS")
        HttpContext.Current.Session("WFH") = HttpContext.Current.Application("WFH")
        HttpContext.Current.Session("SIP") = HttpContext.Current.Application("SIP")
        HttpContext.Current.Session("LT") = HttpContext.Current.Application("LT")
        HttpContext.Current.Session("PL") = HttpContext.Current.Application("PL")

        HttpContext.Current.Session("Show4thLevelLoginLink") = HttpContext.Current.Application("Show4thLevelLoginLink")

        HttpContext.Current.Session("SendCrashEmailTo") = HttpContext.Current.Application("SendCrashEmailTo")

        ' Reset on every call, whatever value the session held before.
        HttpContext.Current.Session("OwnerId") = "0"

        ' Session values are Objects, so this comparison is late-bound against the string "1".
        If HttpContext.Current.Session("CompanyId") <> "1" Then

            Dim companyReader As SqlDataReader = Nothing
            Dim companyLoaded As Boolean = False
            Dim culture As String = ""
            Dim language As String = ""
            Dim timeZone As String = ""
            Dim logo As String = ""
            Dim logo2 As String = ""
            ' Default login background. It is kept unless the company row supplies a non-blank
            ' CPBGImage.
            Dim loginBg As String = GetBaseURLForAppStart() + "images/cp-login-bg.png"
            Dim name As String = ""
            Dim company As String = ""
            Dim webURL As String = ""
            Dim whiteLabelURL As String = ""
            Dim copyRight As String = ""
            Dim show4thLevelLoginLink As Boolean = False
            Dim sendCrashEmailTo As String = String.Empty
            Dim showLogoOnHeader As Boolean = False

            Try
                ' The result of Read() is ignored. If no row comes back, the first field access
                ' throws, and the catch below applies the defaults. A DBNull in any field read
                ' into a String or Boolean also throws there.
                companyReader = SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
                companyReader.Read()
                timeZone = companyReader("TimeZone")
                culture = companyReader("LocaleId")
                logo = companyReader("CPLogo")
                showLogoOnHeader = companyReader("ShowLogoOnHeader")
                logo2 = companyReader("CLoginLogo")
                ' Trimmed first, so a value such as "   " counts as empty and the default
                ' background stays.
                If companyReader("CPBGImage").ToString.Trim.Length > 0 Then loginBg = companyReader("CPBGImage")
                show4thLevelLoginLink = companyReader("Show4thLevelLoginLink")

                sendCrashEmailTo = companyReader("SendAppCrashEmailTo")

                name = companyReader("CPBName")
                company = companyReader("CName")
                webURL = companyReader("CWURL")
                whiteLabelURL = companyReader("WhiteLabelURL")
                copyRight = companyReader("CopyRightText")
                language = companyReader("LanguageId")

                companyReader.Close()
                ' Marks that all company fields were read. A later failure in the company "1" or
                ' language lookups must then keep these values, not replace them with defaults.
                companyLoaded = True

                companyReader = SystemSettings.GetCompany("1")
                companyReader.Read()
                ' When this read succeeds, the crash-email address comes from company "1",
                ' overwriting the value just read for the current company.
                sendCrashEmailTo = companyReader("SendAppCrashEmailTo")
                companyReader.Close()

                companyReader = SystemSettings.GetLanguage(language)
                companyReader.Read()
                ' Swaps the LanguageId for the language's Code, which becomes the third field of
                ' the Locale string. If this read fails, language keeps the raw id.
                language = companyReader("Code")
                companyReader.Close()
            Catch ex As Exception
                ' Closes whichever reader was open when the failure happened, so the connection
                ' behind it is not left open.
                If companyReader IsNot Nothing AndAlso Not companyReader.IsClosed Then companyReader.Close()
                ' Defaults apply only when the company row itself could not be read. Culture and
                ' language then stay "", and the locale lookup below gets an empty culture.
                If Not companyLoaded Then
                    timeZone = "Pacific Standard Time"
                    logo = GetBaseURLForAppStart() + "App_Themes/Default/Images/icons/logo.png"
                    showLogoOnHeader = False
                    logo2 = GetBaseURLForAppStart() + "App_Themes/Default/Images/icons/logo.png"
                    name = "TalriRel"
                    company = "RendaVik, Inc."
                    webURL = "http://www.rendavik.com"
                    whiteLabelURL = "http://www.rendavik.com"
                    ' Produces HTML entity text with the current year appended.
                    copyRight = "&copy;&nbsp;" & DateTime.Now.Year
                End If
                HttpContext.Current.Session("SendCrashEmailTo") = sendCrashEmailTo
            End Try

            Try
                companyReader = SystemSettings.GetLocale(culture)
                companyReader.Read()
                ' Builds six pipe-separated fields: LocaleId|Culture|language
                ' code|Separater|GroupSeparater|FormatString. For example, culture "1033" and
                ' language "en" would give
                ' "1033|<Culture>|en|<Separater>|<GroupSeparater>|<FormatString>".
                HttpContext.Current.Session("Locale") = culture & "|" & companyReader("Culture") & "|" & language & "|" & companyReader("Separater") & "|" & companyReader("GroupSeparater") & "|" & companyReader("FormatString")
                companyReader.Close()
            Catch ex As Exception
                If companyReader IsNot Nothing AndAlso Not companyReader.IsClosed Then companyReader.Close()
                ' Any failure in the locale lookup keeps the application-wide Locale string
                ' instead of a partial one.
                HttpContext.Current.Session("Locale") = HttpContext.Current.Application("Locale")
            End Try

            UpdateLocaleDateInfoInCookie()
            HttpContext.Current.Session("TimeZone") = timeZone
            HttpContext.Current.Session("CLogo") = logo
            ' ShowLogoOnHeader is written only on this branch, so sessions for company "1" never
            ' get this key from here.
            HttpContext.Current.Session("ShowLogoOnHeader") = showLogoOnHeader
            HttpContext.Current.Session("CLoginLogo") = logo2
            HttpContext.Current.Session("CBackground") = loginBg
            HttpContext.Current.Session("CPBName") = name
            HttpContext.Current.Session("CPCName") = company
            HttpContext.Current.Session("CWURL") = webURL
            HttpContext.Current.Session("WhiteLabelURL") = whiteLabelURL
            HttpContext.Current.Session("CCopyRight") = copyRight
            HttpContext.Current.Session("Show4thLevelLoginLink") = show4thLevelLoginLink

            ' Written after both try blocks, so the session ends up with the company "1" address
            ' when that read succeeded, otherwise whatever had been read before the failure.
            HttpContext.Current.Session("SendCrashEmailTo") = sendCrashEmailTo
        End If

        ' Runs before the licence checks, so module info is loaded even when the method then
        ' throws.
        LoadModulesInfo()

        ' No licence was read into the application, so startup stops with "FRun" as Work does.
        If HttpContext.Current.Session("PName") Is Nothing Then Throw New Exception("FRun")
        ' Expiry is tested before blocking, so a licence that is both expired and blocked raises
        ' "Exp". Each exception's message is a short code, and its inner exception carries the
        ' readable text.
        If HttpContext.Current.Session("Exp") = True Then
            Throw New Exception("Exp", New Exception("Core License Expired."))
        ElseIf HttpContext.Current.Session("Blocked") = True Then
            Throw New Exception("Bkd", New Exception("Core License Blocked."))
        End If
    End Sub
End Class
