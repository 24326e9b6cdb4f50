' Builds the per-session state a user needs after login. It reads the current company's branding,
' language and time zone, then the locale formatting details, then the product license, and stores
' the results under fixed keys in the ASP.NET session. Work expects Session("CompanyId") to be set
' before it runs, because the company lookup and the default logo URLs both depend on it. Values
' move from data readers into locals and then into the session, and the license array decides
' whether the company's own branding or built-in defaults are stored. Failures surface as
' exceptions whose short message text (FRun, VE, Exp, Bkd) is the only thing that tells these
' cases apart.
Imports System.Web
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports RendaVik.TalriRel.Utility.Extensions

Partial Public Class Helper

#Region "     Sequence 1 - Application Start    "

    ''' <summary>
    ''' Runs in a fixed order: company and language settings, locale, the locale cookie and product
    ''' version, the license, and finally the module info and the expiry and blocked checks. Keys
    ''' are written to the session as each stage finishes, so an exception partway through leaves
    ''' the session only partly filled.
    ''' </summary>
    Public Sub Work()
        Dim objDR As SqlDataReader
        Dim locale As String = ""
        Dim LanguageCode As String = ""
        Dim LanguageId As String = ""
        Dim TimeZone As String = ""
        Dim copyright As String = ""
        Dim CPLogo As String = ""
        Dim CLoginLogo As String = ""
        ' Starts with the built-in login background, so a blank CPBGImage column in the company
        ' row keeps this default instead of storing an empty URL.
        Dim CPBGImage As String = Utility.GetBaseURLForAppStart() & "images/cp-login-bg.png"
        Dim CPFaviconImage As String = ""
        Dim CPBName As String = ""
        Dim CName As String = ""
        Dim CWURL As String = ""
        Dim Show4thLevelLoginLink As Boolean = False
        Dim SendCrashEmailTo As String = String.Empty
        Dim WhiteLabelURL As String = String.Empty
        Dim PurchaseResourcesExternalLink As String = String.Empty

        Dim IsShowLogoWithHeader As Boolean = False

        Try
            ' Each reader is read once and the result of Read is not checked, so a missing row
            ' makes the first column access throw and sends control to the catch block below.
            objDR = SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
            objDR.Read()
            TimeZone = objDR("TimeZone")
            locale = objDR("LocaleId")
            CPLogo = objDR("CPLogo")
            IsShowLogoWithHeader = objDR("ShowLogoOnHeader")
            CLoginLogo = objDR("CLoginLogo")
            ' Only a non-blank value replaces the default background; for example, a value of
            ' three spaces trims to length 0 and keeps the default.
            If objDR("CPBGImage").ToString().Trim().Length > 0 Then
                CPBGImage = objDR("CPBGImage")
            End If
            CPFaviconImage = objDR("CPFaviconImage")
            CPBName = objDR("CPBName")
            CName = objDR("CName")
            CWURL = objDR("CWURL")
            WhiteLabelURL = objDR("WhiteLabelURL")
            copyright = objDR("CopyRightText")
            LanguageId = objDR("LanguageId")
            Show4thLevelLoginLink = objDR("Show4thLevelLoginLink")
            SendCrashEmailTo = objDR("SendAppCrashEmailTo")
            PurchaseResourcesExternalLink = objDR("PurchaseResourcesExternalLink")
            objDR.Close()

            ' A second read, of company "1", overwrites the crash e-mail address just taken from
            ' the current company, so whenever this read succeeds the address comes from company
            ' "1".
            objDR = SystemSettings.GetCompany("1")
            objDR.Read()
            SendCrashEmailTo = objDR("SendAppCrashEmailTo")
            objDR.Close()

            ' LanguageId comes from the company row above, so this lookup only yields a code when
            ' the company read got that far.
            objDR = SystemSettings.GetLanguage(LanguageId)
            objDR.Read()
            LanguageCode = objDR("Code")
            objDR.Close()
        Catch ex As Exception
            HttpContext.Current.Session("TimeZone") = "Pacific Standard Time"
            HttpContext.Current.Session("CLogo") = Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
            HttpContext.Current.Session("ShowLogoOnHeader") = False
            HttpContext.Current.Session("CLoginLogo") = Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
            HttpContext.Current.Session("Show4thLevelLoginLink") = Show4thLevelLoginLink
            HttpContext.Current.Session("CPBName") = "TalriRel"
            HttpContext.Current.Session("CPCName") = "RendaVik, Inc."
            HttpContext.Current.Session("CWURL") = "http://www.rendavik.com"
            HttpContext.Current.Session("WhiteLabelURL") = "http://www.rendavik.com"
            HttpContext.Current.Session("CCopyRight") = "&copy;&nbsp;" & DateTime.Now.Year
            HttpContext.Current.Session("SendCrashEmailTo") = SendCrashEmailTo
            HttpContext.Current.Session("PurchaseResourcesExternalLink") = PurchaseResourcesExternalLink
        End Try

        'Get Locale Information
        Try
            ' locale holds whatever the company read produced; any failure in this lookup falls
            ' back to the application-wide locale string.
            objDR = SystemSettings.GetLocale(locale)
            objDR.Read()
            ' Stored as six pipe-separated fields in this order: locale id, Culture, language
            ' code, Separater, GroupSeparater and FormatString; anything that splits
            ' Session("Locale") depends on this order.
            HttpContext.Current.Session("Locale") = locale & "|" & objDR("Culture") & "|" & LanguageCode & "|" & objDR("Separater") & "|" & objDR("GroupSeparater") & "|" & objDR("FormatString")
            objDR.Close()
        Catch ex As Exception
            HttpContext.Current.Session("Locale") = HttpContext.Current.Application("Locale")
        End Try

        'Save Locale and Date Info in Cookie that can be used from JavaScript
        UpdateLocaleDateInfoInCookie()

        'Set Logo URL 
        HttpContext.Current.Session("CBackground") = CPBGImage
        ' Background and favicon are stored now so they exist even if license processing fails;
        ' the license branch later replaces them with either the company values or defaults.
        HttpContext.Current.Session("CFavicon") = CPFaviconImage
        GetProductVersion()
        objDR = Nothing

        Dim objLicense As New LicenseV2
        Dim LIsSuccess = True 'Set initial IsSuccess variable for Get Licences function
        Dim LF = "" 'Set initial LF variable for Get Licences function
        Dim lics As String()
        'Try catch for Getting the Licences
        Try
            ' GetLicense returns a string array read by position. Any exception is captured here
            ' and rethrown after the Try with only its message, so the original exception type is
            ' not carried forward.
            lics = objLicense.GetLicense() 'Get Latest Core Licence
        Catch ex As Exception
            LIsSuccess = False
            LF = ex.Message
        End Try
        'Checked if any error occur occurs while getting the license or not
        'If an error occur, throw exception
        If Not LIsSuccess Then
            Throw New Exception(LF)
        End If
        ' A Nothing array means no license was returned and leads to the FRun exception at the end
        ' of the method.
        If Not lics Is Nothing Then
            Try
                ' graceperiod is compared with the value stored after each expiry string; the
                ' 30-day grace is granted only when that value differs from 25.
                Dim graceperiod = 25
                ' Expiry strings are read as MMDDYYYY: characters 4 to 7 give the year, 0 to 1 the
                ' month and 2 to 3 the day, each converted implicitly to an integer. A string that
                ' is too short or holds non-digits throws, and the outer catch reports it as VE.
                Dim dtExp As New DateTime(lics(5).Substring(4, 4), lics(5).Substring(0, 2), lics(5).Substring(2, 2))
                Dim IsExp = False
                Dim graceenabled As Boolean = False
                Dim HMenabled As Boolean = False

                Dim Graced As Boolean = False
                ' There are three outcomes. Before or on the expiry date means valid. Up to 30
                ' days past it means valid but graced, unless element 4 equals 25. Anything later
                ' is expired. For example, an expiry 10 days ago with element 4 set to 5 gives
                ' IsExp False and Graced True, while the same date with element 4 set to 25 gives
                ' IsExp True.
                If dtExp >= DateTime.Now.Date Then
                    IsExp = False
                ElseIf dtExp.AddDays(30) >= DateTime.Now.Date And lics(4) <> graceperiod Then
                    IsExp = False
                    Graced = True
                Else
                    IsExp = True
                End If
                ' A license type of "P" overrides the date check, so such a license is never
                ' expired or graced, whatever its date.
                If lics(2) = "P" Then
                    IsExp = False
                    Graced = False
                End If

                Dim productname As String = ""
                ' The product name depends only on whether Utility.CoreProduct equals 1.
                If Utility.CoreProduct = 1 Then
                    productname = "EjadP1"
                Else
                    productname = "EjadP2"
                End If
                Dim versiontype As String = Utility.CoreVersion

                Dim ExpDateEx As DateTime
                Dim ExIsExp = False
                ' Each module block below follows this pattern: an enabled flag at one index, the
                ' expiry string at the next, and the value compared with graceperiod after that.
                ' Most blocks then check a further type element for "P", which clears both the
                ' expired and the grace flag.
                If lics(9) = True Then
                    ExpDateEx = New DateTime(lics(10).Substring(4, 4), lics(10).Substring(0, 2), lics(10).Substring(2, 2))

                    If ExpDateEx >= DateTime.Now.Date Then
                        ExIsExp = False
                    ElseIf ExpDateEx.AddDays(30) >= DateTime.Now.Date And lics(11) <> graceperiod Then
                        ExIsExp = False
                        graceenabled = True
                    Else
                        ExIsExp = True
                    End If
                    If lics(25) = "P" Then
                        ExIsExp = False
                        graceenabled = False
                    End If
                End If


                Dim ExpDateh As DateTime
                Dim HMIsExp = False


                ' This block has no "P" override, so its expired and graced flags come from the
                ' dates alone.
                If lics(12) = True Then
                    ExpDateh = New DateTime(lics(13).Substring(4, 4), lics(13).Substring(0, 2), lics(13).Substring(2, 2))
                    If ExpDateh >= DateTime.Now.Date Then
                        HMIsExp = False
                    ElseIf ExpDateh.AddDays(30) >= DateTime.Now.Date And lics(14) <> graceperiod Then
                        HMIsExp = False
                        HMenabled = True
                    Else
                        HMIsExp = True
                    End If
                End If

                HttpContext.Current.Session("PName") = productname
                HttpContext.Current.Session("VName") = versiontype
                HttpContext.Current.Session("Exp") = IsExp
                ' Demo, BCL and the limit values are converted with CBool and CInt, so an element
                ' that cannot be converted throws and ends up as the VE exception.
                HttpContext.Current.Session("Demo") = CBool(lics(3))
                HttpContext.Current.Session("BCL") = CInt(lics(4))
                HttpContext.Current.Session("Graced") = Graced
                HttpContext.Current.Session("ExpDate") = dtExp

                HttpContext.Current.Session("ExEnabled") = CBool(lics(9))
                HttpContext.Current.Session("ExExp") = ExIsExp
                HttpContext.Current.Session("ExGraced") = graceenabled
                HttpContext.Current.Session("ExL") = CInt(lics(11))

                'E-Sign enabled
                Dim ExpDateEsign As New DateTime(lics(90).Substring(4, 4).ToInt32(), lics(90).Substring(0, 2).ToInt32(), lics(90).Substring(2, 2).ToInt32())
                Dim eSignExIsExp = False
                ' The e-sign expiry is parsed and checked whether or not e-sign is enabled. Any
                ' date up to 30 days past expiry counts as not expired, with no grace flag and no
                ' comparison against graceperiod. For example, 20 days past expiry gives ExSignExp
                ' False, while 31 days past gives True.
                If ExpDateEsign >= DateTime.Now.Date Then
                    eSignExIsExp = False
                ElseIf ExpDateEsign.AddDays(30) >= DateTime.Now.Date Then
                    eSignExIsExp = False
                Else
                    eSignExIsExp = True
                End If

                HttpContext.Current.Session("ExSignEnabled") = CBool(lics(89))
                HttpContext.Current.Session("ExSignL") = CInt(lics(91))
                HttpContext.Current.Session("ExSignExp") = eSignExIsExp

                HttpContext.Current.Session("HMEnabled") = CBool(lics(12))
                HttpContext.Current.Session("HMExp") = HMIsExp
                HttpContext.Current.Session("HMGraced") = HMenabled
                HttpContext.Current.Session("HML") = CInt(lics(14))

                'Blocked License
                HttpContext.Current.Session("Blocked") = CBool(lics(21))

                ' ExImport is a plain flag with no date check.
                HttpContext.Current.Session("ExImport") = CBool(lics(34))

                If lics(27) = True Then
                    Dim ExpDateBB As New DateTime(lics(28).Substring(4, 4), lics(28).Substring(0, 2), lics(28).Substring(2, 2))
                    Dim ExBBisExp = False
                    Dim BBgrace As Boolean = False
                    If ExpDateBB >= DateTime.Now.Date Then
                        ExBBisExp = False
                    ElseIf ExpDateBB.AddDays(30) >= DateTime.Now.Date And lics(29) <> graceperiod Then
                        ExBBisExp = False
                        BBgrace = True
                    Else
                        ExBBisExp = True
                    End If
                    If lics(32) = "P" Then
                        ExBBisExp = False
                        BBgrace = False
                    End If
                    ' Module state is stored as one pipe-joined string: the enabled element as
                    ' held in the array, the expired flag, the grace flag and the limit value. For
                    ' example, a module inside its grace window has False|True in the middle two
                    ' fields.
                    HttpContext.Current.Session("BB") = lics(27) & "|" & ExBBisExp & "|" & BBgrace & "|" & lics(29)
                Else
                    ' A disabled module stores only two fields, the enabled element and False, so
                    ' readers of these keys must handle both the two-field and the four-field
                    ' form.
                    HttpContext.Current.Session("BB") = lics(27) & "|" & False
                End If

                If lics(35) = True Then
                    Dim ExpDateSP As New DateTime(lics(36).Substring(4, 4), lics(36).Substring(0, 2), lics(36).Substring(2, 2))
                    Dim ExSPisExp = False
                    Dim SPgrace As Boolean = False
                    If ExpDateSP >= DateTime.Now.Date Then
                        ExSPisExp = False
                    ElseIf ExpDateSP.AddDays(30) >= DateTime.Now.Date And lics(37) <> graceperiod Then
                        ExSPisExp = False
                        SPgrace = True
                    Else
                        ExSPisExp = True
                    End If
                    If lics(40) = "P" Then
                        ExSPisExp = False
                        SPgrace = False
                    End If
                    HttpContext.Current.Session("SP") = lics(35) & "|" & ExSPisExp & "|" & SPgrace & "|" & lics(37)
                Else
                    HttpContext.Current.Session("SP") = lics(35) & "|" & False
                End If

                'CRM
                If lics(41) = True Then
                    ' CRM follows the same rule, with its elements at indexes 41 to 43 and its
                    ' type at 46.
                    Dim ExpDateCRM As New DateTime(lics(42).Substring(4, 4), lics(42).Substring(0, 2), lics(42).Substring(2, 2))
                    Dim ExCRMisExp = False
                    Dim CRMgrace As Boolean = False
                    If ExpDateCRM >= DateTime.Now.Date Then
                        ExCRMisExp = False
                    ElseIf ExpDateCRM.AddDays(30) >= DateTime.Now.Date And lics(43) <> graceperiod Then
                        ExCRMisExp = False
                        CRMgrace = True
                    Else
                        ExCRMisExp = True
                    End If
                    If lics(46) = "P" Then
                        ExCRMisExp = False
                        CRMgrace = False
                    End If
                    HttpContext.Current.Session("CRM") = lics(41) & "|" & ExCRMisExp & "|" & CRMgrace & "|" & lics(43)
                Else
                    HttpContext.Current.Session("CRM") = lics(41) & "|" & False
                End If

                'OCS
                If lics(47) = True Then
                    Dim ExpDateOCS As New DateTime(lics(48).Substring(4, 4), lics(48).Substring(0, 2), lics(48).Substring(2, 2))
                    Dim ExOCSisExp = False
                    Dim OCSgrace As Boolean = False
                    If ExpDateOCS >= DateTime.Now.Date Then
                        ExOCSisExp = False
                    ElseIf ExpDateOCS.AddDays(30) >= DateTime.Now.Date And lics(49) <> graceperiod Then
                        ExOCSisExp = False
                        OCSgrace = True
                    Else
                        ExOCSisExp = True
                    End If
                    If lics(52) = "P" Then
                        ExOCSisExp = False
                        OCSgrace = False
                    End If
                    HttpContext.Current.Session("OCS") = lics(47) & "|" & ExOCSisExp & "|" & OCSgrace & "|" & lics(49)
                Else
                    HttpContext.Current.Session("OCS") = lics(47) & "|" & False
                End If

                If lics(53) = True Then
                    ' The session key for this block is VPS, even though the locals are named ENV.
                    Dim ExpDateENV As New DateTime(lics(54).Substring(4, 4), lics(54).Substring(0, 2), lics(54).Substring(2, 2))
                    Dim ExENVisExp = False
                    Dim ENVgrace As Boolean = False
                    If ExpDateENV >= DateTime.Now.Date Then
                        ExENVisExp = False
                    ElseIf ExpDateENV.AddDays(30) >= DateTime.Now.Date And lics(55) <> graceperiod Then
                        ExENVisExp = False
                        ENVgrace = True
                    Else
                        ExENVisExp = True
                    End If
                    If lics(58) = "P" Then
                        ExENVisExp = False
                        ENVgrace = False
                    End If
                    HttpContext.Current.Session("VPS") = lics(53) & "|" & ExENVisExp & "|" & ENVgrace & "|" & lics(55)
                Else
                    HttpContext.Current.Session("VPS") = lics(53) & "|" & False
                End If

                'CSP
                If lics(71) = True Then
                    Dim ExpDateCSP As New DateTime(lics(72).Substring(4, 4), lics(72).Substring(0, 2), lics(72).Substring(2, 2))
                    Dim ExCSPisExp = False
                    Dim CSPgrace As Boolean = False
                    If ExpDateCSP >= DateTime.Now.Date Then
                        ExCSPisExp = False
                    ElseIf ExpDateCSP.AddDays(30) >= DateTime.Now.Date And lics(73) <> graceperiod Then
                        ExCSPisExp = False
                        CSPgrace = True
                    Else
                        ExCSPisExp = True
                    End If
                    If lics(76) = "P" Then
                        ExCSPisExp = False
                        CSPgrace = False
                    End If
                    HttpContext.Current.Session("CSP") = lics(71) & "|" & ExCSPisExp & "|" & CSPgrace & "|" & lics(73)
                Else
                    HttpContext.Current.Session("CSP") = lics(71) & "|" & False
                End If

                'WorkFromHome
                If lics(77) = True Then
                    Dim ExpDateWFH As New DateTime(lics(78).Substring(4, 4), lics(78).Substring(0, 2), lics(78).Substring(2, 2))
                    Dim ExWFHisExp = False
                    Dim WFHGrace As Boolean = False
                    If ExpDateWFH >= DateTime.Now.Date Then
                        ExWFHisExp = False
                    ElseIf ExpDateWFH.AddDays(30) >= DateTime.Now.Date And lics(79) <> graceperiod Then
                        ExWFHisExp = False
                        WFHGrace = True
                    Else
                        ExWFHisExp = True
                    End If
                    If lics(82) = "P" Then
                        ExWFHisExp = False
                        WFHGrace = False
                    End If
                    HttpContext.Current.Session("WFH") = lics(77) & "|" & ExWFHisExp & "|" & WFHGrace & "|" & lics(79)
                Else
                    HttpContext.Current.Session("WFH") = lics(77) & "|" & False
                End If

                'RDS 
                If lics(83) = True Then
                    Dim ExpDateRDS As New DateTime(lics(84).Substring(4, 4), lics(84).Substring(0, 2), lics(84).Substring(2, 2))
                    Dim ExRDSisExp = False
                    Dim RDSGrace As Boolean = False
                    If ExpDateRDS >= DateTime.Now.Date Then
                        ExRDSisExp = False
                    ElseIf ExpDateRDS.AddDays(30) >= DateTime.Now.Date And lics(85) <> graceperiod Then
                        ExRDSisExp = False
                        RDSGrace = True
                    Else
                        ExRDSisExp = True
                    End If
                    If lics(88) = "P" Then
                        ExRDSisExp = False
                        RDSGrace = False
                    End If
                    HttpContext.Current.Session("RDS") = lics(83) & "|" & ExRDSisExp & "|" & RDSGrace & "|" & lics(85)
                Else
                    HttpContext.Current.Session("RDS") = lics(83) & "|" & False
                End If
                ' Element 24 decides the branding. When it is set, the company values read at the
                ' start are stored. Otherwise built-in defaults replace them, including anything
                ' written by the earlier fallback.
                If lics(24) = True Then
                    HttpContext.Current.Session("TimeZone") = TimeZone
                    HttpContext.Current.Session("CLogo") = CPLogo
                    HttpContext.Current.Session("ShowLogoOnHeader") = IsShowLogoWithHeader
                    HttpContext.Current.Session("CLoginLogo") = CLoginLogo
                    HttpContext.Current.Session("CBackground") = CPBGImage
                    HttpContext.Current.Session("CFavicon") = CPFaviconImage
                    HttpContext.Current.Session("Show4thLevelLoginLink") = Show4thLevelLoginLink
                    HttpContext.Current.Session("CPBName") = CPBName
                    HttpContext.Current.Session("CPCName") = CName
                    HttpContext.Current.Session("CWURL") = CWURL
                    HttpContext.Current.Session("WhiteLabelURL") = WhiteLabelURL
                    HttpContext.Current.Session("CCopyRight") = copyright
                    HttpContext.Current.Session("SendCrashEmailTo") = SendCrashEmailTo
                    HttpContext.Current.Session("PurchaseResourcesExternalLink") = PurchaseResourcesExternalLink
                Else
                    HttpContext.Current.Session("TimeZone") = "Pacific Standard Time"
                    ' Default logo and background URLs here are built from the company-specific
                    ' base URL, whereas the earlier fallback used the application-start base URL.
                    HttpContext.Current.Session("CLogo") = Common.GetBaseURL(HttpContext.Current.Session("CompanyId")) & "App_Themes/Default/Images/icons/logo.png"
                    HttpContext.Current.Session("ShowLogoOnHeader") = False
                    HttpContext.Current.Session("CLoginLogo") = Common.GetBaseURL(HttpContext.Current.Session("CompanyId")) & "App_Themes/Default/Images/icons/logo.png"
                    HttpContext.Current.Session("CBackground") = Common.GetBaseURL(HttpContext.Current.Session("CompanyId")) & "images/cp-login-bg.png"
                    HttpContext.Current.Session("CFavicon") = "/images/Icons/favicon.ico"
                    HttpContext.Current.Session("Show4thLevelLoginLink") = Show4thLevelLoginLink
                    HttpContext.Current.Session("CPBName") = "TalriRel"
                    HttpContext.Current.Session("CPCName") = "RendaVik, Inc."
                    HttpContext.Current.Session("CWURL") = "http://www.rendavik.com"
                    HttpContext.Current.Session("WhiteLabelURL") = "http://www.rendavik.com"
                    HttpContext.Current.Session("CCopyRight") = "&copy;&nbsp;" & DateTime.Now.Year
                    ' In both branches the crash address and purchase link keep the values from
                    ' the company reads; only the visible branding switches to defaults.
                    HttpContext.Current.Session("SendCrashEmailTo") = SendCrashEmailTo
                    HttpContext.Current.Session("PurchaseResourcesExternalLink") = PurchaseResourcesExternalLink
                End If
                ' PL mirrors element 24, which records which branding branch was taken.
                If lics(24) = True Then
                    HttpContext.Current.Session("PL") = True
                Else
                    HttpContext.Current.Session("PL") = False
                End If

                ' LT holds the raw license type element, the same one checked against "P" for the
                ' core expiry.
                HttpContext.Current.Session("LT") = lics(2)

                ' LoadModulesInfo runs only after every license key is in the session, and any
                ' exception from it is also reported as VE.
                LoadModulesInfo()
            Catch ex As Exception
                ' Any failure while parsing or storing license data is logged to Logs\License.log
                ' under the base folder and rethrown as VE, with the original message kept in the
                ' inner exception.
                Utility.LogEvent(Utility.GetBaseFolderPath & "Logs\License.log", Nothing, Nothing, "Helper Work", Nothing, Nothing, ex.Message, True)
                Throw New Exception("VE", New Exception("Details: " & ex.Message))

            End Try

            ' These checks sit outside the Try, so their Exp and Bkd exceptions are not turned
            ' into VE. Expiry is checked before the blocked flag, so a license that is both
            ' expired and blocked reports Exp.
            If HttpContext.Current.Session("Exp") = True Then
                Throw New Exception("Exp", New Exception("Core License Expired."))
            End If

            If HttpContext.Current.Session("Blocked") = True Then
                Throw New Exception("Bkd", New Exception("Core License Blocked."))
            End If
        Else
            ' Reached when GetLicense returned Nothing without throwing.
            Throw New Exception("FRun")
        End If
    End Sub

#End Region
End Class
