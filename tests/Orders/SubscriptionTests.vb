Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports Xunit
Imports ServiceActions = RendaVik.TalriRel.BusinessObjects.Hosting.Constants.ServiceActions
Imports ServiceTypes = RendaVik.TalriRel.BusinessObjects.Hosting.Constants.ServiceTypes

''' <summary>
''' Subscriptions, orders and invoices through TalriRelService as the panel calls it (a request with a session and the API
''' user's MPHeader): an Exchange service subscribed, listed, suspended and resumed, switched to another package;
''' its invoice read back with its lines; an add-on sold on it; a card saved, listed and deleted.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class SubscriptionTests
    Implements IClassFixture(Of OrdersFixture)

    ''' <summary>
    ''' Calls TalriRelService the way the panel does, using the fixture's authenticated service
    ''' client, and checks the results in the database and in the directory agent's store.
    ''' SubscribeExchange builds an Exchange order for the fixture's customer and package at its
    ''' monthly price row, optionally with a hosted organisation. Each fact subscribes its own
    ''' domain, so the facts do not share a subscription. The facts cover listing and provisioning,
    ''' refused orders, the suspend/resume/cancel cycle, package switches, invoices with their
    ''' add-ons and resources, and the save, list and delete cycle of a credit card.
    ''' </summary>
    Private ReadOnly _db As OrdersFixture

    Public Sub New(db As OrdersFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' CycleId takes the id of the package's price row, not a cycle number. An organisation is
    ''' attached only when a name is given.
    ''' </summary>
    Private Function SubscribeExchange(domain As String, Optional organisation As String = Nothing) As ResponseArguments
        Dim order As New SaaSHosting.ExchangeHosting With {
            .CustomerId = OrdersFixture.CustomerId, .PackageId = OrdersFixture.PackageId, .CycleId = _db.PackagePriceId, .DomainName = domain}
        If organisation IsNot Nothing Then order.OU = New SaaSHosting.OrganizationalUnit With {.OrganizationName = organisation}
        Return _db.Service().SubscribeExchangeHosting(order, True)
    End Function

    <Fact>
    Public Sub ExchangeServiceSubscribedThenListed()
        ' This is the only call that names an organisation, which the agent store is expected to
        ' receive.
        Dim subscribed = SubscribeExchange("buyer.example", "Buyer Mail")
        Assert.True(subscribed.ResponseStatus, subscribed.ResponseMessage)
        Dim hostingId = CInt(subscribed.AssociatedKey)

        Dim listed = _db.Service().GetSubscriptionsByCriteria(New SubscriptionCriteria With {.CustomerId = OrdersFixture.CustomerId, .ServiceTypeId = ServiceTypes.Exchange})
        Dim mine = Assert.Single(listed, Function(s) s.HostingId = hostingId)
        ' The listed name is the package name followed by "for" and the domain.
        Assert.Equal("Mail Basic for buyer.example", mine.SubscriptionName)
        ' The subscription stays pending because provisioning has only been queued.
        Assert.True(mine.IsPending)
        Assert.Contains(_db.Service().GetAllSubscriptions(), Function(s) s.HostingId = hostingId)
        ' provisioning queued with the order; the hosted organisation made on the directory servers
        Assert.Contains("<DomainName>buyer.example</DomainName>", CStr(_db.Scalar("SELECT Parameters FROM HB_tblServiceQueue WHERE AccountId = @p0 AND Action = N'Provision'", hostingId)))
        Assert.Equal(1, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblHostedOrganizations WHERE SubscriptionId = @p0 AND OrganizationName = N'Buyer Mail'", hostingId)))
        Assert.Contains("Buyer Mail", _db.AgentStore())
        ' a first month of 30.00, with company 1's income on it: its markup taken out (30 x 10 / 110 = 2.73) and 5 % of the rest (1.36)
        Dim invoiceId = CInt(_db.Scalar("SELECT InvoiceId FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND PackageTypeId = 16", hostingId))
        Assert.Equal(30.0, CDbl(_db.Scalar("SELECT Amount FROM HB_tblInvoices WHERE InvoiceId = @p0", invoiceId)))
        ' The commission row holds the sum of the two parts, 2.73 + 1.36 = 4.09.
        Assert.Equal(4.09, CDbl(_db.Scalar("SELECT Amount FROM HB_tblResellerCommissions WHERE InvoiceId = @p0", invoiceId)))
    End Sub

    <Fact>
    Public Sub OrdersTheCompanyDoesNotSellAreRefused()
        ' Customer 1234 is not one of the caller's customers, so the order is refused with
        ' CustomerIdsNotValid.
        Dim otherCustomer = _db.Service().SubscribeExchangeHosting(New SaaSHosting.ExchangeHosting With {
            .CustomerId = 1234, .PackageId = OrdersFixture.PackageId, .CycleId = _db.PackagePriceId}, False)
        Assert.Equal(ResponseCodes.CustomerIdsNotValid, otherCustomer.ResponseCode)
        ' A Lync order naming the Exchange package is refused as InvalidPackage.
        Dim wrongType = _db.Service().SubscribeLyncHosting(New SaaSHosting.LyncHosting With {
            .CustomerId = OrdersFixture.CustomerId, .PackageId = OrdersFixture.PackageId, .CycleId = _db.PackagePriceId}, False)
        Assert.Equal(ResponseCodes.InvalidPackage, wrongType.ResponseCode)
        ' With a wrong password, even a plain read throws instead of returning a response code.
        Assert.Throws(Of RendaVik.TalriRel.BusinessObjects.Hosting.AuthenticationException)(Function() _db.Service(password:="wrong").GetAllSubscriptions())
    End Sub

    <Fact>
    Public Sub SuspendedThenResumed()
        Dim hostingId = CInt(SubscribeExchange("suspend.example").AssociatedKey)
        Dim suspended = _db.Service().UpdateSubscriptionStatus(hostingId, ServiceTypes.Exchange, ServiceActions.Suspend, "late payment", False)
        Assert.True(suspended.ResponseStatus, suspended.ResponseMessage)
        Assert.True(CBool(_db.Scalar("SELECT IsSuspended FROM HB_tblSubscriptions WHERE Id = @p0", hostingId)))
        ' Suspending an already suspended subscription returns NoChangesToApply. The queue count
        ' below checks that it queued nothing either.
        Assert.Equal(ResponseCodes.NoChangesToApply, _db.Service().UpdateSubscriptionStatus(hostingId, ServiceTypes.Exchange, ServiceActions.Suspend, "", False).ResponseCode)

        Assert.True(_db.Service().UpdateSubscriptionStatus(hostingId, ServiceTypes.Exchange, ServiceActions.UnSuspend, "paid", False).ResponseStatus)
        Assert.False(CBool(_db.Scalar("SELECT IsSuspended FROM HB_tblSubscriptions WHERE Id = @p0", hostingId)))
        ' The joined string holds both names only when each action was queued exactly once.
        Assert.Equal("Suspend,UnSuspend", String.Join(",", {"Suspend", "UnSuspend"}.Where(
            Function(a) CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblServiceQueue WHERE AccountId = @p0 AND Action = @p1", hostingId, a)) = 1)))

        ' cancelled with credit: the unused days of the month come back to the customer
        Dim cancelled = _db.Service().UpdateSubscriptionStatus(hostingId, ServiceTypes.Exchange, ServiceActions.Cancel, "no longer needed", True)
        Assert.True(cancelled.ResponseStatus, cancelled.ResponseMessage)
        ' The number of days from today to the same day next month.
        Dim days = Date.Today.AddMonths(1).Subtract(Date.Today).Days
        ' The subscription was created today, so the whole cycle is unused: days × 30 / days =
        ' 30.00, the full month.
        Assert.Equal(Math.Round(days * 30.0 / days, 2), CDbl(_db.Scalar("SELECT Amount FROM HB_tblCredits WHERE Comments = N'no longer needed'")), 2)
    End Sub

    <Fact>
    Public Sub SwitchedToAnotherPackage()
        Dim hostingId = CInt(SubscribeExchange("switch.example").AssociatedKey)
        ' Switches to package 3 on cycle 4. The queue entry's id comes back in AssociatedKey.
        Dim switched = _db.Service().SwitchSubscriptionPackage(hostingId, ServiceTypes.Exchange, 3, 4, "more space")
        Assert.True(switched.ResponseStatus, switched.ResponseMessage)
        Assert.Equal(3, CInt(_db.Scalar("SELECT PackageId FROM HB_tblServiceQueue WHERE QueueId = @p0 AND Action = N'SwitchPackage' AND AccountId = @p1", CInt(switched.AssociatedKey), hostingId)))
    End Sub

    <Fact>
    Public Sub InvoiceReadWithItsLines()
        Dim hostingId = CInt(SubscribeExchange("invoice.example").AssociatedKey)
        ' Sells 2 units of the 10.00 add-on on the new subscription, on its monthly price row.
        Dim addOn = _db.Service().SubscribeAddOnHosting(New AddOnHosting With {
            .CustomerId = OrdersFixture.CustomerId, .AddOnId = OrdersFixture.AddOnTypeId, .AddOnQuantity = 2, .CycleId = _db.AddOnPriceId,
            .LinkedSubscriptionId = hostingId, .LinkedServiceType = ServiceTypes.Exchange}, False)
        Assert.True(addOn.ResponseStatus, addOn.ResponseMessage)

        Dim invoices = _db.Service().GetInvoicesByCustomer(OrdersFixture.CustomerId)
        Dim addOnInvoice = CInt(_db.Scalar("SELECT InvoiceId FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND PackageTypeId = 15", CInt(addOn.AssociatedKey)))
        ' GetInvoicesByCustomer returns invoice ids as strings.
        Assert.Contains(CStr(addOnInvoice), invoices)
        Dim invoice = _db.Service().GetInvoiceDetail(addOnInvoice)
        Dim line = Assert.Single(invoice.Items)
        Assert.Equal("Extra mailbox", line.Description)
        Assert.Equal(2, line.Quantity)
        ' 2 × 10.00 = 20.00. Nothing has been paid yet, so the due amount equals the invoice
        ' amount.
        Assert.Equal(20.0, invoice.Amount)
        Assert.Equal(20.0, invoice.DueAmount)
        Assert.Equal("Unpaid", invoice.StatusName)
        ' An unknown invoice id gives Nothing, not an exception.
        Assert.Null(_db.Service().GetInvoiceDetail(999999))
        ' The service type is passed as the string "16", the package type of the Exchange package.
        Assert.Equal(2, Assert.Single(_db.Service().GetSubscriptionAddons("16", CStr(hostingId))).Quantity)
        Assert.Equal(CInt(ServiceTypes.Exchange), _db.Service().GetSoldAddonDetail(addOn.AssociatedKey).ServiceTypeId)
        ' A resource row for the subscription with 5 units, which both the usage and the
        ' assigned-resources calls report.
        _db.Execute("INSERT INTO HB_tblSubscriptionResources (SubscriptionId, ResourceId, Quantity) VALUES (@p0, 285, 5)", hostingId)
        Assert.Equal(5, Assert.Single(_db.Service().GetSubscriptionUsage("16", CStr(hostingId), "")).Allocated)
        Assert.Equal(5, Assert.Single(_db.Service().GetSubscriptionAssignedResources("16", CStr(hostingId))).Quantity)

        ' The same subscription and add-on sold by another company are none of the caller's business.
        _db.Execute("UPDATE HB_tblSubscriptions SET CompanyId = 2 WHERE Id = @p0; UPDATE HB_tblSoldAddOns SET CompanyId = 2 WHERE AccountId = @p0", hostingId)
        ' Once the rows belong to company 2, the add-on and resource calls return empty or Nothing
        ' instead of failing.
        Assert.Empty(_db.Service().GetSubscriptionAddons("16", CStr(hostingId)))
        Assert.Null(_db.Service().GetSoldAddonDetail(addOn.AssociatedKey))
        Assert.Empty(_db.Service().GetSubscriptionUsage("16", CStr(hostingId), ""))
        Assert.Empty(_db.Service().GetSubscriptionAssignedResources("16", CStr(hostingId)))
    End Sub

    <Fact>
    Public Sub CardSavedListedAndDeleted()
        Dim card As New CreditCardInfo With {
            .CustomerId = OrdersFixture.CustomerId, .CardType = "Visa", .CardHolderName = "Ann Buyer", .CardNumber = "4111 1111 1111 1111",
            .ExpiryMonth = 12, .ExpiryYear = Date.Today.Year + 2, .IsDefault = True}
        ' A card id of 0 saves a new card.
        Dim saved = _db.Service().SaveCreditCard(0, card)
        Assert.True(saved.ResponseStatus, saved.ResponseMessage)
        Dim cardId = CInt(saved.AssociatedKey)
        ' The stored number is encrypted and holds the digits without their spaces.
        Assert.Equal("4111111111111111", RendaVik.TalriRel.Utility.Utility.Decrypt(CStr(_db.Scalar("SELECT EncryptedCardNumber FROM HB_tblCreditCards WHERE CardId = @p0", cardId))))

        Dim listed = Assert.Single(_db.Service().GetFilteredCreditCards(New CreditCardInfo.FilterCreteria With {.CustomerId = OrdersFixture.CustomerId}))
        ' Listings show only the last four digits; the rest are masked with X.
        Assert.Equal("XXXXXXXXXXXX1111", listed.CardNumber)
        Assert.Contains(_db.Service().GetAllCreditCards(), Function(c) c.CardId = cardId)
        ' An unknown card is not changed, and the default card it would clear stays the default.
        Assert.Equal(ResponseCodes.Record_Not_Found, _db.Service().SaveCreditCard(cardId + 1000, card).ResponseCode)
        Assert.True(CBool(_db.Scalar("SELECT IsDefault FROM HB_tblCreditCards WHERE CardId = @p0", cardId)))

        card.CardNumber = "4111 1111 1111 1112"
        ' The same card with its last digit changed is refused as InvalidValue, after the original
        ' number was accepted.
        Assert.Equal(ResponseCodes.InvalidValue, _db.Service().SaveCreditCard(0, card).ResponseCode)
        Assert.True(_db.Service().DeleteCreditCard(cardId).ResponseStatus)
        ' After deletion, the customer has no cards left.
        Assert.Empty(_db.Service().GetFilteredCreditCards(New CreditCardInfo.FilterCreteria With {.CustomerId = OrdersFixture.CustomerId}))
    End Sub

End Class
