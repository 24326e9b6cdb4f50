Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Xunit

''' <summary>
''' WHMCS orders (TalriRelService.SubmitWHMCSOrder) as a WHMCS module places them: the WHMCS service, product and
''' domain, the WHMCS user as a Customer, custom fields as the key/value array it sends. Company 1 sells, in payment
''' group 1, the WHMCS products 301 (web), 305 (dedicated), 314 (CRM), 316 (Exchange), 317 (SharePoint, multi-tenant
''' provider 3), 322 (RDS) and 323 (Work Folders); the remote agent stand-in is the hosted directory, the MimeCast
''' stand-in the mail-security service.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class WhmcsOrderTests
    Implements IClassFixture(Of WhmcsFixture)

    ''' <summary>
    ''' Fixture whose database every query and service call in this class goes through; the same
    ''' instance is handed to each test.
    ''' </summary>
    Private ReadOnly _db As WhmcsFixture
    ''' <summary>
    ''' Shared across instances. It holds the fixture whose database has already been seeded,
    ''' because xUnit builds a new instance of the class for every fact.
    ''' </summary>
    Private Shared _ready As WhmcsFixture

    Public Sub New(db As WhmcsFixture)
        _db = db
        ' Seeding runs once per fixture. A second run would add a second package per WHMCS
        ' product, and the single-value lookups such as WHMCS_ProdId = 314 would stop naming one
        ' row.
        If _ready Is db Then Return
        _ready = db
        ' Payment group 1 of company 1 is the default; each package price below is set in group 1.
        db.Execute("INSERT INTO HB_tblPaymentGroups (CompanyId, PGName, CurrencySymbol, CurrencyCode, IsDefault) VALUES (1, N'Dollars', N'$', N'USD', 1)")
        ' The directory domain's agent URL points at the fixture, so the Exchange order's
        ' organisational unit can be looked up through _db.Host afterwards.
        db.Execute("INSERT INTO HB_tblADDomains (DomainName, DomainNETBIOS, AgentURL) VALUES (N'hosted.example', N'HOSTED', @p0)", db.AgentUrl)
        ' A default technical contact for company-less lookups, seeded before the mail-security
        ' order test runs.
        db.Execute("INSERT INTO HB_tblMimeCastTechnicalContacts (ContactName, ContactEmail, IsDefault) VALUES (N'Tech Desk', N'tech@provider.test', 1)")
        ' Each tuple is (WHMCS product id, package type id, package name). The type id is the
        ' product id minus 300, for example (314, 14, "CRM Pro"), and the dedicated, RDS and Work
        ' Folders test reads that type back from the subscription.
        For Each product In {(301, 1, "Web S"), (305, 5, "Metal"), (314, 14, "CRM Pro"), (316, 16, "Mail"), (317, 17, "Sites"), (322, 22, "Desktops"), (323, 23, "Folders")}
            ' Two statements run in one batch, and the price row finds its package through
            ' MAX(PackageId). They must stay together and in this order, or the price would land
            ' on another package. Every package gets provider 3 and a price of 10 for cycle 4 in
            ' payment group 1.
            db.Execute("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName, WHMCS_ProdId, ProviderId) VALUES (1, @p0, @p1, @p2, 3); " &
                       "INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, Price) VALUES ((SELECT MAX(PackageId) FROM HB_tblPackages), 1, 4, 10)",
                       product.Item2, product.Item3, product.Item1)
        Next
        ' The CRM package id, which @p0 then uses twice in the next batch.
        Dim crm = db.Scalar("SELECT PackageId FROM HB_tblPackages WHERE WHMCS_ProdId = 314")
        ' The CRM package gets server group 4, whose only member CRM1 has the IFD URL the CRM
        ' order must match. It also gets an English locale 1033 under host platform 14, which the
        ' queued CRM order is expected to carry.
        db.Execute("INSERT INTO HB_tblPackageServerGroups (PackageId, ServerGroupId) VALUES (@p0, 4); INSERT INTO HB_tblCRMServerGroupMembers (ServerGroupId, ServerName, IFDSiteUrl) " &
                   "VALUES (4, N'CRM1', N'https://crm.hosted.example'); INSERT INTO HB_tblPackageLocales (PackageId, HostPlatform, LocaleName, SPLocaleId) VALUES (@p0, 14, N'English', 1033)", crm)
        ' The SharePoint package gets template 1 and a Deutsch locale 1031 under host platform 17.
        ' Both are resolved from package 317 by its WHMCS id, not by a stored key.
        db.Execute("INSERT INTO HB_tblPackageSharePointTemplates (PackageId, TemplateId) " &
                   "SELECT PackageId, 1 FROM HB_tblPackages WHERE WHMCS_ProdId = 317; INSERT INTO HB_tblPackageLocales (PackageId, HostPlatform, LocaleName, SPLocaleId) " &
                   "SELECT PackageId, 17, N'Deutsch', 1031 FROM HB_tblPackages WHERE WHMCS_ProdId = 317")
    End Sub

    ''' <summary>
    ''' Builds the Customer object that WHMCS sends. The reseller flag switches it to the
    ''' ResellerCustomer subtype. The country is given only by name, and the first test checks that
    ''' it is stored as an ISO code.
    ''' </summary>
    Private Shared Function User(whmcsId As Integer, email As String, Optional reseller As Boolean = False) As Customer
        Dim c As Customer = If(reseller, New ResellerCustomer(), New Customer())
        c.FirstName = "Wim" : c.LastName = "User" & whmcsId : c.PassportLogin = email : c.WHMCS_UserId = whmcsId
        c.Country = New CountryInfo With {.CountryName = "Netherlands"}
        Return c
    End Function

    ''' <summary>
    ''' Places an order for WHMCS service and product ids, given as strings, on the fixed domain
    ''' "shop.example". The custom fields are built from flat key/value pairs through
    ''' WhmcsTests.Params, and no product list is sent as the last argument.
    ''' </summary>
    Private Function Order(service As Integer, product As Integer, whmcsUser As Customer, ParamArray fieldPairs As String()) As ResponseArguments
        Return _db.Service().SubmitWHMCSOrder(service.ToString(), product.ToString(), "shop.example", whmcsUser, WhmcsTests.Params(fieldPairs), Nothing)
    End Function

    ''' <summary>The provisioning order (XML) queued for a subscription.</summary>
    Private Function Queued(hostingId As String) As String
        ' AssociatedKey comes back as a string and is converted to the subscription id, which
        ' becomes the queue row's AccountId. Only the Provision action is read.
        Return CStr(_db.Scalar("SELECT Parameters FROM HB_tblServiceQueue WHERE AccountId = @p0 AND Action = N'Provision'", CInt(hostingId)))
    End Function

    <Fact>
    Public Sub ANewWHMCSUsersOrderCreatesTheCustomerAndTheSubscriptionAndTheNextOrderFindsThem()
        ' User 801 has no customer yet, so this order must create one before it can create the
        ' subscription.
        Dim first = Order(9101, 301, User(801, "wim801@example.test"))
        Assert.True(first.ResponseStatus, first.ResponseMessage)
        Dim customerId = CInt(_db.Scalar("SELECT CustomerId FROM HB_tblCustomers WHERE WHMCS_UserId = 801 AND CompanyId = 1"))
        ' The country was sent as "Netherlands" and is expected to be stored as the country with
        ' ISO code NL.
        Assert.Equal("NL", CStr(_db.Scalar("SELECT Country_ISO_2 FROM HB_tblCountries WHERE CountryId = (SELECT CountryId FROM HB_tblCustomers WHERE CustomerId = @p0)", customerId)))
        ' AssociatedKey is the new subscription's id. Its name is built from the package name and
        ' the order domain, and product 301 gives package type 1.
        Assert.Equal("Web S for shop.example via WHMCS", CStr(_db.Scalar("SELECT SubscriptionName FROM HB_tblSubscriptions WHERE Id = @p0 AND CustomerId = @p1 AND PackageTypeId = 1", CInt(first.AssociatedKey), customerId)))
        ' WHMCS service 9101 is mapped to that subscription in company 1; the repeat order below
        ' is refused because of this mapping.
        Assert.Equal(CInt(first.AssociatedKey), CInt(_db.Scalar("SELECT MPHostingId FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = 9101 AND CompanyId = 1")))
        ' The operations log is one file per day, named after today's date, and the whole file is
        ' searched for the service id.
        Dim log = IO.Path.Combine(RendaVik.TalriRel.Utility.Utility.GetLogFolder(), String.Format("WHMCS Operations Log-{0:dd-MMM-yyyy}.log", Date.Today))
        Assert.Contains("setting whmcs serviceid: 9101 for order", IO.File.ReadAllText(log))

        ' The same WHMCS user again (another login: creating it again would be refused) is the same customer.
        Dim second = Order(9102, 301, User(801, "other801@example.test"))
        ' Found by WHMCS user id 801, so the changed login does not create a second customer.
        Assert.True(second.ResponseStatus, second.ResponseMessage)
        Assert.Equal(customerId, CInt(_db.Scalar("SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @p0", CInt(second.AssociatedKey))))
        Assert.Equal(1, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblCustomers WHERE WHMCS_UserId = 801")))

        ' A WHMCS service already ordered, and a WHMCS product the company does not sell, are refused.
        Assert.Equal(ResponseCodes.Functionality_Not_Supported, Order(9101, 301, User(801, "wim801@example.test")).ResponseCode)
        ' WHMCS product 399 was never seeded, so no package is found.
        Assert.Equal(ResponseCodes.Record_Not_Found, Order(9103, 399, User(801, "wim801@example.test")).ResponseCode)
        ' A wrong API password comes back as a failed response here rather than an exception.
        Assert.False(_db.Service(password:="wrong").SubmitWHMCSOrder("9104", "301", "shop.example", User(801, "wim801@example.test"), WhmcsTests.Params(), Nothing).ResponseStatus)
    End Sub

    <Fact>
    Public Sub AnExchangeOrderMakesItsOrganisationOnTheDirectoryServers()
        ' Without an organisation name field, the Exchange order is refused before anything is
        ' created.
        Assert.Equal(ResponseCodes.Input_Parameters_Missing, Order(9201, 316, User(802, "wim802@example.test")).ResponseCode)
        ' The key is sent with a "|Organisation" suffix, and the order still takes "Shop Mail" as
        ' the organisation name.
        Dim made = Order(9202, 316, User(802, "wim802@example.test"), "organizationname|Organisation", "Shop Mail")
        Assert.True(made.ResponseStatus, made.ResponseMessage)
        Assert.Equal(1, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblHostedOrganizations WHERE SubscriptionId = @p0 AND OrganizationName = N'Shop Mail'", CInt(made.AssociatedKey))))
        Dim ouPath = CStr(_db.Scalar("SELECT OULDAPURL FROM HB_tblHostedOrganizations WHERE OrganizationName = N'Shop Mail'"))
        ' The LDAP path stored for the organisation must name an organizationalunit object on the
        ' fixture's directory host.
        Assert.NotNull(_db.Host.FindObject("organizationalunit", ouPath))
    End Sub

    <Fact>
    Public Sub DedicatedRDSAndWorkFoldersOrdersAreSubscribedAsTheirTypes()
        ' Each tuple is (WHMCS service, WHMCS product, expected package type, text expected in the
        ' provisioning XML). All three orders belong to user 803.
        For Each product In {(9301, 305, 5, "DedicatedHosting"), (9302, 322, 22, "RDSHosting"), (9303, 323, 23, "WorkfolderHosting")}
            Dim placed = Order(product.Item1, product.Item2, User(803, "wim803@example.test"), "organizationname", "Desk" & product.Item3)
            Assert.True(placed.ResponseStatus, placed.ResponseMessage)
            Assert.Equal(product.Item3, CInt(_db.Scalar("SELECT PackageTypeId FROM HB_tblSubscriptions WHERE Id = @p0", CInt(placed.AssociatedKey))))
            Assert.Contains(product.Item4, Queued(placed.AssociatedKey))
        Next
        ' The RDS subscription is found through its WHMCS service mapping, and its queued order
        ' must carry the order domain as the primary domain.
        Assert.Contains("<PrimaryDomainName>shop.example</PrimaryDomainName>", Queued(CStr(_db.Scalar("SELECT MPHostingId FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = 9302"))))
    End Sub

    <Fact>
    Public Sub CRMAndSharePointOrdersTakeTheirServerLanguageCurrencyAndTemplateFromThePackage()
        ' Eight key/value pairs, with currency last. The IFD URL differs from the seeded one in
        ' case and by a trailing space, yet the order must still resolve to server CRM1.
        Dim crm = {"adminemail", "boss@shop.example", "adminfirstname", "Bo", "adminlastname", "Ss", "orgdisplayname", "Shop", "organizationname", "ShopCRM",
                   "locale", "english", "ifdsiteurl", "https://CRM.hosted.example ", "currency", "Euro (EUR)"}
        Dim made = Order(9401, 314, User(804, "wim804@example.test"), crm)
        Assert.True(made.ResponseStatus, made.ResponseMessage)
        Dim xml = Queued(made.AssociatedKey)
        ' The currency code in parentheses, EUR, must resolve to currency id 2 in the queued XML.
        Assert.Contains("<CurrencyId>2</CurrencyId>", xml)
        Assert.Contains("<LocaleId>1033</LocaleId>", xml)
        Assert.Contains("<ServerId>" & CStr(_db.Scalar("SELECT SGMemberId FROM HB_tblCRMServerGroupMembers WHERE ServerName = N'CRM1'")) & "</ServerId>", xml)
        ' Take(14) keeps every pair except currency and appends a new currency. An unknown code in
        ' parentheses is not found, and a name with no parentheses is a format error. The empty
        ' login works because WHMCS user 804 already exists.
        Assert.Equal(ResponseCodes.Record_Not_Found, Order(9402, 314, User(804, ""), crm.Take(14).Concat({"currency", "Euro (XXX)"}).ToArray()).ResponseCode)
        Assert.Equal(ResponseCodes.Invalid_Format_Input_Parameters, Order(9403, 314, User(804, ""), crm.Take(14).Concat({"currency", "Euro"}).ToArray()).ResponseCode)
        ' Take(12) also drops ifdsiteurl, which is then replaced by a URL that no CRM server
        ' member has.
        Assert.Equal(ResponseCodes.Record_Not_Found, Order(9404, 314, User(804, ""), crm.Take(12).Concat({"ifdsiteurl", "https://other.example", "currency", "Euro (EUR)"}).ToArray()).ResponseCode)

        ' Seven SharePoint pairs with no portaltemplate, so the first order is refused as missing
        ' input.
        Dim sp = {"organizationname", "ShopSites", "adminemail", "boss@shop.example", "adminname", "boss", "locale", "Deutsch", "portaldescription", "Our sites",
                  "portalname", "shop", "portaltitle", "Shop"}
        Assert.Equal(ResponseCodes.Input_Parameters_Missing, Order(9411, 317, User(804, ""), sp).ResponseCode)
        ' "Blog" is refused as a bad format, while "team site" is accepted and queued with
        ' template STS#0 and the Deutsch locale 1031.
        Assert.Equal(ResponseCodes.Invalid_Format_Input_Parameters, Order(9412, 317, User(804, ""), sp.Concat({"portaltemplate", "Blog"}).ToArray()).ResponseCode)
        Dim site = Order(9413, 317, User(804, ""), sp.Concat({"portaltemplate", "team site"}).ToArray())
        Assert.True(site.ResponseStatus, site.ResponseMessage)
        Assert.Contains("<TemplateId>STS#0</TemplateId>", Queued(site.AssociatedKey))
        Assert.Contains("<LocaleId>1031</LocaleId>", Queued(site.AssociatedKey))
    End Sub

    <Fact>
    Public Sub OnlyTheProviderOrdersForResellersAndEachCompanyHasItsOwnWHMCSUsers()
        ' A WHMCS user of another company's WHMCS is a new customer of company 1.
        _db.Execute("INSERT INTO HB_tblCustomers (CompanyId, FirstName, LastName, WHMCS_UserId) VALUES (2, N'Other', N'Company', 805)")
        ' A company 2 customer already has WHMCS user 805, yet this order must land on a new
        ' company 1 customer.
        Dim own = Order(9501, 301, User(805, "wim805@example.test"))
        Assert.True(own.ResponseStatus, own.ResponseMessage)
        Assert.Equal(1, CInt(_db.Scalar("SELECT CompanyId FROM HB_tblCustomers WHERE CustomerId = (SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @p0)", CInt(own.AssociatedKey))))

        Dim reseller = Order(9502, 301, User(806, "rita806@example.test", reseller:=True))
        Assert.True(reseller.ResponseStatus, reseller.ResponseMessage)
        Dim resellerAccount = CInt(_db.Scalar("SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @p0", CInt(reseller.AssociatedKey)))
        Dim resellerCompany As Integer
        ' IsResellerCustomer returns the reseller's own company through its ByRef argument.
        Assert.True(Customer.IsResellerCustomer(resellerAccount, resellerCompany))
        ' The reseller's company now sells WHMCS product 301 too, so the refusal below cannot come
        ' from an unknown product.
        _db.Execute("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName, WHMCS_ProdId) VALUES (@p0, 1, N'Resold', 301)", resellerCompany)
        ' Calling as the reseller account is refused with "only provider", even for a reseller
        ' user.
        Dim viaReseller = _db.Service(impersonate:=resellerAccount).SubmitWHMCSOrder("9503", "301", "shop.example", User(807, "sub807@example.test", reseller:=True), WhmcsTests.Params(), Nothing)
        Assert.Equal(ResponseCodes.Functionality_Not_Supported, viaReseller.ResponseCode)
        Assert.Contains("only provider", viaReseller.ResponseMessage)
    End Sub

    <Fact>
    Public Sub AMimeCastOrderCreatesTheMailSecurityAccount()
        ' The sixth argument carries the product list as key/value pairs. A quantity of 0 on the
        ' only product counts as no products.
        Dim noProducts = _db.Service().SubmitWHMCSOrder("9701", "0", "una.example", User(808, "una808@example.test"), WhmcsTests.Params("mailplatform", "o365"), WhmcsTests.Params("mc-12|Archive", "0"))
        Assert.Equal(ResponseCodes.Input_Parameters_Missing, noProducts.ResponseCode)
        ' The same order with quantity 10 creates the account.
        Dim made = _db.Service().SubmitWHMCSOrder("9702", "0", "una.example", User(808, "una808@example.test"), WhmcsTests.Params("mailplatform", "o365", "companyregistrationnumber", "NL-42"),
                                                  WhmcsTests.Params("mc-12|Archive", "10"))
        Assert.True(made.ResponseStatus, made.ResponseMessage)
        ' The quantity becomes the account's user count, found by the order domain.
        Assert.Equal(10, CInt(_db.Scalar("SELECT NumberOfUsers FROM HB_tblMimeCastAccounts WHERE PrimaryDomainName = N'una.example'")))
    End Sub
End Class
