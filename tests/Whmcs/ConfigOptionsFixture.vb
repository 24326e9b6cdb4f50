Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' The API's database (ApiFixture) with the CSP stand-in (stubs/CSPCatalogue) as Microsoft's partner services and
''' the MimeCast stand-in (stubs/MimeCast, company 1's API keys and a default technical contact),
''' CSP partner profile 1 (partner tenant "partner.onmicrosoft.com") and customer 7001 of company 1; WHMCS product
''' 801 is an Exchange plan with add-ons "Extra Mailbox" (2 sold on the subscriptions NewSubscription makes) and
''' "Archive"; WHMCS product 802 is a Microsoft 365 plan selling the catalogue's Business Basic and Business
''' Standard offers (and "extra storage", an add-on offer) monthly in US dollars and the marketplace product "premium suite" (a month's term billed
''' monthly at 20, a year's billed yearly at 200), named in lower case as the option keys arrive (the code matches a
''' bought offer's name exactly).
''' </summary>
Public Class ConfigOptionsFixture
    Inherits ApiFixture
    Implements IDisposable

    Public Const CustomerId = 7001
    Public ReadOnly Property Csp As StandInProcess
    Public ReadOnly Property MimeCast As StandInProcess
    Public ReadOnly Property MailboxAddOn As Integer
    Public ReadOnly Property ArchiveAddOn As Integer

    Public Sub New()
        Csp = New StandInProcess("CSP stand-in", StandInProcess.BuiltDll("CSPCatalogue"), "")
        PanelFixture.SetAppSetting("CSPCatalogueURL", $"http://127.0.0.1:{Csp.Port}/")
        MimeCast = New StandInProcess("MimeCast stand-in", StandInProcess.BuiltDll("MimeCast"), "")
        PanelFixture.SetAppSetting("MimeCastAPIURL", $"http://127.0.0.1:{MimeCast.Port}/")
        Execute("INSERT INTO HB_tblMimeCastAPISettings (CompanyId, AccessKey, SecretKey) VALUES (1, N'talrirel-access', @p0); " &
                "INSERT INTO HB_tblMimeCastTechnicalContacts (ContactName, ContactEmail, IsDefault) VALUES (N'Tech Desk', N'tech@provider.test', 1)",
                RendaVik.TalriRel.Utility.Utility.Encrypt("talrirel-secret"))
        Execute("INSERT INTO HB_tblCSPPartnerProfiles (CompanyId, ProfileName, PartnerTenantId) VALUES (1, N'CSP', N'partner.onmicrosoft.com')")
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, FirstName, LastName, CountryId) VALUES (@p0, 1, N'Olga', N'Office', 1); SET IDENTITY_INSERT HB_tblCustomers OFF", CustomerId)
        Dim mail = Id("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName, WHMCS_ProdId) VALUES (1, 16, N'Mail', 801)")
        _MailboxAddOn = Id("INSERT INTO HB_tblAddOnTypes (CompanyId, AddOnTypeName, PackageTypeId) VALUES (1, N'Extra Mailbox', 16)")
        _ArchiveAddOn = Id("INSERT INTO HB_tblAddOnTypes (CompanyId, AddOnTypeName, PackageTypeId) VALUES (1, N'Archive', 16)")
        For Each addOn In {MailboxAddOn, ArchiveAddOn}
            Execute("INSERT INTO HB_tblPackageAddOns (CompanyId, PackageId, AddOnTypeId) VALUES (1, @p0, @p1); INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, Price) VALUES (@p1, 1, 4, 3)", mail, addOn)
        Next
        Dim o365 = Id("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName, WHMCS_ProdId, CountryID, LocaleID, PartnerProfileID) VALUES (1, 21, N'Microsoft 365', 802, 1, 1, 1)")
        Execute("INSERT INTO HB_tblO365PackageOffers (PackageId, OfferId, OfferName, MSOfferName, PGId, CycleId, Price) VALUES " &
                "(@p0, N'6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E01', N'business basic', N'Microsoft 365 Business Basic', 1, 4, 6), " &
                "(@p0, N'6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E02', N'business standard', N'Microsoft 365 Business Standard', 1, 4, 12)", o365)
        Execute("INSERT INTO HB_tblO365PackageOffers (PackageId, OfferId, OfferName, MSOfferName, PGId, CycleId, Price, IsAddOn) VALUES " &
                "(@p0, N'6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E03', N'extra storage', N'Extra storage', 1, 4, 2, 1)", o365)
        Execute("INSERT INTO HB_tblO365PackageSaaSProducts (PackageId, ProductId, SkuId, ProductName, SkuTitle, PublisherName, PGId, CycleId, Price, CommitmentTerm) VALUES " &
                "(@p0, N'PRD-PREMIUM', N'0002', N'premium suite', N'premium suite', N'Contoso', 1, 4, 20, N'P1M'), " &
                "(@p0, N'PRD-PREMIUM', N'0002', N'premium suite', N'premium suite', N'Contoso', 1, 8, 200, N'P1Y')", o365)
    End Sub

    ''' <summary>The id of the row an INSERT makes.</summary>
    Public Function Id(insert As String, ParamArray values As Object()) As Integer
        Return CInt(Scalar(insert & "; SELECT CAST(SCOPE_IDENTITY() AS INT)", values))
    End Function

    ''' <summary>
    ''' A subscription of customer 7001 to the plan WHMCS sells as product WHMCSProductId, mapped to the WHMCS
    ''' service; a Microsoft 365 one (type 21) gets a tenant record with a Microsoft tenant, an Exchange one 2
    ''' "Extra Mailbox" add-ons. Returns the subscription (and the tenant record's id in O365HostingId).
    ''' </summary>
    Public Function NewSubscription(whmcsServiceId As Integer, whmcsProductId As Integer, Optional ByRef o365HostingId As Integer = 0) As Integer
        Dim package = CInt(Scalar("SELECT PackageId FROM HB_tblPackages WHERE WHMCS_ProdId = @p0", whmcsProductId))
        Dim type = CInt(Scalar("SELECT PackageTypeId FROM HB_tblPackages WHERE PackageId = @p0", package))
        Dim sold = Id("INSERT INTO HB_tblSoldPackages (PackageId, CustomerId, CompanyId, PGID, CycleId) VALUES (@p0, @p1, 1, 1, 4)", package, CustomerId)
        Dim subscription = Id("INSERT INTO HB_tblSubscriptions (PackageTypeId, SoldPackageId, CustomerId, CompanyId, Status) VALUES (@p0, @p1, @p2, 1, 1)", type, sold, CustomerId)
        Execute("INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId) VALUES (1, @p0, @p1, @p2)", whmcsServiceId, subscription, type)
        If type = 21 Then
            o365HostingId = Id("INSERT INTO HB_tblO365Hosting (SubscriptionId, PartnerProfileId, CountryId, LocaleId) VALUES (@p0, 1, 1, N'en-us')", subscription)
            Execute("INSERT INTO HB_tblO365Tenants (O365HostingId, TenantName, MicrosoftTenantId) VALUES (@p0, @p1, @p2)",
                    o365HostingId, "t" & whmcsServiceId & ".onmicrosoft.com", Guid.NewGuid().ToString())
        Else
            Execute("INSERT INTO HB_tblSoldAddOns (AddOnTypeId, AccountId, CustomerId, CompanyId, PGID, CycleId, Quantity) VALUES (@p0, @p1, @p2, 1, 1, 4, 2)", MailboxAddOn, subscription, CustomerId)
        End If
        Return subscription
    End Function

    ''' <summary>The CSP stand-in's record of a subscription of the tenant.</summary>
    Public Function CspSubscription(o365HostingId As Integer, msSubscriptionId As String) As JObject
        Dim tenant = CStr(Scalar("SELECT MicrosoftTenantId FROM HB_tblO365Tenants WHERE O365HostingId = @p0", o365HostingId))
        Using client As New WebClient()
            client.Headers("X-Partner-Tenant") = "partner.onmicrosoft.com"
            Return JObject.Parse(client.DownloadString($"http://127.0.0.1:{Csp.Port}/v1/customers/{tenant}/subscriptions/{msSubscriptionId}"))
        End Using
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Csp.Dispose()
        MimeCast.Dispose()
        MyBase.Dispose()
    End Sub
End Class
