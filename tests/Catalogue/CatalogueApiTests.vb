Imports Newtonsoft.Json.Linq
Imports Xunit
Imports AuthenticationException = RendaVik.TalriRel.BusinessObjects.Hosting.AuthenticationException

''' <summary>
''' The catalogue through TalriRelService with the API user's header, on the shipped catalogue: reference
''' data and the services a company sells; plans of a service type with their cycles, payment groups,
''' add-ons and templates, the CSP plans of a web store; TLD lists and prices, domain availability at the
''' registrar; the country of an address, countries, states and taxes.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class CatalogueApiTests
    Implements IClassFixture(Of CatalogueFixture)

    Private ReadOnly _db As CatalogueFixture

    Public Sub New(db As CatalogueFixture)
        _db = db
    End Sub

    <Fact>
    Public Sub PlansOfAServiceTypeForCustomersOrResellers()
        Assert.Equal({"Web Basic", "Web Pro"}, _db.Service().GetPlansList(1, False).Select(Function(p) p.PlanName))
        Assert.Equal({"Exchange Standard"}, _db.Service().GetPlansList(16, False).Select(Function(p) p.PlanName))
        Assert.Equal({"Exchange for Resellers"}, _db.Service().GetPlansList(16, True).Select(Function(p) p.PlanName))
        ' Only Web Basic has a price in the Euro group.
        Assert.Equal({1}, _db.Service().GetPlansByPaymentGroup(1, "2", False).Select(Function(p) p.PlanId))

        ' Reseller 61 sells its provider's web plans, but may not sell Exchange.
        Assert.Equal(2, _db.Service(CatalogueFixture.ResellerLogin).GetPlansList(1, False).Length)
        Assert.StartsWith("DefaultErrorExchange", Assert.Throws(Of AuthenticationException)(Function() _db.Service(CatalogueFixture.ResellerLogin).GetPlansList(16, False)).Message)
        Assert.Throws(Of AuthenticationException)(Function() _db.Service(password:="wrong").GetPlansList(1, False))
    End Sub

    <Fact>
    Public Sub ReferenceDataAndTheServicesACompanySells()
        Assert.Contains(_db.Service().GetLocales(), Function(l) l.Culture = "de-de" AndAlso l.DecimalSeparator = ",")
        Assert.Equal("(UTC-08:00) Pacific Time (US & Canada)", _db.Service().GetTimeZones().First(Function(z) z.TimeZoneId = "Pacific Standard Time").DisplayName)
        Assert.Contains(_db.Service().GetISOCurrencies(), Function(c) c.ISOSymbol = "EUR" AndAlso c.CurrencySymbol = "€")
        ' A company offers the languages it chose, else every active one.
        Assert.Equal(7, _db.Service().GetCompanyLanguages().Length)
        _db.Execute("INSERT INTO HB_tblCompanyLanguages (CompanyId, LanguageId) VALUES (61, 1), (61, 2)")
        Try
            Assert.Equal({"de-de", "en-us"}, _db.Service(CatalogueFixture.ResellerLogin).GetCompanyLanguages().Select(Function(l) l.LanguageCode))
        Finally
            _db.Execute("DELETE FROM HB_tblCompanyLanguages")
        End Try
        ' Reseller 61 may sell web hosting, but neither Exchange nor domain names.
        Dim services = _db.Service(CatalogueFixture.ResellerLogin).GetAvailableServices().Select(Function(s) s.Name).ToList()
        Assert.Contains("SharedHosting", services)
        Assert.DoesNotContain("Exchange", services)
        Assert.DoesNotContain("DomainHosting", services)
        Assert.False(_db.Service(CatalogueFixture.ResellerLogin).GetCompanySettings().IsExchangeExtensionEnabled)
    End Sub

    <Fact>
    Public Sub CyclesPaymentGroupsAddOnsAndTemplatesOfAPlan()
        ' The plan's prices in a group it uses, and none in a group it does not use (Web Pro has no Euro price).
        Dim cycles = _db.Service().GetBillingCycles(2, 1)
        Assert.Equal({"Monthly", "Yearly"}, cycles.Select(Function(c) c.CycleName))
        Assert.Equal({12.0, 120.0}, cycles.Select(Function(c) c.Price))
        Assert.Empty(_db.Service().GetBillingCycles(2, 2))
        Assert.Equal({1, 2}, _db.Service().GetPaymentGroups(1, 0).Select(Function(g) g.PaymentGroupId))

        ' Add-ons of a package priced in the group, their cycles and groups (for a reseller too); a TLD's add-on.
        Assert.Equal({"Extra storage 10 GB", "PHP version choice"}, _db.Service().GetAddOns(1, 1, 1).Select(Function(a) a.AddOnName))
        Assert.Empty(_db.Service().GetAddOns(1, 2, 1))
        Assert.Equal({"Privacy protection"}, _db.Service().GetAddOns(1, 1, 10).Select(Function(a) a.AddOnName))
        Assert.Equal({"Monthly", "Yearly"}, _db.Service().GetAddOnBillingCycles(1, 1, 0).Select(Function(c) c.CycleName))
        Assert.Equal({1}, _db.Service(CatalogueFixture.ResellerLogin).GetAddOnPaymentGroups(1).Select(Function(g) g.PaymentGroupId))

        ' The SharePoint plan's site templates and the Microsoft 365 plan's SaaS products.
        Assert.Equal({"BDR#0", "STS#0"}, _db.Service().GetSharePointPackageTemplates("6").Select(Function(t) t.TemplateCode))
        ' A reseller reads its provider's plan; the provider does not read a plan of the reseller's own.
        Assert.Equal(2, _db.Service(CatalogueFixture.ResellerLogin).GetSharePointPackageTemplates("6").Length)
        Dim resellers = CStr(_db.Scalar("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName) VALUES (61, 17, N'Reseller Sites'); SELECT CAST(SCOPE_IDENTITY() AS INT)"))
        Assert.Contains("does not belong", Assert.Throws(Of Exception)(Function() _db.Service().GetSharePointPackageTemplates(resellers)).Message)
        Assert.Equal({"Backup for Microsoft 365"}, _db.Service().GetPlanCSPCommercialSaaSProducts(5, 1).Select(Function(p) p.ProductName))
    End Sub

    <Fact>
    Public Sub TLDListsAndPrices()
        Assert.Equal({"ca", "com", "io", "net", "org", "us"}, _db.Service().GetTLDsByPaymentGroup(1).Select(Function(t) t.TLD))
        Assert.Equal({"com", "de"}, _db.Service().GetTLDsByPaymentGroup(2).Select(Function(t) t.TLD))
        Assert.Equal({"1 Year(s)", "2 Year(s)"}, _db.Service().GetDomainCycles(1, 1).Select(Function(c) c.CycleName))
        Assert.Equal({1, 2}, _db.Service().GetDomainPaymentGroups(1, 0).Select(Function(g) g.PaymentGroupId))
        Assert.Equal(4, _db.Service().GetTLDLegalTypes().Length)

        ' Two years of .com: 24 less 5 %.
        Dim price = _db.Service().GetTLDPrice(1, 1, 2)
        Assert.Equal({24.0, 22.8}, {price.Price, price.SalesPrice})
        ' A price row of another TLD is refused.
        Assert.Throws(Of DataException)(Function() _db.Service().GetTLDPrice(2, 1, 2))
        ' A reseller without domain registration gets no TLD list.
        Assert.Throws(Of AuthenticationException)(Function() _db.Service(CatalogueFixture.ResellerLogin).GetTLDs())
    End Sub

    <Fact>
    Public Sub DomainAvailabilityAtTheRegistrar()
        Assert.True(_db.Service().CheckDomainAvailability("free-name", "com", "").ResponseStatus)
        Dim taken = _db.Service().CheckDomainAvailability("taken-name", "com", "")
        Assert.Equal({"False", "Not Available for Registration/Transfer"}, {taken.ResponseStatus.ToString(), taken.ResponseMessage})
    End Sub

    <Fact>
    Public Sub CountryOfAnAddressCountriesStatesAndTaxes()
        _db.Service().GetCountryByIP("10.4.1.2", ApiFixture.Login, ApiFixture.Password)
        Assert.Equal("Germany", CStr(JObject.Parse(_db.Request.ResponseText())("CountryName")))
        Assert.Throws(Of AuthenticationException)(Sub() _db.Service().GetCountryByIP("10.4.1.2", ApiFixture.Login, "wrong"))

        Assert.Contains(_db.Service().GetCountries(), Function(c) c.CountryISOCode = "DE")
        Assert.Equal({"British Columbia", "Ontario", "Quebec"}, _db.Service().GetStates(2).Select(Function(s) s.StateName))

        _db.Execute("INSERT INTO HB_tblTaxRates (CompanyId, CountryId, TaxType, TaxRate) VALUES (1, 9, N'VAT', 19), (1, 0, N'Sales tax', 5)")
        Try
            Dim taxes = _db.Service().GetTaxationSettings(610)
            Assert.Equal({"VAT", "19"}, {taxes.TaxType, taxes.TaxRate.ToString()})
            ' Another company's customer is refused.
            Assert.Throws(Of Exception)(Function() _db.Service(CatalogueFixture.ResellerLogin).GetTaxationSettings(610))
        Finally
            _db.Execute("DELETE FROM HB_tblTaxRates")
        End Try
    End Sub

    <Fact>
    Public Sub CSPPlansOfAWebStoreWithTheOffersItShows()
        _db.Service().GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers("1", "US", "en-us", "USD", "4", "PRD-BASIC:0001", ApiFixture.Login, ApiFixture.Password)
        Dim plan = JArray.Parse(_db.Request.ResponseText()).Single()
        Assert.Equal("Microsoft 365 Business", CStr(plan("PackageName")))
        ' Only the offer the store shows; the group was named by its ISO code, which the offer carries as its sign.
        Dim offer = plan("PackageOffers").Single()
        Assert.Equal({"PRD-BASIC:0001", "6", "Monthly", "USD"}, {CStr(offer("MSOfferId")), CStr(offer("OfferPrice")), CStr(offer("BillingCycle")), CStr(offer("CurrencySymbol"))})
    End Sub

End Class
