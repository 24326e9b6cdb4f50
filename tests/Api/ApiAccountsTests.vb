Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.DBCore
Imports Xunit

''' <summary>
''' The API's sign-in and account methods through TalriRelService as the panel calls them: a request with a
''' session and the caller's MPHeader, behind the licence gate.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ApiAccountsTests
    Implements IClassFixture(Of ApiFixture)

    ''' <summary>
    ''' The fixture seeds company 1's API user, and every test in this class shares it. Rows added
    ''' by one test stay visible to later tests.
    ''' </summary>
    Private ReadOnly _db As ApiFixture

    Public Sub New(db As ApiFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' The password is always "Pw-" plus the login. Later sign-ins rebuild it the same way rather
    ''' than storing it.
    ''' </summary>
    Private Shared Function NewCustomer(login As String, first As String) As Customer
        Return New Customer With {.FirstName = first, .LastName = "Tester", .PassportLogin = login, .PassportPassword = "Pw-" & login,
                                  .Country = New CountryInfo With {.CountryISOCode = "NL"}}
    End Function

    ''' <summary>An API user of a company, from the given addresses (empty: any).</summary>
    Private Sub AddApiUser(companyId As Integer, login As String, Optional allowedIPs As String = "")
        ' Logins are stored with SystemSettings.EncryptLogin and passwords with Utility.Encrypt,
        ' matching how the fixture seeds its own user. The password follows the same "Pw-" plus
        ' login rule as customers.
        _db.Execute("INSERT INTO HB_tblEmployees (CompanyId, RoleId, FirstName, LastName, PassportLogin, PassportPassword, IsAPIUser, APIAllowedIPs) " &
                    "VALUES (@p0, 0, N'API', N'User', @p1, @p2, 1, @p3)",
                    companyId, SystemSettings.EncryptLogin(login), RendaVik.TalriRel.Utility.Utility.Encrypt("Pw-" & login), allowedIPs)
    End Sub

    <Fact>
    Public Sub AuthenticateIssuesATokenAndRefusesAWrongPassword()
        Dim ok = _db.Service().Authenticate()
        Assert.True(ok.ResponseStatus)
        Assert.True(Guid.TryParse(ok.ResponseMessage, Nothing))

        ' A wrong password is reported in two ways. Authenticate returns a failed response with
        ' the APIAuthenticate code, while a data method such as GetAllCustomers throws
        ' AuthenticationException instead.
        Dim refused = _db.Service(password:="wrong").Authenticate()
        Assert.False(refused.ResponseStatus)
        Assert.Equal(ResponseCodes.APIAuthenticate, refused.ResponseCode)
        Dim thrown = Assert.Throws(Of RendaVik.TalriRel.BusinessObjects.Hosting.AuthenticationException)(Function() _db.Service(password:="wrong").GetAllCustomers())
        Assert.StartsWith("InvalidAPICredentials", thrown.Message)
    End Sub

    <Fact>
    Public Sub CustomersAreCreatedUpdatedAndReadBack()
        Dim first = _db.Service().CreateCustomer(NewCustomer("ann@example.test", "Ann"))
        Dim second = _db.Service().CreateCustomer(NewCustomer("bob@example.test", "Bob"))
        Assert.True(first.ResponseStatus, first.ResponseMessage)
        Assert.True(second.ResponseStatus, second.ResponseMessage)
        ' Logins are compared case-insensitively: "ANN@..." collides with "ann@..." and is refused
        ' as DuplicateEntry.
        Assert.Equal(ResponseCodes.DuplicateEntry, _db.Service().CreateCustomer(NewCustomer("ANN@example.test", "Ann")).ResponseCode)

        For Each created In {first, second}
            Dim changed = NewCustomer(If(created Is first, "ann@example.test", "bob@example.test"), "Renamed" & created.AssociatedKey)
            ' An empty password on update leaves the stored one unchanged. Bob still signs in with
            ' his original password at the end of this test.
            changed.PassportPassword = ""
            Assert.True(_db.Service().UpdateCustomer(changed, created.AssociatedKey).ResponseStatus)
        Next

        Dim all = _db.Service().GetAllCustomers()
        For Each created In {first, second}
            Dim read = all.Single(Function(c) c.CustomerId.ToString() = created.AssociatedKey)
            Assert.Equal("Renamed" & created.AssociatedKey, read.FirstName)
            Assert.Equal("NL", read.Country.CountryISOCode)
            ' Passwords are never returned; the read customer carries an empty string.
            Assert.Equal("", read.PassportPassword)
        Next
        Assert.True(_db.Service().LoginExists("Bob@Example.test"))
        ' LoginExists with bad API credentials returns False rather than throwing.
        Assert.False(_db.Service(password:="wrong").LoginExists("Bob@Example.test"))
        Assert.True(_db.Service().AuthenticateCustomer("bob@example.test", "Pw-bob@example.test", False).ResponseStatus)
    End Sub

    <Fact>
    Public Sub TheLicencesClientLimitRefusesANewCustomer()
        ' The licence limit is read from the session value "BCL". A limit equal to NClients()
        ' refuses one more customer with CALError, and a limit one higher lets the same customer
        ' through.
        Dim limit = Clients.NClients()
        Dim refused = _db.Service(clientLimit:=limit).CreateCustomer(NewCustomer("limit@example.test", "Lim"))
        Assert.Equal(ResponseCodes.CALError, refused.ResponseCode)
        Assert.True(_db.Service(clientLimit:=limit + 1).CreateCustomer(NewCustomer("limit@example.test", "Lim")).ResponseStatus)
    End Sub

    <Fact>
    Public Sub ResellersAreTheProvidersAndItsApiUserCanActAsOne()
        Dim created = _db.Service().CreateReseller(New ResellerCustomer With {.FirstName = "Rita", .LastName = "Reseller", .CompanyName = "Rita Hosting",
            .PassportLogin = "rita@example.test", .PassportPassword = "Pw-rita", .Country = New CountryInfo With {.CountryId = 9}})
        Assert.True(created.ResponseStatus, created.ResponseMessage)
        Assert.Contains(_db.Service().GetAllResellers(), Function(r) r.CustomerId.ToString() = created.AssociatedKey)

        Dim resellerCompany As Integer
        ' IsResellerCustomer takes the customer id as a string and hands back the reseller's
        ' company through its ByRef argument.
        Assert.True(Customer.IsResellerCustomer(created.AssociatedKey, resellerCompany))
        AddApiUser(resellerCompany, "rita-api")
        ' The reseller's own API user may not list resellers; that call throws rather than
        ' returning an error code.
        Assert.Throws(Of InvalidOperationException)(Function() _db.Service("rita-api", "Pw-rita-api").GetAllResellers())

        ' Company 1 acting as the reseller works as the reseller's administrator.
        Dim acting = _db.Service(impersonate:=CInt(created.AssociatedKey))
        Assert.True(acting.Authenticate().ResponseStatus)
        ' Authenticate rewrites the header: with ImpersonateAsResellerId set, MPHeader.CompanyId
        ' afterwards is the reseller's company.
        Assert.Equal(resellerCompany, acting.MPHeader.CompanyId)
        Assert.True(_db.Service().GetResellerByCredentials("rita@example.test", "Pw-rita").ResellerId = resellerCompany)

        ' A customer of the provider is none of the reseller's business.
        Dim providers = _db.Service().CreateCustomer(NewCustomer("carl@example.test", "Carl"))
        ' Rita's API user works for the reseller's company, so a customer of company 1 is refused
        ' with NoAccess. The provider's own user may make the same change.
        Dim refused = _db.Service("rita-api", "Pw-rita-api").UpdateCustomerTimeZone(CInt(providers.AssociatedKey), "UTC")
        Assert.Equal(ResponseCodes.NoAccess, refused.ResponseCode)
        Assert.True(_db.Service().UpdateCustomerTimeZone(CInt(providers.AssociatedKey), "UTC").ResponseStatus)
        ' A password reset by login does not find a customer outside the caller's company: the
        ' reseller gets Record_Not_Found, not NoAccess.
        Assert.Equal(ResponseCodes.Record_Not_Found, _db.Service("rita-api", "Pw-rita-api").ResetCustomerPassword("carl@example.test", "Pw-carl-2", False).ResponseCode)
        Assert.True(_db.Service().ResetCustomerPassword("carl@example.test", "Pw-carl-2", False).ResponseStatus)
        Assert.True(_db.Service().AuthenticateCustomer("carl@example.test", "Pw-carl-2", False).ResponseStatus)
        ' An id that matches no customer is refused with NoAccess, the same code as another
        ' company's customer.
        Assert.Equal(ResponseCodes.NoAccess, _db.Service().UpdateCustomerTimeZone(999999, "UTC").ResponseCode)
    End Sub

    <Fact>
    Public Sub AnApiUserWithAnAllowListSignsInOnlyFromThoseAddresses()
        AddApiUser(1, "listed-api", "10.0.0.5,10.0.0.6")
        Assert.False(_db.Service("listed-api", "Pw-listed-api", clientIP:="10.0.0.9").Authenticate().ResponseStatus)
        Assert.True(_db.Service("listed-api", "Pw-listed-api", clientIP:="10.0.0.6").Authenticate().ResponseStatus)
        AddApiUser(1, "spaced-api", "10.0.0.5, 10.0.0.6")
        Assert.True(_db.Service("spaced-api", "Pw-spaced-api", clientIP:="10.0.0.6").Authenticate().ResponseStatus)
    End Sub

    <Fact>
    Public Sub AnEmployeePasswordIsReset()
        AddApiUser(1, "reset-api")
        ' The employee's login is matched case-insensitively ("Reset-API" finds "reset-api").
        ' After the reset only the new password signs in.
        Assert.True(_db.Service().ResetEmployeePassword("Reset-API", "New-Pass-1").ResponseStatus)
        Assert.False(_db.Service("reset-api", "Pw-reset-api").Authenticate().ResponseStatus)
        Assert.True(_db.Service("reset-api", "New-Pass-1").Authenticate().ResponseStatus)
        Assert.Equal(ResponseCodes.InvalidAuthentication, _db.Service().ResetEmployeePassword("nobody", "x").ResponseCode)
        ' An employee of another company keeps the password.
        AddApiUser(99, "foreign-api")
        Assert.Equal(ResponseCodes.InvalidAuthentication, _db.Service().ResetEmployeePassword("foreign-api", "New-Pass-1").ResponseCode)
    End Sub

    <Fact>
    Public Sub SearchFindsACustomerByName()
        Dim created = _db.Service().CreateCustomer(NewCustomer("dora@example.test", "Dorothea"))
        ' "dorothea tes" matches the full first name followed by the start of the last name
        ' "Tester", and finds exactly one customer.
        Dim found = _db.Service().SearchEndCustomer("dorothea tes")
        Assert.Equal(created.AssociatedKey, Assert.Single(found).CustomerId.ToString())
        Assert.Empty(_db.Service().SearchEndCustomer("nobody-of-that-name"))
    End Sub

    <Fact>
    Public Sub ALeadIsCreatedAndReadBack()
        ' The full name is split, so "Eva Evanson" is stored with last name "Evanson". This method
        ' takes the API login and password as arguments rather than from the header.
        Dim created = _db.Service().CreateLead("Eva Evanson", "eva@example.test", "Eva BV", "+31 20 123", "Call me", "Cloud_PBX", ApiFixture.Login, ApiFixture.Password)
        Assert.True(created.ResponseStatus, created.ResponseMessage)
        Assert.Equal("Evanson", _db.Scalar("SELECT LeadLastName FROM HB_tblLeads WHERE LeadEmail = N'eva@example.test'"))
        ' GetLead writes its result into the response as JSON instead of returning it. The product
        ' is named "cloud pbx" here and "Cloud_PBX" when created, yet the lead is found.
        _db.Service().GetLead("eva@example.test", "cloud pbx", ApiFixture.Login, ApiFixture.Password)
        Dim lead = Newtonsoft.Json.Linq.JObject.Parse(_db.Request.ResponseText())
        Assert.False(CBool(lead("IsCloudPBXPaid")))
        ' Here a wrong password comes back as the API_Error_InvalidAuthenticationHeader code
        ' rather than an exception.
        Assert.Equal(ResponseCodes.API_Error_InvalidAuthenticationHeader,
                     _db.Service().CreateLead("X", "x@example.test", "", "", "", "", ApiFixture.Login, "wrong").ResponseCode)
    End Sub

    <Fact>
    Public Sub ATeamsSignupLeadKeepsItsDetailsOnLinesOfTheirOwn()
        Dim created = _db.Service().CreateTeamsSignupLead("Tom", "Teams", "tom@example.test", "+31 20 456", "Tom BV", "Main St 1", "", "Utrecht", "3511",
                                                          "tom.example", "NL123", "CC9", "NL", "Teams", ApiFixture.Login, ApiFixture.Password)
        Assert.True(created.ResponseStatus, created.ResponseMessage)
        ' The description holds just three labelled lines, IP, VAT and Chamber Of Commerce, joined
        ' by line feeds in that order. The address fields are not part of it.
        Assert.Equal("IP: NL" & vbLf & "VAT: NL123" & vbLf & "Chamber Of Commerce: CC9",
                     _db.Scalar("SELECT LeadDescription FROM HB_tblLeads WHERE LeadEmail = N'tom@example.test'"))
    End Sub

End Class
