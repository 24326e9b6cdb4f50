' Initializes application-wide state at start-up by reading company settings, the session timeout,
' locale data and the licence, then storing derived values in HttpContext.Current.Application for
' later requests to read. WorkApplication runs four stages in order: company and language lookup
' into local variables, the session-timeout lookup, the locale lookup, then licence evaluation.
' Each lookup stage has its own Try whose Catch writes fallback values so start-up continues,
' while a failure in GetLicense is rethrown. Company branding read in the first stage is only
' published later, inside the licence stage, when licData(24) is true; otherwise fixed default
' branding is written. Licence dates are mmddyyyy strings, each checked against today with a
' 30-day grace window and published as Boolean flags or pipe-separated strings.
Imports System.Data.SqlClient
Imports System.Web
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions

Partial Public Class Helper


    ''' <summary>
    ''' Needs a current HttpContext, since every result goes into HttpContext.Current.Application;
    ''' values written there persist for the life of the application and are overwritten on each
    ''' call.
    ''' </summary>
    Public Sub WorkApplication()

        ' These locals are filled by the company lookup below and used by the locale and licence
        ' stages. If that lookup fails partway, fields read before the failure keep their new
        ' values and the rest keep these initial ones.
        Dim locale As String = ""
        Dim language As String = ""
        Dim languageCode As String = ""
        Dim baseCurrency As String = ""
        Dim tZone As String = ""
        Dim clogo As String = ""
        Dim CLoginLogo As String = ""
        ' The background and favicon start from the base URL so they have usable paths even when
        ' the company record gives no image or the lookup fails.
        Dim cBackground As String = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() &
                            "images/cp-login-bg.png"
        Dim cFavicon As String = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() &
                            "images/Icons/favicon.ico"
        Dim cpbname As String = ""
        Dim cpcname As String = ""
        Dim cwurl As String = ""
        Dim cpcopyright As String = ""
        Dim Show4thLevelLoginLink As Boolean = False
        Dim cSendCrashEmailTo As String = String.Empty
        Dim cWhiteLabelURL As String = String.Empty
        Dim ShowLogoOnHeader As Boolean = False

        ' A single reader variable is reused for the company, language and locale queries. Each
        ' use reads only the first row.
        Dim drGI As SqlDataReader

        Try
            ' The return value of Read is not checked, so an empty result makes the field access
            ' below throw, which sends control to the Catch with its defaults.
            drGI = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany("1")
            drGI.Read()

            tZone = drGI("TimeZone")
            locale = drGI("LocaleId")
            clogo = drGI("CPLogo")
            ShowLogoOnHeader = drGI("ShowLogoOnHeader")
            CLoginLogo = drGI("CLoginLogo")
            ' A blank or whitespace-only CPBGImage keeps the default background URL built above,
            ' so the setting only takes effect when it has visible text.
            If drGI("CPBGImage").ToString().Trim().Length > 0 Then
                cBackground = drGI("CPBGImage")
            End If
            Show4thLevelLoginLink = drGI("Show4thLevelLoginLink")
            cSendCrashEmailTo = drGI("SendAppCrashEmailTo")
            cpbname = drGI("CPBName")
            cpcname = drGI("CName")
            cwurl = drGI("CWURL")
            cWhiteLabelURL = drGI("WhiteLabelURL")
            cpcopyright = drGI("CopyRightText")
            ' At this point language holds the LanguageId. The next query turns it into the
            ' language code, which later becomes the third field of the Locale string.
            language = drGI("LanguageId")
            cSendCrashEmailTo = drGI("SendAppCrashEmailTo")
            drGI.Close()

            ' This query depends on LanguageId from the company row, so it cannot run before that
            ' row is read.
            drGI = RendaVik.TalriRel.DBCore.SystemSettings.GetLanguage(language)
            drGI.Read()
            language = drGI("Code")
            drGI.Close()

        Catch ex As Exception

            ' On any failure in the company or language lookup, fixed default branding is
            ' published at once. When a licence is later processed, the branding block near the
            ' end of the method overwrites these values again.
            HttpContext.Current.Application("TimeZone") = "Pacific Standard Time"
            HttpContext.Current.Application("CLogo") = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
            HttpContext.Current.Application("ShowLogoOnHeader") = False
            HttpContext.Current.Application("CLoginLogo") = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
            HttpContext.Current.Application("CBackground") = cBackground
            HttpContext.Current.Application("CFavicon") = cFavicon
            HttpContext.Current.Application("CPBName") = "TalriRel"
            HttpContext.Current.Application("CPCName") = "RendaVik, Inc."
            HttpContext.Current.Application("CWURL") = "http://www.rendavik.com"
            HttpContext.Current.Application("WhiteLabelURL") = "http://www.rendavik.com"
            HttpContext.Current.Application("CCopyRight") = "&copy;&nbsp;" & DateTime.Now.Year
            HttpContext.Current.Application("SendCrashEmailTo") = cSendCrashEmailTo
        End Try

        Try
            ' The session timeout comes from the panel registry rather than the database, so it
            ' does not depend on the company lookup above succeeding.
            HttpContext.Current.Application("SessionTimeOut") = RendaVik.TalriRel.Utility.Utility.GetRegistryKeyValueFromPanel("SessionTimeOut")
            ' When the registry gives Nothing, "0" is written to the panel registry and also
            ' recorded through InsertRegistryUpdates under the full key path, and the application
            ' value is set to match. Later starts then find a stored value.
            If HttpContext.Current.Application("SessionTimeOut") = Nothing Then
                RendaVik.TalriRel.Utility.Utility.SetRegistryKeyInPanel("SessionTimeOut", "0")
                RendaVik.TalriRel.DBCore.LoadBalancer.InsertRegistryUpdates("SOFTWARE\RendaVik\TalriRel\SessionTimeOut", "0")
                HttpContext.Current.Application("SessionTimeOut") = "0"
            End If
        Catch ex As Exception
            ' Any registry failure leaves the timeout as "0", the same value used when the key is
            ' absent.
            HttpContext.Current.Application("SessionTimeOut") = "0"
        End Try

        Try

            ' The locale id comes from the company row. If the company lookup failed, locale is
            ' still empty and this query is attempted with that empty value.
            drGI = RendaVik.TalriRel.DBCore.SystemSettings.GetLocale(locale)
            drGI.Read()
            ' Builds six pipe-separated fields in this order: locale id, culture, language code,
            ' decimal separator, group separator and number format. The fallback
            ' "1|en-us|en-us|.|,|0,000.00" shows the layout: split on "|" and index 5 gives
            ' "0,000.00".
            HttpContext.Current.Application("Locale") = locale & "|" &
                                    drGI("Culture") & "|" & language & "|" &
                                    drGI("Separater") & "|" &
                                    drGI("GroupSeparater") & "|" &
                                    drGI("FormatString")
            drGI.Close()

        Catch ex As Exception
            ' The fallback string keeps the same six-field layout, so code that splits Locale by
            ' position works either way.
            HttpContext.Current.Application("Locale") = "1|en-us|en-us|.|,|0,000.00"
        End Try

        drGI = Nothing

        ' The licence is fetched after the settings stages, so session and locale values are
        ' already published even if this stage fails.
        Dim lic As New RendaVik.TalriRel.DBCore.LicenseV2
        Dim gotLicenseSuccessful As Boolean = True
        Dim gotLicenseError As String = ""
        Dim licData() As String = Nothing
        Try
            licData = lic.GetLicense()
        Catch ex As Exception
            gotLicenseSuccessful = False
            gotLicenseError = ex.Message
        End Try

        ' A failed GetLicense is rethrown as a plain Exception that carries only the original
        ' message. The method then stops before any licence flags or branding are written from the
        ' licence.
        If Not gotLicenseSuccessful Then
            Throw New Exception(gotLicenseError)
        End If

        ' When GetLicense returns Nothing, no licence-derived values and no company branding are
        ' published. Only the stage-one fallbacks remain, and those exist only if that stage
        ' failed.
        If licData IsNot Nothing Then
            Try
                ' The licence date is mmddyyyy: characters 5 to 8 give the year, characters 1 and
                ' 2 the month, and characters 3 and 4 the day. The string parts are converted
                ' implicitly to the integer arguments of DateTime.
                Dim licExpDate As New DateTime(licData(5).Substring(4, 4), licData(5).Substring(0, 2), licData(5).Substring(2, 2)) 'mmddyyyy
                Dim licExp As Boolean = False
                Dim PGraced As Boolean = False
                Dim BBExp As Boolean = False
                Dim BBGraced As Boolean = False
                Dim CRMSExp As Boolean = False
                Dim CRMSGraced As Boolean = False
                ' Three outcomes are possible. An expiry on or after today counts as valid. An
                ' expiry up to 30 days in the past counts as valid but graced. Anything older
                ' counts as expired. For example, an expiry 10 days ago passes the second test
                ' because adding 30 days lands 20 days ahead, while an expiry 31 days ago fails
                ' both tests and sets licExp.
                If licExpDate >= DateTime.Now.Date Then
                    licExp = False
                ElseIf licExpDate.AddDays(30) >= DateTime.Now.Date Then
                    licExp = False
                    PGraced = True
                Else
                    licExp = True
                End If
                ' A licence type of "P" clears both the expired and graced flags whatever the date
                ' says. The same kind of override appears in most of the module blocks below, each
                ' keyed by its own index.
                If licData(2) = "P" Then
                    licExp = False
                    PGraced = False
                End If
                Dim PName As String
                ' PName is chosen only from CoreProduct, not from the licence data, so it is set
                ' the same way whatever the licence contains.
                If RendaVik.TalriRel.Utility.Utility.CoreProduct = Core.Product.MivimexP1 Then
                    PName = "MivimexP1"
                Else
                    PName = "MivimexP2"
                End If
                Dim VName As String = RendaVik.TalriRel.Utility.Utility.CoreVersion
                ' licData(9) is used directly as a condition, so it must convert to Boolean. When
                ' it is false, BBExp and BBGraced stay False and ExExp and ExGraced are published
                ' as False.
                If licData(9) Then
                    Dim Ex_licExpDate As New DateTime(licData(10).Substring(4, 4), licData(10).Substring(0, 2), licData(10).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate >= DateTime.Now.Date Then
                        BBExp = False
                    ElseIf Ex_licExpDate.AddDays(30) >= DateTime.Now.Date Then
                        BBExp = False
                        BBGraced = True
                    Else
                        BBExp = True
                    End If
                    If licData(25) = "P" Then
                        BBExp = False
                        BBGraced = False
                    End If
                End If

                ' This block applies the same date and grace test to licData(13), but it has no
                ' "P" override, so only the date decides CRMSExp and CRMSGraced.
                If licData(12) Then
                    Dim Ex_licExpDate As New DateTime(licData(13).Substring(4, 4), licData(13).Substring(0, 2), licData(13).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate >= DateTime.Now.Date Then
                        CRMSExp = False
                    ElseIf Ex_licExpDate.AddDays(30) >= DateTime.Now.Date Then
                        CRMSExp = False
                        CRMSGraced = True
                    Else
                        CRMSExp = True
                    End If
                End If
                HttpContext.Current.Application("PName") = PName
                HttpContext.Current.Application("VName") = VName
                HttpContext.Current.Application("Exp") = licExp
                ' CBool and CInt are applied to the licence strings, so a value that cannot be
                ' converted throws. The Catch below then logs the error, and any values not yet
                ' assigned stay unset.
                HttpContext.Current.Application("Demo") = CBool(licData(3))
                HttpContext.Current.Application("BCL") = CInt(licData(4))
                HttpContext.Current.Application("Graced") = PGraced

                ' ExpDate holds the parsed date itself, not a string, even when a "P" licence type
                ' has cleared the expired flags.
                HttpContext.Current.Application("ExpDate") = licExpDate

                HttpContext.Current.Application("ExEnabled") = CBool(licData(9))
                HttpContext.Current.Application("ExExp") = BBExp
                HttpContext.Current.Application("ExGraced") = BBGraced
                HttpContext.Current.Application("ExL") = CInt(licData(11))

                ' This date is parsed whether or not licData(89) is enabled, using the ToInt32
                ' extension on each part. A malformed value therefore aborts the rest of the block
                ' even when the feature is off.
                Dim formattedLicExpDate As New DateTime(licData(90).Substring(4, 4).ToInt32(), licData(90).Substring(0, 2).ToInt32(), licData(90).Substring(2, 2).ToInt32())
                Dim is_licAlert As Boolean = False
                ' Only the expired case sets the alert. An expiry within the last 30 days leaves
                ' is_licAlert False, and no separate graced flag is kept for this date.
                If formattedLicExpDate >= DateTime.Now.Date Then
                    is_licAlert = False
                ElseIf formattedLicExpDate.AddDays(30) >= DateTime.Now.Date Then
                    is_licAlert = False
                Else
                    is_licAlert = True
                End If

                HttpContext.Current.Application("ExSignEnabled") = CBool(licData(89))
                HttpContext.Current.Application("ExSignL") = CInt(licData(91))
                ' CInt of a Boolean in VB gives -1 for True and 0 for False, so ExSignExp is an
                ' integer, -1 when the alert is set, rather than a Boolean.
                HttpContext.Current.Application("ExSignExp") = CInt(is_licAlert)

                HttpContext.Current.Application("HMEnabled") = CBool(licData(12))
                HttpContext.Current.Application("HMExp") = CRMSExp
                HttpContext.Current.Application("HMGraced") = CRMSGraced
                HttpContext.Current.Application("HML") = CInt(licData(14))

                HttpContext.Current.Application("Blocked") = CBool(licData(21))
                HttpContext.Current.Application("ExImport") = CBool(licData(34))

                ' Each module entry is published as "enabled|expired|graced|extra" when enabled.
                ' For example, an enabled module whose date expired 10 days ago, with no "P"
                ' override, is stored as "True|False|True|" followed by licData(29). Booleans are
                ' joined as their "True" or "False" text.
                If licData(27) Then
                    Dim Ex_licExpDate_7 As Boolean = False
                    Dim Ex_licExpDate_8 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(28).Substring(4, 4), licData(28).Substring(0, 2), licData(28).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_7 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_7 = False
                        Ex_licExpDate_8 = True
                    Else
                        Ex_licExpDate_7 = True
                    End If
                    If licData(32) = "P" Then
                        Ex_licExpDate_7 = False
                        Ex_licExpDate_8 = False
                    End If
                    HttpContext.Current.Application("BB") = licData(27) & "|" & Ex_licExpDate_7 & "|" & Ex_licExpDate_8 & "|" & licData(29)
                Else
                    ' A disabled module is stored with only two fields, the flag text and "False",
                    ' so readers must check the first field before reading the third or fourth.
                    HttpContext.Current.Application("BB") = licData(27) & "|" & False
                End If
                If licData(35) Then
                    Dim Ex_licExpDate_14 As Boolean = False
                    Dim Ex_licExpDate_15 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(36).Substring(4, 4), licData(36).Substring(0, 2), licData(36).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_14 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_14 = False
                        Ex_licExpDate_15 = True
                    Else
                        Ex_licExpDate_14 = True
                    End If
                    If licData(40) = "P" Then
                        Ex_licExpDate_14 = False
                        Ex_licExpDate_15 = False
                    End If
                    HttpContext.Current.Application("SP") = licData(35) & "|" & Ex_licExpDate_14 & "|" & Ex_licExpDate_15 & "|" & licData(37)
                Else
                    HttpContext.Current.Application("SP") = licData(35) & "|" & False
                End If
                If licData(41) Then
                    Dim Ex_licExpDate_16 As Boolean = False
                    Dim Ex_licExpDate_17 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(42).Substring(4, 4), licData(42).Substring(0, 2), licData(42).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_16 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_16 = False
                        Ex_licExpDate_17 = True
                    Else
                        Ex_licExpDate_16 = True
                    End If
                    If licData(46) = "P" Then
                        Ex_licExpDate_16 = False
                        Ex_licExpDate_17 = False
                    End If
                    HttpContext.Current.Application("CRM") = licData(41) & "|" & Ex_licExpDate_16 & "|" & Ex_licExpDate_17 & "|" & licData(43)
                Else
                    HttpContext.Current.Application("CRM") = licData(41) & "|" & False
                End If
                If licData(47) Then
                    Dim Ex_licExpDate_18 As Boolean = False
                    Dim Ex_licExpDate_19 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(48).Substring(4, 4), licData(48).Substring(0, 2), licData(48).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_18 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_18 = False
                        Ex_licExpDate_19 = True
                    Else
                        Ex_licExpDate_18 = True
                    End If
                    If licData(52) = "P" Then
                        Ex_licExpDate_18 = False
                        Ex_licExpDate_19 = False
                    End If
                    HttpContext.Current.Application("OCS") = licData(47) & "|" & Ex_licExpDate_18 & "|" & Ex_licExpDate_19 & "|" & licData(49)
                Else
                    HttpContext.Current.Application("OCS") = licData(47) & "|" & False
                End If
                If licData(53) Then
                    Dim Ex_licExpDate_21 As Boolean = False
                    Dim Ex_licExpDate_22 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(54).Substring(4, 4), licData(54).Substring(0, 2), licData(54).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_21 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_21 = False
                        Ex_licExpDate_22 = True
                    Else
                        Ex_licExpDate_21 = True
                    End If
                    If licData(58) = "P" Then
                        Ex_licExpDate_21 = False
                        Ex_licExpDate_22 = False
                    End If
                    HttpContext.Current.Application("VPS") = licData(53) & "|" & Ex_licExpDate_21 & "|" & Ex_licExpDate_22 & "|" & licData(55)
                Else
                    HttpContext.Current.Application("VPS") = licData(53) & "|" & False
                End If

                ' The CSP, RDS and SIP entries below are all built from licData(71), (72), (73)
                ' and (76), so these three keys always hold identical strings.
                If licData(71) Then
                    Dim Ex_licExpDate_34 As Boolean = False
                    Dim Ex_licExpDate_35 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(72).Substring(4, 4), licData(72).Substring(0, 2), licData(72).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = True
                    Else
                        Ex_licExpDate_34 = True
                    End If
                    If licData(76) = "P" Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = False
                    End If
                    HttpContext.Current.Application("CSP") = licData(71) & "|" & Ex_licExpDate_34 & "|" & Ex_licExpDate_35 & "|" & licData(73)
                Else
                    HttpContext.Current.Application("CSP") = licData(71) & "|" & False
                End If

                ' The WFH entry follows the same pattern using its own indices: 77 for the flag,
                ' 78 for the date, 79 for the extra field and 82 for the "P" override.
                If licData(77) Then
                    Dim Ex_licExpDate_34 As Boolean = False
                    Dim Ex_licExpDate_35 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(78).Substring(4, 4), licData(78).Substring(0, 2), licData(78).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = True
                    Else
                        Ex_licExpDate_34 = True
                    End If
                    If licData(82) = "P" Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = False
                    End If
                    HttpContext.Current.Application("WFH") = licData(77) & "|" & Ex_licExpDate_34 & "|" & Ex_licExpDate_35 & "|" & licData(79)
                Else
                    HttpContext.Current.Application("WFH") = licData(77) & "|" & False
                End If

                If licData(71) Then
                    Dim Ex_licExpDate_34 As Boolean = False
                    Dim Ex_licExpDate_35 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(72).Substring(4, 4), licData(72).Substring(0, 2), licData(72).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = True
                    Else
                        Ex_licExpDate_34 = True
                    End If
                    If licData(76) = "P" Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = False
                    End If
                    HttpContext.Current.Application("RDS") = licData(71) & "|" & Ex_licExpDate_34 & "|" & Ex_licExpDate_35 & "|" & licData(73)
                Else
                    HttpContext.Current.Application("RDS") = licData(71) & "|" & False
                End If

                If licData(71) Then
                    Dim Ex_licExpDate_34 As Boolean = False
                    Dim Ex_licExpDate_35 As Boolean = False
                    Dim Ex_licExpDate_Date As New DateTime(licData(72).Substring(4, 4), licData(72).Substring(0, 2), licData(72).Substring(2, 2)) 'mmddyyyy

                    If Ex_licExpDate_Date >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                    ElseIf Ex_licExpDate_Date.AddDays(30) >= DateTime.Now.Date Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = True
                    Else
                        Ex_licExpDate_34 = True
                    End If
                    If licData(76) = "P" Then
                        Ex_licExpDate_34 = False
                        Ex_licExpDate_35 = False
                    End If
                    HttpContext.Current.Application("SIP") = licData(71) & "|" & Ex_licExpDate_34 & "|" & Ex_licExpDate_35 & "|" & licData(73)
                Else
                    HttpContext.Current.Application("SIP") = licData(71) & "|" & False
                End If

                ' Company branding from stage one is published only when licData(24) is true;
                ' otherwise the fixed defaults are written. This runs after the stage-one Catch,
                ' so it replaces any fallback values that Catch wrote.
                If licData(24) Then
                    HttpContext.Current.Application("TimeZone") = tZone
                    HttpContext.Current.Application("CLogo") = clogo
                    HttpContext.Current.Application("CLoginLogo") = CLoginLogo
                    ' Background and favicon are published in both branches, so the company
                    ' background image still applies even when the default branding is chosen.
                    HttpContext.Current.Application("CBackground") = cBackground
                    HttpContext.Current.Application("CFavicon") = cFavicon
                    HttpContext.Current.Application("CPBName") = cpbname
                    HttpContext.Current.Application("CPCName") = cpcname
                    HttpContext.Current.Application("CWURL") = cwurl
                    HttpContext.Current.Application("WhiteLabelURL") = cWhiteLabelURL
                    HttpContext.Current.Application("CCopyRight") = cpcopyright
                    HttpContext.Current.Application("SendCrashEmailTo") = cSendCrashEmailTo
                Else
                    HttpContext.Current.Application("TimeZone") = "Pacific Standard Time"
                    HttpContext.Current.Application("CLogo") = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
                    HttpContext.Current.Application("CLoginLogo") = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
                    HttpContext.Current.Application("CBackground") = cBackground
                    HttpContext.Current.Application("CFavicon") = cFavicon
                    HttpContext.Current.Application("CPBName") = "TalriRel"
                    HttpContext.Current.Application("CPCName") = "RendaVik, Inc."
                    HttpContext.Current.Application("CWURL") = "http://www.rendavik.com"
                    HttpContext.Current.Application("WhiteLabelURL") = "http://www.rendavik.com"
                    HttpContext.Current.Application("CCopyRight") = "&copy;&nbsp;" & DateTime.Now.Year
                    HttpContext.Current.Application("SendCrashEmailTo") = cSendCrashEmailTo
                End If
                ' PL records the same licData(24) condition that selected the branding above, so
                ' readers can tell which branding set is active.
                If licData(24) Then
                    HttpContext.Current.Application("PL") = True
                Else
                    HttpContext.Current.Application("PL") = False
                End If
                ' LT exposes the raw licence type, the same value compared with "P" at the top of
                ' this block.
                HttpContext.Current.Application("LT") = licData(2)
                HttpContext.Current.Application("OwnerId") = "0"
                HttpContext.Current.Application("Show4thLevelLoginLink") = Show4thLevelLoginLink
                HttpContext.Current.Application("SendCrashEmailTo") = cSendCrashEmailTo
            Catch ex As Exception
                ' Any parsing, index or conversion failure in this block is written to
                ' Logs\License.log under the base folder and not rethrown. Values assigned before
                ' the failure stay set and the rest are never written.
                RendaVik.TalriRel.Utility.Utility.LogEvent(RendaVik.TalriRel.Utility.Utility.GetBaseFolderPath() & "Logs\License.log", Nothing, Nothing, "Helper Work", Nothing, Nothing, ex.Message, True)
            End Try
        End If

    End Sub

End Class
