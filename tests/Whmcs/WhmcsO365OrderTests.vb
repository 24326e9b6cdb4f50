Imports System.Xml
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Xunit

''' <summary>
''' WHMCS Microsoft 365 orders (TalriRelService.SubmitWHMCSOrder) against the CSP stand-in of ConfigOptionsFixture:
''' WHMCS product 802 is its Microsoft 365 plan (market: the United States), in payment group 1.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class WhmcsO365OrderTests
    Implements IClassFixture(Of ConfigOptionsFixture)

    ''' <summary>
    ''' Each test gets a new instance of this class, while one ConfigOptionsFixture is shared by all
    ''' of them.
    ''' </summary>
    Private ReadOnly _db As ConfigOptionsFixture

    Public Sub New(db As ConfigOptionsFixture)
        _db = db
        ' The payment group is added only when the table is empty, so later instances don't insert
        ' a second default group.
        If CInt(db.Scalar("SELECT COUNT(*) FROM HB_tblPaymentGroups")) = 0 Then db.Execute("INSERT INTO HB_tblPaymentGroups (CompanyId, PGName, CurrencySymbol, CurrencyCode, IsDefault) VALUES (1, N'Dollars', N'$', N'USD', 1)")
    End Sub

    ''' <summary>
    ''' The WHMCS id goes into the last name and both emails, so each user differs. The zip is the
    ''' parameter the refusal tests vary.
    ''' </summary>
    Private Shared Function User(whmcsId As Integer, zip As String) As Customer
        Return New Customer With {.FirstName = "Una", .LastName = "User" & whmcsId, .CompanyName = "Una Inc", .PassportLogin = "una" & whmcsId & "@example.test", .PrimaryEmail = "una" & whmcsId & "@example.test",
            .WHMCS_UserId = whmcsId, .Address1 = "5th Avenue 1", .City = "New York", .Zip = zip, .Phone = "2125550100", .PhoneCountryCode = "+1", .State = New StateInfo With {.StateName = "New York"},
            .Country = New CountryInfo With {.CountryId = 1}}
    End Function

    <Fact>
    Public Sub AMicrosoft365OrderBuysItsOffersForANewTenant()
        ' A zip of "NY" is refused as Input_Parameters_Missing, with a message that contains
        ' "99999".
        Dim badZip = _db.Service().SubmitWHMCSOrder("9601", "802", "una.example", User(901, "NY"), WhmcsTests.Params("tenantname", "una901"), WhmcsTests.Params("business basic", "5"))
        Assert.Equal(ResponseCodes.Input_Parameters_Missing, badZip.ResponseCode)
        Assert.Contains("99999", badZip.ResponseMessage)
        Dim stateless = User(901, "10001")
        ' An empty StateInfo leaves the state unnamed, and the order is refused as missing its
        ' state.
        stateless.State = New StateInfo()
        Assert.Contains("state is missing", _db.Service().SubmitWHMCSOrder("9603", "802", "una.example", stateless, WhmcsTests.Params("tenantname", "una901"), WhmcsTests.Params("business basic", "5")).ResponseMessage)
        ' The accepted order's AssociatedKey is the new subscription's id, of package type 21.
        Dim placed = _db.Service().SubmitWHMCSOrder("9602", "802", "una.example", User(901, "10001"), WhmcsTests.Params("tenantname", "una901"), WhmcsTests.Params("business basic", "5"))
        Assert.True(placed.ResponseStatus, placed.ResponseMessage)
        Assert.Equal(21, CInt(_db.Scalar("SELECT PackageTypeId FROM HB_tblSubscriptions WHERE Id = @p0", CInt(placed.AssociatedKey))))
        ' the tenant kept with the subscription; its offers queued for the provisioning service with the order
        Assert.Equal(1, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblO365Hosting WHERE SubscriptionId = @p0", CInt(placed.AssociatedKey))))
        ' The queued Provision parameters are XML. The "tenantname" field becomes TenantPrefix,
        ' and the offer's option quantity becomes Quantity.
        Dim queued = CStr(_db.Scalar("SELECT Parameters FROM HB_tblServiceQueue WHERE AccountId = @p0 AND Action = N'Provision'", CInt(placed.AssociatedKey)))
        Assert.Contains("<TenantPrefix>una901</TenantPrefix>", queued)
        Assert.Contains("<Quantity>5</Quantity>", queued)
    End Sub
End Class
