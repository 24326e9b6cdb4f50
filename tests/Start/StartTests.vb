Imports System.Web
Imports Xunit

''' <summary>
''' Application start and the request guard, session start, the licence
''' gate and module flags, the password policy and the company's locale.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class StartTests
    Implements IClassFixture(Of PanelFixture)

    ''' <summary>
    ''' The fixture is shared by the class and its collection, so any test that changes a row
    ''' restores it in Finally.
    ''' </summary>
    Private ReadOnly _panel As PanelFixture

    Public Sub New(panel As PanelFixture)
        _panel = panel
    End Sub

    ''' <summary>A licence as DBCore.LicenseV2 stores it: 92 fields, expiry (index 5) in MMddyyyy.</summary>
    Private Shared Function LicenceFields(expiry As Date, blocked As Boolean) As String
        ' All 92 fields start as "0"; index 21 takes Boolean.ToString ("True" or "False"), and 5
        ' and 90 both hold the expiry as month, day and four-digit year without separators, joined
        ' by 91 pipes.
        Dim fields = Enumerable.Repeat("0", 92).ToArray()
        fields(2) = "T"
        fields(5) = expiry.ToString("MMddyyyy")
        fields(90) = expiry.ToString("MMddyyyy")
        fields(21) = blocked.ToString()
        Return String.Join("|", fields)
    End Function

    ''' <summary>
    ''' Application start runs before session start, as on a first visit; callers read the returned
    ''' request's session and redirect.
    ''' </summary>
    Private Function StartSession() As PanelRequest
        Dim request As New PanelRequest()
        Dim application = request.Bind(New ASP.global_asax())
        application.Application_Start(Nothing, EventArgs.Empty)
        application.Session_Start(Nothing, EventArgs.Empty)
        Return request
    End Function

    <Fact>
    Public Sub RequestGuardStopsMarkupInTheAddress()
        ' Markup in the query must redirect to the stop page, while a plain value of the same
        ' parameter leaves RedirectLocation Nothing.
        Dim request As New PanelRequest("Default.aspx", "q=<script>")
        request.Bind(New ASP.global_asax()).Application_BeginRequest(Nothing, EventArgs.Empty)
        Assert.Equal("/Auth/Stop.aspx", request.RedirectLocation)

        Dim plain As New PanelRequest("Default.aspx", "q=plain")
        plain.Bind(New ASP.global_asax()).Application_BeginRequest(Nothing, EventArgs.Empty)
        Assert.Null(plain.RedirectLocation)
    End Sub

    <Theory>
    <InlineData("0")>
    <InlineData("1")>
    Public Sub SessionWithoutLicenceEndsOnTheErrorPage(panelValueLU As String)
        ' Either LU value is expected to end alike: the "FRun" exception, the error page, and
        ' CompanyId "1" already in the session.
        RendaVik.TalriRel.Utility.Utility.SetRegistryKeyInPanel("LU", panelValueLU)
        Dim request = StartSession()
        Assert.Equal("FRun", CType(request.Session("Ex"), Exception).Message)
        Assert.Equal("/Auth/Error.aspx", request.RedirectLocation)
        Assert.Equal("1", request.Session("CompanyId"))
    End Sub

    <Fact>
    Public Sub SessionWithAnotherDatabaseVersionSetsE110001()
        ' An extra version row '100' should count as a mismatch and be quoted in the message;
        ' Finally deletes just that row.
        _panel.Execute("INSERT INTO HB_tblDBVersion (DBVersion) VALUES (N'100')")
        Try
            Dim request = StartSession()
            Assert.Equal("E110001", request.Session("ErrorCode"))
            Assert.Contains("'100'", CType(request.Session("Ex"), Exception).Message)
            Assert.Equal("/Auth/Error.aspx", request.RedirectLocation)
        Finally
            _panel.Execute("DELETE FROM HB_tblDBVersion WHERE DBVersion = N'100'")
        End Try
    End Sub

    <Theory>
    <InlineData(-60, False, "Exp")>
    <InlineData(60, True, "Bkd")>
    Public Sub LicenceGateStopsAnExpiredOrBlockedLicence(expiryDays As Integer, blocked As Boolean, message As String)
        ' With -60 days the licence is expired but not blocked ("Exp"); with +60 days it is
        ' current but blocked ("Bkd"). Assert.Throws wants exactly Exception, not a subclass.
        _panel.Execute("INSERT INTO HB_tblLicenses (LicenseKey, LicenseData) VALUES (N'test', @p0)", LicenceFields(Date.Today.AddDays(expiryDays), blocked))
        Try
            Dim request As New PanelRequest()
            request.Session("CompanyId") = "1"
            Assert.Equal(message, Assert.Throws(Of Exception)(Sub() Call New Helper().Work()).Message)
        Finally
            _panel.Execute("DELETE FROM HB_tblLicenses")
        End Try
    End Sub

    <Fact>
    Public Sub ModuleFlagsComeFromTheModulesAndSettingsRows()
        ' The expected flags have zeros in places two, three and seven, for the two disabled
        ' modules and web hosting, in the order the comment below lists.
        _panel.Execute("UPDATE HB_tblModules SET IsEnable = 0 WHERE ModuleId IN (1, 3)")
        _panel.Execute("UPDATE HB_tblCompanySettings SET WebHostingEnabled = 0 WHERE CompanyId = 1")
        Try
            Dim request As New PanelRequest()
            request.Session("CompanyId") = "1"
            Helper.LoadModulesInfo()
            ' Exchange, server hosting, SharePoint, VPS, Lync, Office 365, web hosting, RDS, work folders, their plan, SIP, voice
            Assert.Equal("100111011111", request.Session("MdlInfo"))
        Finally
            ' Re-enables every module, not only 1 and 3.
            _panel.Execute("UPDATE HB_tblModules SET IsEnable = 1")
            _panel.Execute("UPDATE HB_tblCompanySettings SET WebHostingEnabled = 1 WHERE CompanyId = 1")
        End Try
    End Sub

    <Fact>
    Public Sub PasswordLengthFollowsTheCompanyPolicyElseTwelve()
        Dim request As New PanelRequest()
        request.Session("CompanyId") = "1"
        Try
            ' The fifth policy field, 8, sets the minimum; an empty policy falls back to 12, which
            ' Finally writes back.
            _panel.Execute("UPDATE HB_tblCompanySettings SET PasswordPolicy = N'True|True|True|True|8' WHERE CompanyId = 1")
            Assert.Equal(8, Helper.GetMinimumPasswordLength())
            _panel.Execute("UPDATE HB_tblCompanySettings SET PasswordPolicy = N'' WHERE CompanyId = 1")
            Assert.Equal(12, Helper.GetMinimumPasswordLength())
        Finally
            _panel.Execute("UPDATE HB_tblCompanySettings SET PasswordPolicy = N'True|True|True|True|12' WHERE CompanyId = 1")
        End Try
    End Sub

    <Fact>
    Public Sub ACompanyWithoutItsRowGetsTheDefaultBranding()
        Dim request As New PanelRequest()
        ' Company 999 has no rows: both calls below throw, yet each is expected to leave the
        ' default time zone in the session first.
        request.Session("CompanyId") = "999"
        Assert.ThrowsAny(Of Exception)(Sub() Call New Helper().WorkCache())
        Assert.Equal("Pacific Standard Time", request.Session("TimeZone"))
        ' Cleared so the next check proves Personalize sets the zone itself rather than keeping
        ' the value WorkCache left.
        request.Session("TimeZone") = Nothing
        Assert.ThrowsAny(Of Exception)(Sub() Helper.Personalize())
        Assert.Equal("Pacific Standard Time", request.Session("TimeZone"))
        Assert.Equal("TalriRel", request.Session("CPBName"))
    End Sub

    <Fact>
    Public Sub NumbersFormatInTheCompanyLocale()
        _panel.Execute("UPDATE HB_tblCompanies SET LocaleId = 3 WHERE CompanyId = 1")
        Try
            Dim request As New PanelRequest()
            request.Session("CompanyId") = "1"
            Assert.Throws(Of Exception)(Sub() Call New Helper().Work())
            ' Work still throws, yet with LocaleId 3 the number 1234.5 must get a dot between
            ' thousands and a comma before two decimals.
            Assert.Equal("1.234,50", Helper.GetCurrentCultureNumberString(1234.5))
        Finally
            _panel.Execute("UPDATE HB_tblCompanies SET LocaleId = 1 WHERE CompanyId = 1")
        End Try
    End Sub
End Class
