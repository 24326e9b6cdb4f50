Imports System.Security.Principal
Imports System.Web
Imports System.Web.UI
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.Utility
Imports Xunit

''' <summary>
''' A provider opening a customer's panel, logging off back to the employee, KeyCloak refresh and sign-out, the
''' sign-in cookie and session time-out, the locale cookie, the role pickers and the staff role's narrowing of the
''' access template. The login page those hand over to (~/Auth/Login.aspx) is not part of the program, so a hand-over
''' by Server.Transfer ends in the runtime's HttpException; the tests read what was done before it.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class SignInTests
    Implements IClassFixture(Of SignInFixture)

    ''' <summary>
    ''' This pipe-separated account goes into the session encrypted. It is also the user name under
    ''' which the KeyCloak tokens are stored.
    ''' </summary>
    Private Const AdminAccount As String = "Admin|admin@talrirel.example|1|127.0.0.1|1"
    Private ReadOnly _panel As SignInFixture

    Public Sub New(panel As SignInFixture)
        _panel = panel
    End Sub

    ''' <summary>A request of the signed-in administrator of company 1 (what the login page leaves in the session).</summary>
    Private Shared Function AdminRequest(Optional account As String = AdminAccount) As PanelRequest
        ' The request is bound to global_asax so the application's handlers can run for it.
        Dim request As New PanelRequest()
        request.Bind(New ASP.global_asax())
        ' The session holds company 1, employee 1 and the encrypted account. An empty Login cookie
        ' is added to the request as well.
        request.Session("CompanyId") = "1"
        request.Session("EmployeeId") = "1"
        request.Session("AuditAccount") = Encrypt(account)
        request.Context.Request.Cookies.Add(New HttpCookie("Login", ""))
        Return request
    End Function

    ''' <summary>
    ''' IDENTITY_INSERT lets the test fix the id 501 that the provider calls refer to.
    ''' </summary>
    Private Sub AddCustomer(id As Integer)
        _panel.Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, " &
                       "PassportLogin, PassportPassword) VALUES (@p0, 1, 0, N'Ada', N'Client', @p1, @p2); SET IDENTITY_INSERT HB_tblCustomers OFF",
                       id, Encrypt("ada@example.test"), Encrypt("Ada-Pass-1"))
    End Sub

    <Fact>
    Public Sub ProviderOpensACustomersPanelAndTheCookieHoldsTheCustomer()
        AddCustomer(501)
        Dim provider = AdminRequest()
        Assert.Throws(Of HttpException)(Sub() Helper.LoginToCP(New Page(), "501"))
        ' The session pairs the company and customer ids as "1|501", and EmployeeId drops to "-1"
        ' for the customer's session.
        Assert.Equal("1|501", provider.Session("REmployeeToClient"))
        Assert.Equal("-1", provider.Session("EmployeeId"))
        Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM HB_tblAuditLog WHERE Title LIKE 'Provider has been Login as Customer%' AND Data LIKE '%CustomerID=501,%'"))

        ' The login page signs the customer in with the cookie; the next session is the customer's.
        Helper.WriteAuthCookie(provider.Context.Response, Encrypt("Customer|ada@example.test|501"), "ada@example.test", "1", "501", "1", "", False, "1")
        ' Decrypting the U value checks the cookie's content rather than only its presence.
        Dim cookie = provider.Context.Response.Cookies("TalriRel")
        Assert.Equal("ada@example.test|1501|1", Decrypt(cookie("U")))
        ' This second request carries only the cookie and a Forms identity. Application_Start runs
        ' before Session_Start, and the session start must rebuild the customer's session from the
        ' cookie.
        Dim visit As New PanelRequest()
        visit.Context.Request.Cookies.Add(cookie)
        visit.Context.User = New GenericPrincipal(New GenericIdentity("ada@example.test", "Forms"), {})
        Dim application = visit.Bind(New ASP.global_asax())
        application.Application_Start(Nothing, EventArgs.Empty)
        application.Session_Start(Nothing, EventArgs.Empty)
        Assert.Equal("501", visit.Session("CustomerId"))
        Assert.Equal("-1", visit.Session("EmployeeId"))
        Assert.Equal("Ada Client", visit.Session("CustomerName"))
        Assert.Equal("/Auth/Error.aspx", visit.RedirectLocation) ' the licence gate
    End Sub

    <Fact>
    Public Sub ProviderOpensAStaffAccountAndStaysThePreviousEmployee()
        ' Employee 61 gets role 2 and encrypted credentials so the provider can open that account.
        _panel.Execute("SET IDENTITY_INSERT HB_tblEmployees ON; INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName, PassportLogin, PassportPassword) " &
                       "VALUES (61, 1, 2, N'Staff', @p0, @p1); SET IDENTITY_INSERT HB_tblEmployees OFF", Encrypt("staff@example.test"), Encrypt("Staff-Pass-1"))
        Dim provider = AdminRequest()
        Assert.Throws(Of HttpException)(Sub() Helper.LoginToCPForEmployees(New Page(), "61"))
        ' The provider's own employee id is kept in PreviousEmployee while EmployeeId drops to
        ' "-1" and DefaultEmployee to False.
        Assert.Equal("1", provider.Session("PreviousEmployee"))
        Assert.Equal("-1", provider.Session("EmployeeId"))
        Assert.Equal(False, provider.Session("DefaultEmployee"))
    End Sub

    <Fact>
    Public Sub LogOffReturnsToTheEmployeeOrEndsTheSession()
        ' The account is in its customer form with REmployeeToClient set, so LogOff tries to
        ' return to the employee.
        Dim customer = AdminRequest("Customer|ada@example.test|501")
        customer.Session("REmployeeToClient") = "1|501"
        ' Back to the employee with ReturnUrl=<panel address>RCC/Clients/…: Mono refuses a transfer whose address holds "http://".
        Assert.Equal("Invalid path.", Assert.Throws(Of ArgumentException)(Sub() Helper.LogOff()).Message)
        ' The transfer throws, yet REmployeeToClient is already cleared and the log-off audit row
        ' is written, so both happen before the hand-over.
        Assert.Null(customer.Session("REmployeeToClient"))
        Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM HB_tblAuditLog WHERE Title = N'Account is logged off.' AND Data LIKE '%Email=ada@example.test,%'"))

        ' Nobody to return to: the session's log entry ends and the session ends at the login page.
        _panel.Execute("INSERT INTO Hb_tblSessionSettings DEFAULT VALUES")
        Dim admin = AdminRequest()
        admin.Session("CustomerId") = "1"
        ' SaveSessionLog opens the admin's row. Its start and end are then moved an hour back, so
        ' the count below matches only if LogOff wrote a new end time within the last minute.
        Helper.SaveSessionLog(False, "Admin", "admin@talrirel.example")
        _panel.Execute("UPDATE Hb_tblSessionDetails SET StartDateTimeUtc = @p0, EndDateTimeUtc = @p0 WHERE Account = N'admin@talrirel.example'", Date.UtcNow.AddHours(-1))
        Helper.LogOff()
        Assert.Equal("/Auth/Login.aspx", admin.RedirectLocation)
        ' Ending the session leaves no entries in it.
        Assert.Equal(0, admin.Session.Count)
        Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM Hb_tblSessionDetails WHERE Account = N'admin@talrirel.example' AND AccountType = N'Admin' " &
                                      "AND CompanyId = 1 AND CustomerId = 1 AND IP = N'127.0.0.1' AND EndDateTimeUtc > @p0", Date.UtcNow.AddMinutes(-1)))
    End Sub

    <Fact>
    Public Sub KeyCloakRefreshKeepsTheSignInAndLogOffEndsItAtKeyCloak()
        ' This uses the password grant against the realm's token endpoint with the panel's client.
        ' The access, refresh and id tokens are stored for the admin account as a KeyCloak sign-in
        ' would leave them.
        Dim token = JObject.Parse(SignInFixture.Post(_panel.Issuer & "/protocol/openid-connect/token", New Dictionary(Of String, String) From {
            {"grant_type", "password"}, {"client_id", "talrirel"}, {"client_secret", "kc-secret"},
            {"username", SignInFixture.KeyCloakUser}, {"password", SignInFixture.KeyCloakPassword}}).Content.ReadAsStringAsync().Result)
        RendaVik.TalriRel.DBCore.KeyCloak.InsertKeyCloakAuthUser(AdminAccount, 1, token("access_token"), token("refresh_token"), Date.Now, Date.Now, token("id_token"))
        Dim admin = AdminRequest()

        Assert.True(New KeyCloak().CheckKeyCloakSessionActive())

        Helper.LogOff()
        ' LogOff redirects to the realm's logout with the stored id token, decrypted from IDT, as
        ' the hint. Following that address ends the KeyCloak session, so the check afterwards
        ' returns False.
        Dim idToken = Decrypt(_panel.Scalar("SELECT IDT FROM HB_tblKeyCloakAuthUsers WHERE UserName = @p0", AdminAccount))
        Assert.Equal(_panel.Issuer & "/protocol/openid-connect/logout?id_token_hint=" & idToken, admin.RedirectLocation)
        Using browser As New Net.Http.HttpClient()
            Assert.True(browser.GetAsync(admin.RedirectLocation).Result.IsSuccessStatusCode)
        End Using
        Assert.False(New KeyCloak().CheckKeyCloakSessionActive())
    End Sub

    <Fact>
    Public Sub SignInCookieLastsTheSessionTimeOut()
        Dim admin = AdminRequest()
        Try
            ' With an empty SessionTimeOut, the cookie lasts about a year (between 364 and 366
            ' days) and WriteAuthCookie writes "0" back to the registry.
            SetRegistryKeyInPanel("SessionTimeOut", "")
            Helper.WriteAuthCookie(admin.Context.Response, Encrypt(AdminAccount), "admin@talrirel.example", "0", "1", "1", "", False, "1")
            Assert.InRange(admin.Context.Response.Cookies("TalriRel").Expires, Date.Now.AddDays(364), Date.Now.AddDays(366))
            Assert.Equal("0", GetRegistryKeyValueFromPanel("SessionTimeOut"))

            admin.Context.Request.Cookies.Add(admin.Context.Response.Cookies("TalriRel"))
            ' A 20-minute time-out from access control shortens the request's cookie to about 20
            ' minutes and is recorded in HB_tblRegistryUpdates. The next cookie written also gets
            ' 20 minutes.
            Helper.UpdateSessionTimeoutFromAccessControl("20")
            Assert.InRange(admin.Context.Request.Cookies("TalriRel").Expires, Date.Now.AddMinutes(19), Date.Now.AddMinutes(21))
            Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM HB_tblRegistryUpdates WHERE RegistryKey LIKE '%SessionTimeOut' AND Value = N'20'"))
            Helper.WriteAuthCookie(admin.Context.Response, Encrypt(AdminAccount), "admin@talrirel.example", "0", "1", "1", "", False, "1")
            Assert.InRange(admin.Context.Response.Cookies("TalriRel").Expires, Date.Now.AddMinutes(19), Date.Now.AddMinutes(21))
        Finally
            ' The registry and the application value are reset to "0" so other tests in the shared
            ' collection do not inherit the 20 minutes.
            SetRegistryKeyInPanel("SessionTimeOut", "0")
            HttpContext.Current.Application("SessionTimeOut") = "0"
        End Try
    End Sub

    <Fact>
    Public Sub LocaleCookieGivesTheCulturesNumberFormat()
        Dim first = AdminRequest()
        ' The second request reads only the first one's locale cookie. The separator fields in the
        ' expected string follow de-de's number format: comma for decimals, dot for groups.
        Helper.WriteTalriRelLocaleCookie(first.Context.Response, "de-de", "fr-fr")
        Dim second = AdminRequest()
        second.Context.Request.Cookies.Add(first.Context.Response.Cookies("TalriRel_Locale"))
        Assert.Equal("3|de-de|fr-fr|,|.|0.000,00", Helper.GetLocaleStringFromCookie())
        second.Session("Locale") = Helper.GetLocaleStringFromCookie()
        ' The date pattern follows de-de. The LocaleDateInfo cookie holds the same JSON in base64,
        ' decoded here with code page 28591 (ISO-8859-1).
        Dim dateInfo = Helper.UpdateLocaleDateInfoInCookie()
        Assert.Equal("dd.MM.yyyy", JObject.Parse(dateInfo)("pattern").ToString())
        Assert.Equal(dateInfo, Text.Encoding.GetEncoding(28591).GetString(Convert.FromBase64String(second.Context.Response.Cookies("LocaleDateInfo").Value)))
    End Sub

    <Fact>
    Public Sub RolePickersAndSuperAdminFollowTheCompanysRoles()
        _panel.Execute("SET IDENTITY_INSERT HB_tblEmployees ON; INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName) VALUES (62, 1, 2, N'Reader'); SET IDENTITY_INSERT HB_tblEmployees OFF")
        AdminRequest()
        ' With True, the picker lists "-1" before the company's roles 2 and 1. Without it, the
        ' initial value is "2", and the multi-select holds two entries.
        Dim picker = JObject.Parse(Helper.GetLoginCompanyRolesForDDL(True))
        Assert.Equal({"-1", "2", "1"}, picker("items").Select(Function(i) i("value").ToString()))
        Assert.Equal("2", JObject.Parse(Helper.GetLoginCompanyRolesForDDL(False))("initialValue").ToString())
        Assert.Equal(2, CType(Helper.GetLoginCompanyRolesForMultiSelect(False), List(Of Object)).Count)
        Assert.True(Helper.IsLoggedInAsSuperAdminRole)

        ' Switching the session to employee 62 (role 2) shows that IsLoggedInAsSuperAdminRole
        ' follows the current employee's role.
        AdminRequest().Session("EmployeeId") = "62"
        Assert.False(Helper.IsLoggedInAsSuperAdminRole)
    End Sub

    <Fact>
    Public Sub StaffRoleNarrowsTheAccessTemplate()
        ' Employee 63 gets role 3, whose role row belongs to company 2 and is granted permission
        ' 73 only. With that employee, the template shows audit logs but does not allow adding
        ' domains.
        _panel.Execute("SET IDENTITY_INSERT HB_tblEmployees ON; INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName) VALUES (63, 1, 3, N'Auditor'); SET IDENTITY_INSERT HB_tblEmployees OFF")
        _panel.Execute("SET IDENTITY_INSERT HB_tblRoles ON; INSERT INTO HB_tblRoles (RoleId, CompanyId, RoleName) VALUES (3, 2, N'Auditors'); SET IDENTITY_INSERT HB_tblRoles OFF")
        _panel.Execute("INSERT INTO HB_tblRolePermissions (RoleId, PermissionId) VALUES (3, 73)")
        AdminRequest().Session("EmployeeId") = "63"
        Dim templates = Helper.CustomerAccessTemplates
        Assert.True(templates.ShowAuditLogs)
        Assert.False(templates.DomainAddAllowed)

        ' A fresh admin request puts the session back on employee 1.
        AdminRequest()
        Assert.True(Helper.CustomerAccessTemplates.DomainAddAllowed) ' a super admin keeps the template's powers
    End Sub

End Class
