Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports Xunit

''' <summary>
''' Microsoft 365 orders through TalriRelService (SubscribeO365CSPHosting, SubscribeMultiple) against the CSP
''' stand-in of ConfigOptionsFixture: orders without an agreement template, for a plan that is not a reseller plan.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class O365OrderTests
    Implements IClassFixture(Of ConfigOptionsFixture)

    ''' <summary>
    ''' Places Microsoft 365 orders through TalriRelService, both one at a time and as a batch, and
    ''' checks how the plan's market decides the customer agreement. Order builds a complete
    ''' O365Hosting for the fixture's customer with the package whose WHMCS_ProdId is 802, holding
    ''' one subscription for 3 seats at 6.00. Each call takes a different tenant prefix and domain,
    ''' so the orders do not collide. The test first places two orders that succeed, then moves that
    ''' package to another country and expects both ordering paths to refuse. It puts the country
    ''' back in a Finally block.
    ''' </summary>
    Private ReadOnly _db As ConfigOptionsFixture

    Public Sub New(db As ConfigOptionsFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' Both the package id and the offer id are looked up by name on every call, so the order
    ''' follows whatever rows the fixture seeded.
    ''' </summary>
    Private Function Order(tenant As String) As SaaSHosting.O365Hosting
        Return New SaaSHosting.O365Hosting With {
            .CustomerId = ConfigOptionsFixture.CustomerId, .PackageId = CInt(_db.Scalar("SELECT PackageId FROM HB_tblPackages WHERE WHMCS_ProdId = 802")),
            .CycleId = 4, .PaymentGroupId = 1, .CountryId = 1, .LocaleId = "1", .TenantPrefix = tenant, .DomainName = tenant & ".example",
            .CompanyName = "Olga Inc", .FirstName = "Olga", .LastName = "Office", .Email = "olga@example.test", .Address1 = "5th Avenue 1", .City = "New York",
            .ZipORpostalCode = "10001", .StateORProvince = "NY", .PhoneNumber = "2125550100",
            .O365SubscriptionsList = New List(Of SaaSHosting.O365Subscription) From {New SaaSHosting.O365Subscription With {
                .OfferId = CStr(_db.Scalar("SELECT TOP 1 OfferId FROM HB_tblO365PackageOffers WHERE OfferName = N'business basic'")), .MSOfferId = "6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E01", .Quantity = 3, .UnitPrice = 6, .SubscriptionName = "business basic"}}}
    End Function

    <Fact>
    Public Sub OrdersWithoutAnAgreementTemplateTakeTheMarketsAgreement()
        ' A single order that succeeds; the new subscription's id comes back in AssociatedKey.
        Dim placed = _db.Service().SubscribeO365CSPHosting(Order("olga1"), False)
        Assert.True(placed.ResponseStatus, placed.ResponseMessage)
        ' the stand-in's Microsoft Customer Agreement for the plan's market (US, en-us)
        Assert.Equal("117a77b0-9360-443b-8795-c6dedc750cf9", CStr(_db.Scalar("SELECT MSAgreementTemplateId FROM HB_tblO365Hosting WHERE SubscriptionId = @p0", CInt(placed.AssociatedKey))))

        ' The batch path answers with one response for each order, so Single checks that exactly
        ' one came back.
        Dim batch = _db.Service().SubscribeMultiple({Order("olga2")}, ConfigOptionsFixture.CustomerId, 1, False)
        Assert.True(batch.Single().ResponseStatus, batch.Single().ResponseMessage)

        ' A market with no customer agreement (France) refuses the order.
        _db.Execute("UPDATE HB_tblPackages SET CountryID = 8 WHERE WHMCS_ProdId = 802")
        Try
            ' The missing agreement is reported as a RequiredField response code, not as an
            ' exception.
            Assert.Equal(ResponseCodes.RequiredField, _db.Service().SubscribeO365CSPHosting(Order("olga3"), False).ResponseCode)
            ' The batch path has to refuse the same order in the same way.
            Assert.Equal(ResponseCodes.RequiredField, _db.Service().SubscribeMultiple({Order("olga4")}, ConfigOptionsFixture.CustomerId, 1, False).Single().ResponseCode)
        Finally
            ' Restores country 1 even when an assertion fails, so later tests still order in the
            ' market that has an agreement.
            _db.Execute("UPDATE HB_tblPackages SET CountryID = 1 WHERE WHMCS_ProdId = 802")
        End Try
    End Sub
End Class
