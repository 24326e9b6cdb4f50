Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports DBCore = RendaVik.TalriRel.DBCore
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.IO
Imports System.Linq
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Optimization
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Linq

Namespace ASP
''' <summary>
''' Handles application and session lifecycle events for the web app: startup registers bundles and
''' prepares application data and themes, and each request is screened for disallowed URLs.
''' Session_Start does most of the work in a fixed order: a database probe and version check,
''' restoring saved session values, rebuilding identity from the encrypted application cookie or
''' resolving the company from the host name, loading cached data, choosing a theme, and redirecting
''' to the error or login page. Any step that stores Session("Ex") sends the user to the error page
''' before later steps can depend on missing data.
''' </summary>
Public Class global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' Code that runs on application startup

        WebControl.DisabledCssClass = Nothing
        ' Bundles are registered before the Helper calls so that pages served after startup can
        ' resolve them.
        BundleConfig.RegisterBundles(BundleTable.Bundles)

        ' WorkApplication runs before CreateCustomThemes; Session_Start calls WorkApplication
        ' again when the "LU" registry flag is set.
        Dim mHelper As New Helper
        mHelper.WorkApplication()
        mHelper.CreateCustomThemes()

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Code that runs on application shutdown

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Code that runs when an unhandled error occurs
        Dim ex As Exception = Server.GetLastError().GetBaseException()
        ' Application state is shared by all users, so this slot holds only the most recent
        ' unhandled error, reduced to its innermost exception.
        Application("Ex") = ex
    End Sub

    Sub Application_BeginRequest(sender As Object, e As EventArgs)
        ' The URL is lower-cased once so every Contains test below ignores case.
        Dim url As String = Request.Url.AbsoluteUri.ToLower
        ' A request under a "/cache/" path that names a server-side extension is sent to the stop
        ' page. For example, ".../cache/x.aspx" matches, but ".../cache/x.png" does not.
        If url.Contains("/cache/") AndAlso (url.Contains(".aspx") Or url.Contains(".asmx") Or url.Contains(".ashx") Or url.Contains(".asax") Or url.Contains(".ascx") Or url.Contains(".axd") Or url.Contains(".svc")) Then
            Response.Redirect("~/Auth/Stop.aspx")
        End If
        ' Angle brackets are caught both raw and percent-encoded ("%3c" or "%3e"), since the URL
        ' is matched after lower-casing.
        If (url.Contains("<") Or url.Contains(">") Or url.Contains("%3c") Or url.Contains("%3e")) Then
            Response.Redirect("~/Auth/Stop.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Each step below can overwrite session keys set by an earlier step, so the order decides the
    ''' final value. For example, Locale is set at several points and ends up with the
    ''' cookie-derived value.
    ''' </summary>
    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Code that runs when a new session is started

        Session("CartId") = Guid.NewGuid.ToString()
        ' Both role flags are cleared explicitly so that pages testing them for Nothing see a
        ' fresh state.
        Session("LoggedInAsSuperAdminRole") = Nothing
        Session("IsSubReseller") = Nothing

        ' Set Logo here
        Session("CLogo") = Utility.GetBaseURLForAppStart() & "App_Themes/Default/Images/icons/logo.png"
        ' Set Brand Name here
        Session("CPBName") = "TalriRel"
        ' Set Company Name here
        Session("CPCName") = "RendaVik, Inc."
        ' Set website here
        Session("CWURL") = "http://www.rendavik.example"
        ' Set copy right here
        Session("CCopyRight") = "&copy;&nbsp;" & DateTime.Now.Year

        ' Opening and closing a connection only checks that the database is reachable. On failure
        ' the session is marked with error code E110000, and the error page is shown further down.
        Dim cn As SqlClient.SqlConnection
        Try
            cn = DBCore.General.GetConnection()
            cn.Open()
            cn.Close()
        Catch ex As Exception
            Session("Ex") = New Exception("Can not connect to db server. Details: " & ex.Message)
            Session("ErrorCode") = "E110000"
            Session("StackTrace") = Session("Ex")
        Finally
            If (Not cn Is Nothing) Then
                cn.Close()
            End If
        End Try

        Try
            ' Session values saved earlier under this SessionID are restored. The decrypted data
            ' is split on "√" into entries, and each entry is split into a key (part 0) and a
            ' value (part 1). If no row exists, Rows(0) throws, and the empty Catch skips the
            ' restore.
            Dim dt As DataTable = DBCore.LoadBalancer.GetTempData(DBCore.Constants.TempDataType.Session, Session.SessionID)
            Dim sData As String = Utility.Decrypt(dt.Rows(0)("Data"))
            Dim allSessions() As String = sData.Split("√"c)
            For iSess As Integer = 0 To allSessions.Length - 1
                Dim oneSession() As String = allSessions(iSess).Replace("뿯ν", "Ω").Split("Ω"c)
                Session(oneSession(0)) = oneSession(1)
            Next
        Catch ex As Exception

        End Try

        ' Both keys start from the application-wide locale; the customer branch and the cookie
        ' lookup below may replace Locale later.
        Session("Locale") = Application("Locale")
        Session("DefaultLocale") = Application("Locale")

        ' The build string has its dots removed before comparison, so a build of "3.2.1" must
        ' match a database version of "321". A mismatch records error E110001.
        If DBCore.Subscriptions.GetDBVersion <> Utility.CoreBuild.Replace(".", "") Then
            Session("Ex") = New Exception("TalriRel version '" & Utility.CoreVersion.Replace("v ", "").Replace(".", "") & "' and DBVersion '" & DBCore.Subscriptions.GetDBVersion & "' mismatched, please contact support.")
            Session("ErrorCode") = "E110001"
        End If

        Dim IsUserRecognized As Boolean = False
        Dim IsAuthenticated As Boolean = False
        ' Response.Redirect ends the response by default, so nothing after this runs for a session
        ' that already holds an error.
        If Session("Ex") IsNot Nothing Then
            Response.Redirect("~/Auth/Error.aspx")
            Exit Sub
        End If

        ' Company 1 is the starting value until the cookie or the host-name lookup supplies
        ' another.
        Session("CompanyId") = "1"
        ' Without the application cookie, or with an empty, unknown or unreadable CartId, a new
        ' cart GUID is issued. A cookie cart is reused only if the database confirms it exists.
        If Request.Cookies("TalriRel") IsNot Nothing Then
            Dim cookie As HttpCookie = Request.Cookies("TalriRel")
            Try
                Session("AuditAccount") = cookie("AuditAccount")
            Catch ex As Exception
                Session("AuditAccount") = Nothing
            End Try
            Try
                If cookie("CartId").ToString.Length <> 0 Then
                    If DBCore.LoadBalancer.DoesCartExists(cookie("CartId")) Then
                        Session("CartId") = cookie("CartId")
                    Else
                        Session("CartId") = Guid.NewGuid.ToString()
                    End If
                Else
                    Session("CartId") = Guid.NewGuid.ToString()
                End If
            Catch ex As Exception
                Session("CartId") = Guid.NewGuid.ToString()
            End Try
        Else
            Session("CartId") = Guid.NewGuid.ToString()
        End If


        ' A configured timeout of "0" keeps the default session timeout; any other value replaces
        ' it in minutes.
        If HttpContext.Current.Application("SessionTimeOut") <> "0" Then
            HttpContext.Current.Session.Timeout = HttpContext.Current.Application("SessionTimeOut")
        End If

        ' A payment-gateway POST back to checkout.aspx with callback_gw=epg is converted into a
        ' GET. The body has its quotes removed and the text after the first "=" is appended as
        ' tid, so a body of tid="abc" adds "&tid=abc". The session is abandoned, and an
        ' EPGStoreAuth cookie marks the next request as authenticated.
        If Request.Url.ToString.ToLower.Contains("checkout.aspx") And Request.HttpMethod.ToLower = "post" Then
            If Not Request.QueryString("callback_gw") Is Nothing AndAlso Request.QueryString("callback_gw") = "epg" Then
                Dim body As String = ""
                Using stream As StreamReader = New StreamReader(Context.Request.InputStream)
                    ' The input stream may already have been read, so it is rewound before
                    ' ReadToEnd.
                    Context.Request.InputStream.Position = 0
                    body = stream.ReadToEnd()
                End Using
                Session.Abandon()
                Response.Cookies.Add(New HttpCookie("EPGStoreAuth", True))
                Response.Redirect(Request.Url.ToString & "&tid=" & body.Replace("""", "").Trim().Split("=")(1))
                Response.End()
                Exit Sub
            End If
        End If

        ' The EPGStoreAuth cookie is honoured once: it is expired right away (its date is set to
        ' the previous day), and bEPGAuth then copies the user's name, email and customer id into
        ' the session.
        If Request.IsAuthenticated OrElse (Request.Cookies("EPGStoreAuth") IsNot Nothing) Then
            Dim bEPGAuth As Boolean = False
            If (Request.Cookies("EPGStoreAuth") IsNot Nothing) Then
                bEPGAuth = True
                Response.Cookies.Add(New HttpCookie("EPGStoreAuth") With {.Expires = DateTime.Now.AddDays(-1)})
            End If
            IsAuthenticated = True
            Try
                If Request.Cookies("TalriRel") IsNot Nothing Then
                    ' The "U" value decrypts to "name|prefixedId|companyId". A leading "0" on the
                    ' id marks an employee, and anything else marks a customer. For example,
                    ' "name|042|7" gives employee 42 in company 7.
                    Dim decdata As String = Utility.Decrypt(Request.Cookies("TalriRel").Values("U"))
                    Dim allVals() As String = decdata.Split("|")
                    Dim sId As String = allVals(1)
                    If sId.Substring(0, 1) = "0" Then
                        Session("CompanyId") = allVals(2)
                        Session("CustomerId") = SystemSettings.GetCompanyAdminCustomerId(Session("CompanyId"))
                        Session("EmpName") = allVals(0)
                        Dim dr As SqlClient.SqlDataReader = Nothing
                        Try
                            ' The database name replaces the name from the cookie; if the lookup
                            ' fails, the cookie name stays.
                            dr = DBCore.SystemSettings.GetEmployeeById(sId.Remove(0, 1))
                            dr.Read()
                            Session("EmpName") = dr("FirstName") & " " & dr("LastName")
                            dr.Close()
                        Catch ex As Exception

                        Finally
                            If dr IsNot Nothing Then dr.Close()
                        End Try
                        Session("CustomerName") = ""
                        Session("EmployeeId") = sId.Remove(0, 1)
                        Session("ReadOnlyRole") = DBCore.SystemSettings.IsReadOnlyRole(Session("EmployeeId"))
                    Else
                        Dim sLocal As String = ""
                        Dim sLanguage As String = ""
                        Session("CustomerName") = allVals(0)
                        Dim dr As SqlClient.SqlDataReader = Nothing
                        Try
                            ' The customer record supplies the locale and language ids, and those
                            ' are looked up in turn. Any failure along this chain sets Locale to
                            ' Nothing instead of leaving a partial value.
                            dr = DBCore.Clients.GetCustomerByCustomerId(sId.Remove(0, 1))
                            dr.Read()
                            sLocal = dr("LocaleId")
                            sLanguage = dr("LanguageId")
                            Session("CustomerName") = dr("FirstName") & " " & dr("LastName")
                            If (bEPGAuth) Then
                                Session("UserName") = Session("CustomerName")
                                Session("Email") = dr("PrimaryEmail")
                                Session("CustomerId2") = dr("CustomerId")
                            End If
                            dr.Close()
                            dr = DBCore.SystemSettings.GetLanguage(sLanguage)
                            dr.Read()
                            sLanguage = dr("Code")
                            dr.Close()
                            dr = DBCore.SystemSettings.GetLocale(sLocal)
                            dr.Read()
                            ' Locale is stored as six pipe-separated fields: locale id, culture,
                            ' language code, decimal separator, group separator and format string.
                            Session("Locale") = sLocal & "|" & dr("Culture") & "|" & sLanguage & "|" & dr("Separater") & "|" & dr("GroupSeparater") & "|" & dr("FormatString")
                            dr.Close()
                        Catch ex As Exception
                            Session("Locale") = Nothing
                        Finally
                            If dr IsNot Nothing Then dr.Close()
                        End Try
                        dr = Nothing
                        Session("CustomerId") = sId.Remove(0, 1)
                        Session("CompanyId") = allVals(2)
                        Session("EmpName") = ""
                        ' An EmployeeId of "-1" marks a customer session; the theme logic below
                        ' checks for it.
                        Session("EmployeeId") = "-1"
                    End If
                    Try
                        ' An empty CartId in the cookie keeps whatever cart the session already
                        ' has; a cart that no longer exists gets a new GUID.
                        If Request.Cookies("TalriRel").Values("CartId").ToString.Length <> 0 Then
                            If DBCore.LoadBalancer.DoesCartExists(Request.Cookies("TalriRel").Values("CartId")) Then
                                Session("CartId") = Request.Cookies("TalriRel").Values("CartId")
                            Else
                                Session("CartId") = Guid.NewGuid.ToString()
                            End If
                        End If
                    Catch ex As Exception
                        Session("CartId") = Guid.NewGuid.ToString()
                    End Try

                    If Request.Cookies("TalriRel").Values("IsContactOfCustomer") IsNot Nothing Then
                        Session("IsContactOfCustomer") = Request.Cookies("TalriRel").Values("IsContactOfCustomer")
                        ' For a contact login, the AuditAccount cookie decrypts to fields where
                        ' [1] is an email and [2] a customer id. The contact list of that customer
                        ' is searched for the email, compared case-insensitively against each
                        ' decrypted PrimaryEmail.
                        If Session("IsContactOfCustomer") = "1" And Request.Cookies("TalriRel").Values("AuditAccount") IsNot Nothing Then
                            Dim sDeccookie As String = Utility.Decrypt(Request.Cookies("TalriRel").Values("AuditAccount"))
                            Dim sAllVals() As String = sDeccookie.Split("|")
                            Dim sEmail As String = sAllVals(1)
                            Dim isFound As Boolean = False
                            Try
                                Dim dr As SqlClient.SqlDataReader = DBCore.Clients.GetClientContacts(sAllVals(2))
                                While dr.Read
                                    If Utility.Decrypt(dr("PrimaryEmail").ToString).ToLower = sEmail.ToLower Then
                                        isFound = True
                                        Session("CustomerName") = dr("FirstName") & " " & dr("LastName")
                                        Session("IsContactOfCustomer") = dr("ContactId")
                                        If (bEPGAuth) Then
                                            Session("UserName") = Session("CustomerName")
                                            Session("Email") = sEmail
                                            Session("CustomerId2") = sAllVals(2)
                                        End If
                                        Exit While
                                    End If
                                End While
                                dr.Close()
                            Catch ex As Exception

                            End Try
                            ' If no contact matches, Exit Try skips the line that sets
                            ' IsUserRecognized to True, so the user is signed out below.
                            If Not isFound Then
                                Session("IsContactOfCustomer") = "0"
                                IsUserRecognized = False
                                Exit Try
                            End If
                        End If
                    Else
                        Session("IsContactOfCustomer") = "0"
                    End If

                    IsUserRecognized = True
                Else
                    IsUserRecognized = False
                End If
            Catch ex As Exception
                IsUserRecognized = False
            End Try

            ' Any failure to rebuild the identity from the cookie, including a missing cookie,
            ' signs the user out. Module info is loaded only for recognized users.
            If Not IsUserRecognized Then
                FormsAuthentication.SignOut()
            Else
                Helper.LoadModulesInfo()
            End If

        Else
            Dim sArray() As String = Request.Url.AbsoluteUri.ToString.Split("/")
            Dim sVal As String = "//" & sArray(2) & "/"
            Try
                Session("CompanyId") = DBCore.SystemSettings.GetCompanyByURL(sVal)
            Catch ex As Exception
                Session("CompanyId") = "1"
            End Try
        End If

        Try
            Dim mHelper As New Helper
            ' While Application("PName") is unset, a "LU" registry value of "1" is reset to "0"
            ' and leads to WorkApplication plus WorkCache; otherwise Work runs. Once PName is set,
            ' only WorkCache runs.
            If Application("PName") Is Nothing Then
                Dim sLuak As String = "0"
                Try
                    sLuak = Utility.GetRegistryKeyValueFromPanel("LU")
                    If sLuak = "1" Then
                        Utility.SetRegistryKeyInPanel("LU", "0")
                    End If
                Catch ex As Exception

                End Try

                If sLuak = "1" Then
                    mHelper.WorkApplication()
                    mHelper.WorkCache()
                Else
                    mHelper.Work()
                End If
            Else
                mHelper.WorkCache()
            End If
        Catch ex As Exception
            Session("Ex") = ex
        End Try

        ' This replaces every Locale value set above with the one derived from the cookie.
        Session("Locale") = Helper.GetLocaleStringFromCookie()
        Session("MachTheme") = Nothing
        If Request.Cookies("MachTheme") IsNot Nothing Then
            Try
                Dim cookie As HttpCookie = Request.Cookies("MachTheme")
                Session("MachTheme") = cookie("MachTheme")
            Catch ex As Exception

            End Try
        Else
            Dim xcookie As HttpCookie = New HttpCookie("MachTheme")
            If (Session("MachTheme") IsNot Nothing) Then
                xcookie("MachTheme") = Session("MachTheme")
            Else

                Dim ds As New DataSet
                ds = DBCore.SystemSettings.LoadThemes(ds)
                If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                    ' If several rows are flagged as the default theme, the last one wins.
                    For Each row As DataRow In ds.Tables(0).Rows
                        If Convert.ToBoolean(row("IsDefaultTheme")) Then
                            Session("MachTheme") = row("ThemeId")
                        End If
                    Next
                End If
                ' Customer sessions use their client theme when the lookup succeeds, and keep the
                ' default theme otherwise.
                If Session("EmployeeId") IsNot Nothing AndAlso Session("EmployeeId") = "-1" Then
                    Try
                        Session("MachTheme") = DBCore.SystemSettings.GetClientTheme(Session("CustomerId"))
                    Catch ex As Exception

                    End Try
                End If
                xcookie("MachTheme") = Session("MachTheme")
            End If
            ' The theme cookie lasts twelve months and is written only when the session has no
            ' error, so an error page never saves a theme.
            xcookie.Expires = DateTime.Now.AddMonths(12)
            If Session("Ex") Is Nothing Then
                Response.Cookies.Add(xcookie)
            End If
        End If

        ' Errors from the Helper work or from earlier steps redirect here. Only sessions without
        ' an error go on to ensure the chosen theme is available.
        If Session("Ex") IsNot Nothing Then
            Response.Redirect("~/Auth/Error.aspx")
            Exit Sub
        Else
            Helper.MakeSureThemeIsAvailable(Nothing)
        End If

        ' Authenticated but unrecognized users go to the login page unless the URL is under /auth/
        ' or matches one of the listed exempt pages and services. Unauthenticated users are
        ' handled the same way, except that /store/ pages are also exempt.
        If IsAuthenticated And Not IsUserRecognized And Not Request.Url.ToString.ToLower.Contains("/auth/") And Not (Request.Url.ToString.ToLower.Contains(".asmx") Or Request.Url.ToString.ToLower.Contains("initpage=1") Or Request.Url.ToString.ToLower.Contains(".svc") Or Request.Url.ToString.ToLower.Contains("client/confirmemail.aspx") Or Request.Url.ToString.ToLower.Contains("rcc/network/servicedirector/sq/result.aspx") Or Request.Url.ToString.ToLower.Contains("pcc/system/1strun.aspx") Or Request.Url.ToString.ToLower.Contains("/o365callback.aspx") Or Request.Url.ToString.ToLower.Contains("/autoinit.aspx")) Then
            FormsAuthentication.RedirectToLoginPage()
            Response.End()
        ElseIf Not IsAuthenticated And Not Request.Url.ToString.ToLower.Contains("/store/") And Not Request.Url.ToString.ToLower.Contains("/auth/") And Not (Request.Url.ToString.ToLower.Contains(".asmx") Or Request.Url.ToString.ToLower.Contains("initpage=1") Or Request.Url.ToString.ToLower.Contains(".svc") Or Request.Url.ToString.ToLower.Contains("client/confirmemail.aspx") Or Request.Url.ToString.ToLower.Contains("rcc/network/servicedirector/sq/result.aspx") Or Request.Url.ToString.ToLower.Contains("pcc/system/1strun.aspx") Or Request.Url.ToString.ToLower.Contains("/o365callback.aspx") Or Request.Url.ToString.ToLower.Contains("/autoinit.aspx")) Then
            FormsAuthentication.RedirectToLoginPage()
            Response.End()
        End If

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Code that runs when a session ends. 
        ' Note: The Session_End event is raised only when the sessionstate mode
        ' is set to InProc in the Web.config file. If session mode is set to StateServer 
        ' or SQLServer, the event is not raised.
        Try

            ' Any exception while signing out is caught and ends the handler without rethrowing.
            If Request IsNot Nothing Then
                If Request.IsAuthenticated Then
                    FormsAuthentication.SignOut()
                    FormsAuthentication.RedirectToLoginPage()
                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' The current context's profile is exposed as a DefaultProfile; the cast throws if the profile
    ''' is of another type.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
End Class
End Namespace
