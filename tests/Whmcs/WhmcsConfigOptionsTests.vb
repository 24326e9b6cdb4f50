Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Xunit

''' <summary>
''' WHMCS config-option changes (TalriRelService.SubmitWHMCSOrderConfigOptions) as a WHMCS module sends them:
''' add-on quantities, Microsoft 365 offers bought, resized, suspended and resumed at the CSP stand-in, and the
''' refusals.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class WhmcsConfigOptionsTests
    Implements IClassFixture(Of ConfigOptionsFixture)

    ''' <summary>
    ''' One ConfigOptionsFixture serves every test here. Each test uses its own WHMCS service id
    ''' (9101–9111), so the subscriptions they make don't collide.
    ''' </summary>
    Private ReadOnly _db As ConfigOptionsFixture

    Public Sub New(db As ConfigOptionsFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' The pairs alternate option key and quantity, as WhmcsTests.Params takes them. No custom
    ''' fields and an empty domain are sent.
    ''' </summary>
    Private Function Submit(service As String, product As String, ParamArray pairs As String()) As RendaVik.TalriRel.BusinessObjects.ResponseArguments
        Return _db.Service().SubmitWHMCSOrderConfigOptions(service, product, WhmcsTests.Params(pairs), Nothing, "")
    End Function

    ''' <summary>
    ''' A new Microsoft 365 subscription (tenant record Hosting) mapped to the WHMCS service, with the offer of the
    ''' option key bought; returns its subscription at the CSP.
    ''' </summary>
    Private Function Buy(service As Integer, key As String, quantity As String, ByRef hosting As Integer) As String
        ' NewSubscription fills hosting through its ByRef argument. Ordering by detail id returns
        ' the first detail row of the tenant record; the add-on test relies on that being the
        ' parent offer's row.
        _db.NewSubscription(service, 802, hosting)
        Dim bought = Submit(service.ToString(), "802", key, quantity)
        Assert.True(bought.ResponseStatus, bought.ResponseMessage)
        Return CStr(_db.Scalar("SELECT MSSubscriptionId FROM HB_tblO365HostingDetails WHERE O365HostingId = @p0 ORDER BY O365HostingDetailId", hosting))
    End Function

    ''' <summary>
    ''' The column name is joined into the SQL text, while the subscription id goes as a parameter.
    ''' </summary>
    Private Function Stored(column As String, msId As String) As Integer
        Return CInt(_db.Scalar("SELECT " & column & " FROM HB_tblO365HostingDetails WHERE MSSubscriptionId = @p0", msId))
    End Function

    <Fact>
    Public Sub AnAddOnsQuantityIsRaisedAndAnAddOnNotSoldYetIsSubscribed()
        ' The new subscription starts with 2 "Extra Mailbox" add-ons. The options raise that to 5
        ' and add "Archive", written in lower case here, as a new row with quantity 1.
        Dim subscription = _db.NewSubscription(9101, 801)
        Dim answer = Submit("9101", "801", "Extra Mailbox", "5", "archive", "1")
        Assert.True(answer.ResponseStatus, answer.ResponseMessage)
        Assert.Equal(5, CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE AccountId = @p0 AND AddOnTypeId = @p1", subscription, _db.MailboxAddOn)))
        Assert.Equal(1, CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE AccountId = @p0 AND AddOnTypeId = @p1", subscription, _db.ArchiveAddOn)))
    End Sub

    <Fact>
    Public Sub AnAddOnIsNotLoweredBelowWhatTheSubscriptionUses()
        Dim subscription = _db.NewSubscription(9108, 801)
        Dim mail = CInt(_db.Scalar("SELECT PackageId FROM HB_tblPackages WHERE WHMCS_ProdId = 801"))
        ' The package and each mailbox add-on now give one unit of resource 285 apiece. With the
        ' two mailbox rows below, a quantity of 0 leaves 1 unit, under the 2 used, and is refused.
        ' A quantity of 1 leaves 2 units and is accepted.
        _db.Execute("INSERT INTO HB_tblPackageResources (PackageId, ResourceId, Quantity) VALUES (@p0, 285, 1); " &
                    "INSERT INTO HB_tblAddOnTypeResources (AddOnTypeId, ResourceId, Quantity) VALUES (@p1, 285, 1)", mail, _db.MailboxAddOn)
        Dim organisation = _db.Id("INSERT INTO HB_tblExchangeOrganizations (ExchHostingId, OrganizationName) VALUES (@p0, N'Olga Ltd')", subscription)
        _db.Execute("INSERT INTO HB_tblExchangeMailboxes (OrganizationId, UPN, MailboxType) VALUES (@p0, N'a@olga.test', N'User Mailbox'), (@p0, N'b@olga.test', N'User Mailbox')", organisation)
        ' The lambda reads the row again at each call, so it sees each change a submit makes.
        Dim quantity = Function() CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE AccountId = @p0 AND AddOnTypeId = @p1", subscription, _db.MailboxAddOn))

        Dim refused = Submit("9108", "801", "extra mailbox", "0")
        Assert.Equal(ResponseCodes.NoRecordAddonQtyReduction, refused.ResponseCode)
        Assert.Equal(2, quantity())
        ' The refused reduction leaves no over-usage row for the subscription.
        Assert.Null(_db.Scalar("SELECT Used FROM HB_tblSubscriptionOverUsage WHERE SubscriptionId = @p0", subscription)) ' checked again at the old quantity
        Assert.True(Submit("9108", "801", "extra mailbox", "1").ResponseStatus)
        Assert.Equal(1, quantity())
    End Sub

    <Fact>
    Public Sub AnO365OfferIsBoughtAtTheCSPAndItsLicencesRaised()
        Dim hosting As Integer
        ' Quantity 3 of the offer goes to the CSP, and the tenant's subscription there is read
        ' back.
        Dim msId = Buy(9102, "Business Basic", "3", hosting)
        Assert.Equal(3, CInt(_db.CspSubscription(hosting, msId)("quantity")))
        ' Exactly one O365Subscribe queue row carries the new CSP subscription id.
        Assert.Equal(1, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblServiceQueue WHERE Action = N'O365Subscribe' AND Parameters LIKE N'%' + @p0 + N'%'", msId)))

        ' The same key again with 7 resizes the subscription already bought, rather than buying a
        ' second one. The CSP and the local detail row both show 7.
        Assert.True(Submit("9102", "802", "Business Basic", "7").ResponseStatus)
        Assert.Equal(7, CInt(_db.CspSubscription(hosting, msId)("quantity")))
        Assert.Equal(7, Stored("Quantity", msId))
    End Sub

    <Fact>
    Public Sub AnAddOnOfferIsBoughtWithItsParentOfferAndUnderItsSubscription()
        Dim hosting As Integer
        ' A key of the form "add-on#parent" buys the add-on offer "extra storage" together with
        ' its parent "business basic", 2 of each.
        Dim parent = Buy(9110, "extra storage#business basic", "2", hosting)
        Dim child = CStr(_db.Scalar("SELECT MSSubscriptionId FROM HB_tblO365HostingDetails WHERE O365HostingId = @p0 AND OfferName = N'extra storage'", hosting))
        ' At the CSP, the add-on's subscription names the parent's as its parentSubscriptionId.
        Assert.Equal(parent, CStr(_db.CspSubscription(hosting, child)("parentSubscriptionId")))
    End Sub

    <Fact>
    Public Sub AnO365OfferSetToZeroIsSuspendedAndResumedWithNewLicences()
        Dim hosting As Integer
        Dim msId = Buy(9103, "Business Standard", "2", hosting)
        ' Quantity 0 suspends the offer rather than cancelling it, and the local MSStatus becomes
        ' 2.
        Dim suspended = Submit("9103", "802", "Business Standard", "0")
        Assert.True(suspended.ResponseStatus, suspended.ResponseMessage)
        Assert.Equal("suspended", CStr(_db.CspSubscription(hosting, msId)("status")))
        Assert.Equal(2, Stored("MSStatus", msId))

        ' A nonzero quantity after a suspension resumes the subscription with the new count, and
        ' MSStatus returns to 1.
        Dim resumed = Submit("9103", "802", "Business Standard", "4")
        Assert.True(resumed.ResponseStatus, resumed.ResponseMessage)
        Dim atCsp = _db.CspSubscription(hosting, msId)
        Assert.Equal("active", CStr(atCsp("status")))
        Assert.Equal(4, CInt(atCsp("quantity")))
        Assert.Equal(1, Stored("MSStatus", msId))
    End Sub

    <Fact>
    Public Sub ASaaSProductIsBoughtAtItsTermsPriceResizedAndCancelled()
        Dim hosting As Integer
        _db.NewSubscription(9107, 802, hosting)
        ' SaaS keys take the form "name:term:billing". P3Y is refused as a term. P1Y with monthly
        ' billing has no package row (the fixture sells P1Y only on cycle 8 at 200), so it is
        ' refused too.
        Assert.Contains("invalid Term duration", Submit("9107", "802", "premium suite:p3y:monthly", "2").ResponseMessage)
        Assert.Contains("does not exist in associated server package", Submit("9107", "802", "premium suite:p1y:monthly", "2").ResponseMessage)
        ' Service 9109 gets a subscription of its own, and Buy points hosting at it. The CSP offer
        ' id joins ProductId and SkuId with a colon. The unit price 20 comes from the P1M row.
        Dim msId = Buy(9109, "premium suite:p1m:monthly", "2", hosting)
        Assert.Equal("PRD-PREMIUM:0002", CStr(_db.CspSubscription(hosting, msId)("offerId")))
        Assert.Equal(20, Stored("UnitPrice", msId))

        Assert.True(Submit("9109", "802", "premium suite:p1m:monthly", "5").ResponseStatus)
        Assert.Equal(5, CInt(_db.CspSubscription(hosting, msId)("quantity")))
        ' Zero suspends a SaaS product at the CSP too, but the stored MSStatus is 3, not the 2 an
        ' offer gets.
        Assert.True(Submit("9109", "802", "premium suite:p1m:monthly", "0").ResponseStatus)
        Assert.Equal("suspended", CStr(_db.CspSubscription(hosting, msId)("status")))
        Assert.Equal(3, Stored("MSStatus", msId))
    End Sub

    <Fact>
    Public Sub MimeCastOptionsMakeTheDomainsAccountWhichTheMailPlatformFieldThenUpdates()
        _db.NewSubscription(9111, 802)
        Dim fields = WhmcsTests.Params("companyregistrationnumber|Registration", "REG-1")
        ' Keys "mc-<id>" with a domain make a MimeCast account for that domain. The custom field
        ' key here carries a label after "|".
        Assert.True(_db.Service().SubmitWHMCSOrderConfigOptions("9111", "802", WhmcsTests.Params("mc-12", "10", "mc-21", "10"), fields, "olga.test").ResponseStatus)
        Dim account = Function(column As String) _db.Scalar("SELECT " & column & " FROM HB_tblMimeCastAccounts WHERE PrimaryDomainName = N'olga.test'")
        Assert.Equal(10, CInt(account("NumberOfUsers")))
        ' The packages are stored by name with each id in brackets, in the order the keys were
        ' sent.
        Assert.Equal("Email Archive[12],Targeted Threat Protection[21]", CStr(account("Packages")))
        Assert.NotEqual("", CStr(account("AccountCode")))

        fields = WhmcsTests.Params("companyregistrationnumber", "REG-1", "mailplatform", "o365")
        ' With mailplatform "o365" and bare numeric keys, packages 15 and 21 together are refused
        ' with Failure. Package 15 alone updates the account to 5 users and PackagesIds "15".
        Assert.Equal(ResponseCodes.Failure, _db.Service().SubmitWHMCSOrderConfigOptions("9111", "802", WhmcsTests.Params("15", "5", "21", "4"), fields, "olga.test").ResponseCode)
        Dim updated = _db.Service().SubmitWHMCSOrderConfigOptions("9111", "802", WhmcsTests.Params("15", "5"), fields, "olga.test")
        Assert.Equal("MimeCast account updated successfully", updated.ResponseMessage)
        Assert.Equal(5, CInt(account("NumberOfUsers")))
        Assert.Equal("15", CStr(account("PackagesIds")))
        ' Without a domain no account is the service's.
        Assert.Equal(ResponseCodes.Failure, _db.Service().SubmitWHMCSOrderConfigOptions("9111", "802", WhmcsTests.Params("15", "7"), fields, "").ResponseCode)
        ' The refused call without a domain leaves the account at 5 users.
        Assert.Equal(5, CInt(account("NumberOfUsers")))
    End Sub

    <Fact>
    Public Sub UnknownProductsServicesAndOffersAndWrongCredentialsAreRefused()
        ' No package sells WHMCS product 999, so the answer is DataNotFound.
        Assert.Equal(ResponseCodes.DataNotFound, Submit("9104", "999", "Business Basic", "1").ResponseCode)
        ' This mapping belongs to company 2, so the service can't fetch an O365 subscription
        ' detail for service 9105.
        _db.Execute("INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId) VALUES (2, 9105, 1, 21)")
        Dim otherCompanys = Submit("9105", "802", "Business Basic", "1")
        Assert.False(otherCompanys.ResponseStatus)
        Assert.Contains("Error in fetching O365 subscription detail", otherCompanys.ResponseMessage)

        _db.NewSubscription(9106, 802)
        ' An offer missing from the package is refused.
        Dim unknownOffer = Submit("9106", "802", "Teams Premium", "1")
        Assert.Equal(ResponseCodes.Failure, unknownOffer.ResponseCode)
        Assert.Contains("was not found in associated server package", unknownOffer.ResponseMessage)
        ' Naming "Business Standard" as a parent's add-on is refused, because that offer row has
        ' no add-on mark.
        Dim notAnAddOn = Submit("9106", "802", "Business Standard#Business Basic", "1")
        Assert.Contains("is not marked as AddOn on server", notAnAddOn.ResponseMessage)

        ' The code and the status are compared as one string array, so a single assertion shows
        ' both.
        Dim wrongCredentials = _db.Service(password:="wrong").SubmitWHMCSOrderConfigOptions("9106", "802", WhmcsTests.Params("Business Basic", "1"), Nothing, "")
        Assert.Equal({ResponseCodes.InvalidCredentials.ToString(), "False"}, {wrongCredentials.ResponseCode.ToString(), wrongCredentials.ResponseStatus.ToString()})
    End Sub
End Class
