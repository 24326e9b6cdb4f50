Imports System.IO
Imports Xunit

''' <summary>
''' The billing arithmetic of the pages (Helper.UpdateAddonQuantity, Helper.UpdateMiscProductQuantity, Helper.CancelAddon, Helper.HandleProratedBill
''' proration), each change inside one SQL transaction with its invoice, credit, commission and notes.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class BillingTests
    Implements IClassFixture(Of OrdersFixture)

    ''' <summary>
    ''' Calls the Helper billing methods directly and checks their effects by querying the fixture's
    ''' database. Each fact sells its own add-on through SellAddOn, which creates a subscription, a
    ''' sold add-on and an unpaid invoice line running from ten days ago to twenty days ahead. The
    ''' proration therefore always covers twenty remaining days of a monthly cycle. Company settings
    ''' that a test switches off are restored in Finally blocks, even when the call under test
    ''' throws, so the following tests run with the defaults again.
    ''' </summary>
    Private ReadOnly _db As OrdersFixture

    Public Sub New(db As OrdersFixture)
        _db = db
        Dim request As New PanelRequest()
    End Sub

    ''' <summary>The add-on's unit price for the 20 days left of a monthly cycle that starts today.</summary>
    Private Shared Function TwentyDaysOf(price As Double) As Double
        ' Divides by the number of days between today and the same day next month. At 30.00, a
        ' 30-day month gives 20 × 30 / 30 = 20.00, and a 31-day month gives 600 / 31 = 19.35.
        Return Math.Round(20 * price / Date.Today.AddMonths(1).Subtract(Date.Today).Days, 2)
    End Function

    Private Function Mailed(text As String) As Boolean
        Dim folder = "/tmp/talrirel-test-mail"
        ' Finds a mail by scanning the saved .eml files for the text, and returns False when the
        ' folder does not exist.
        Return Directory.Exists(folder) AndAlso Directory.GetFiles(folder, "*.eml").Any(Function(f) File.ReadAllText(f).Contains(text))
    End Function

    <Fact>
    Public Sub AddOnQuantityRaisedThenLoweredWithCredit()
        Dim sale = _db.SellAddOn(2, 30)
        Dim unit = TwentyDaysOf(30)

        ' Raises the quantity from 2 to 5 with the credit flag False, which bills the 3 extra
        ' units for the rest of the cycle.
        Assert.True(Helper.UpdateAddonQuantity(Nothing, sale.SoldAddOnId, 2, 5, 16, sale.SubscriptionId, 1, OrdersFixture.CustomerId, False, "three more", "1", "Mail", "audit", False, CStr(OrdersFixture.AddOnTypeId)))
        ' Takes the highest invoice id among the prorated add-on lines, which is the invoice this
        ' change just wrote rather than the one SellAddOn created.
        Dim raised = CInt(_db.Scalar("SELECT MAX(InvoiceId) FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND PackageTypeId = 15 AND IsProrated = 1", sale.SoldAddOnId))
        ' In a 30-day month the unit price is 20.00, so the invoice amount is 3 × 20.00 = 60.00,
        ' compared to two decimals.
        Assert.Equal(Math.Round(unit * 3, 2), CDbl(_db.Scalar("SELECT Amount FROM HB_tblInvoices WHERE InvoiceId = @p0", raised)), 2)
        Assert.Equal(3, CInt(_db.Scalar("SELECT Quantity FROM HB_tblInvoiceDetails WHERE InvoiceId = @p0", raised)))
        Assert.Equal(unit, CDbl(_db.Scalar("SELECT Price FROM HB_tblInvoiceDetails WHERE InvoiceId = @p0", raised)), 2)

        ' Lowers the quantity from 5 to 3 with the credit flag True, so the 2 units dropped are
        ' credited instead of billed.
        Assert.True(Helper.UpdateAddonQuantity(Nothing, sale.SoldAddOnId, 5, 3, 16, sale.SubscriptionId, 1, OrdersFixture.CustomerId, True, "two less", "1", "Mail", "audit", False, CStr(OrdersFixture.AddOnTypeId)))
        Assert.Equal(3, CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE SoldAddOnId = @p0", sale.SoldAddOnId)))
        ' Two units at the prorated price: 40.00 in a 30-day month.
        Assert.Equal(Math.Round(unit * 2, 2), CDbl(_db.Scalar("SELECT Amount FROM HB_tblCredits WHERE Comments = N'two less'")), 2)
        ' the credit went on the customer's unpaid invoices, oldest first
        Assert.Equal(Math.Round(unit * 2, 2), CDbl(_db.Scalar("SELECT SUM(Amount) FROM HB_tblInvoicePayments WHERE CreditId = (SELECT CreditId FROM HB_tblCredits WHERE Comments = N'two less')")), 2)
        ' One note is written for each of the two quantity changes.
        Assert.Equal(2, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblAddOnNotes WHERE SoldAddOnId = @p0", sale.SoldAddOnId)))
        ' The mail quotes both the old and the new quantity of the second change.
        Assert.True(Mailed("has been changed from 5 to 3"))
    End Sub

    <Fact>
    Public Sub BillingOffWritesZeroAmounts()
        Dim sale = _db.SellAddOn(2, 30)
        ' Turns billing off for company 1 only for this call. The Finally block turns it back on
        ' even if the call throws.
        _db.Execute("UPDATE HB_tblCompanySettings SET BillingOn = 0 WHERE CompanyId = 1")
        Try
            Assert.True(Helper.UpdateAddonQuantity(Nothing, sale.SoldAddOnId, 2, 4, 16, sale.SubscriptionId, 1, OrdersFixture.CustomerId, True, "billing off", "1", "Mail", "audit", False, CStr(OrdersFixture.AddOnTypeId)))
        Finally
            _db.Execute("UPDATE HB_tblCompanySettings SET BillingOn = 1 WHERE CompanyId = 1")
        End Try
        ' An invoice is still written while billing is off, but with zero as both its amount and
        ' its price.
        Dim invoice = CInt(_db.Scalar("SELECT MAX(InvoiceId) FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND IsProrated = 1", sale.SoldAddOnId))
        Assert.Equal(0.0, CDbl(_db.Scalar("SELECT Amount FROM HB_tblInvoices WHERE InvoiceId = @p0", invoice)))
        Assert.Equal(0.0, CDbl(_db.Scalar("SELECT Price FROM HB_tblInvoiceDetails WHERE InvoiceId = @p0", invoice)))
        ' The line's quantity is the difference 4 − 2, while the sold add-on keeps the new total
        ' of 4.
        Assert.Equal(2, CInt(_db.Scalar("SELECT Quantity FROM HB_tblInvoiceDetails WHERE InvoiceId = @p0", invoice)))
        Assert.Equal(4, CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE SoldAddOnId = @p0", sale.SoldAddOnId)))
    End Sub

    <Fact>
    Public Sub AddOnCancelledWithCreditIsQueued()
        Dim sale = _db.SellAddOn(2, 30)
        ' Cancels both of the two units, with a credit.
        Assert.True(Helper.CancelAddon(Nothing, sale.SoldAddOnId, 2, 2, 16, sale.SubscriptionId, 1, OrdersFixture.CustomerId, True, "cancel all", "1", "Mail", "audit"))
        Assert.True(CBool(_db.Scalar("SELECT IsCancelled FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND PackageTypeId = 15", sale.SoldAddOnId)))
        ' 2 × 30.00: the cancellation credits the full invoiced unit price, not the twenty-day
        ' share that TwentyDaysOf computes.
        Assert.Equal(60.0, CDbl(_db.Scalar("SELECT Amount FROM HB_tblCredits WHERE Comments = N'cancel all'")))
        ' The cancellation leaves a pending (Status 0) Cancel entry in the service queue for the
        ' add-on.
        Assert.Equal("Cancel", _db.Scalar("SELECT Action FROM HB_tblServiceQueue WHERE AccountId = @p0 AND PackageTypeId = 15 AND Status = 0", sale.SoldAddOnId))
        Assert.True(CBool(_db.Scalar("SELECT VerifyQuota FROM HB_tblSubscriptions WHERE Id = @p0", sale.SubscriptionId)))
    End Sub

    <Fact>
    Public Sub FailedStepRollsBackTheWholeTransaction()
        ' The add-on's invoice is another company's: the commission step finds no invoice after the
        ' quantity and the credit were written, and every write goes back.
        Dim sale = _db.SellAddOn(3, 30, invoiceCompanyId:=2)
        ' Any exception type is accepted; the assertions below only check what is left in the
        ' database.
        Assert.ThrowsAny(Of Exception)(Function() Helper.CancelAddon(Nothing, sale.SoldAddOnId, 3, 1, 16, sale.SubscriptionId, 1, OrdersFixture.CustomerId, True, "rolled back", "1", "Mail", "audit"))
        Assert.Equal(3, CInt(_db.Scalar("SELECT Quantity FROM HB_tblSoldAddOns WHERE SoldAddOnId = @p0", sale.SoldAddOnId)))
        Assert.Equal(0, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblCredits WHERE Comments = N'rolled back'")))
        ' The subscription was just created with VerifyQuota unset, so it stays False only if that
        ' flag's write was also undone.
        Assert.False(CBool(_db.Scalar("SELECT VerifyQuota FROM HB_tblSubscriptions WHERE Id = @p0", sale.SubscriptionId)))
    End Sub

    <Fact>
    Public Sub AResellersMiscProductRaisedUnderShiftedVatIsInvoicedAsShiftedVat()
        ' A misc product (10.00 a month) of customer 602, the account of reseller company 2.
        _db.Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName) VALUES (602, 1, 2, N'Rex', N'Reseller'); SET IDENTITY_INSERT HB_tblCustomers OFF")
        ' A package of type 2 for company 1. SCOPE_IDENTITY returns its new id.
        Dim package = CInt(_db.Scalar("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName) VALUES (1, 2, N'Support hours'); SELECT CAST(SCOPE_IDENTITY() AS INT)"))
        ' The price row is monthly (cycle 4) at 10.00. The id of that row is what goes into
        ' CycleId below.
        Dim price = CInt(_db.Scalar("INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, Price) VALUES (@p0, 1, 4, 10); SELECT CAST(SCOPE_IDENTITY() AS INT)", package))
        ' The last argument is False, as in the other orders of these tests, and the new account
        ' id comes back in AssociatedKey.
        Dim ordered = _db.Service().SubscribeMiscHosting(New RendaVik.TalriRel.BusinessObjects.Hosting.MiscHosting With {.CustomerId = 602, .PackageId = package, .CycleId = price}, False)
        Assert.True(ordered.ResponseStatus, ordered.ResponseMessage)
        Dim account = CInt(ordered.AssociatedKey)
        ' Shifted VAT for resellers is on only while the quantity changes from 1 to 3.
        _db.Execute("UPDATE HB_tblCompanySettings SET ShiftedVATEnabledForReseller = 1 WHERE CompanyId = 1")
        Try
            Assert.True(Helper.UpdateMiscProductQuantity(Nothing, account, 1, 3, 1, 602, False, "two more", "1", "Support", "audit"))
        Finally
            _db.Execute("UPDATE HB_tblCompanySettings SET ShiftedVATEnabledForReseller = 0 WHERE CompanyId = 1")
        End Try
        ' Takes the newest invoice with a type-2 line for this account, which is the one the
        ' quantity change wrote.
        Assert.True(CBool(_db.Scalar("SELECT IsShiftedVAT FROM HB_tblInvoices WHERE InvoiceId = (SELECT MAX(InvoiceId) FROM HB_tblInvoiceDetails WHERE AccountId = @p0 AND PackageTypeId = 2)", account)))
    End Sub

    <Fact>
    Public Sub ProratedBillForAMidCycleOrder()
        ' Ordered on 16 January, billed on the 1st: 16 of January's 31 days at 31.00 a month, plus the set-up fee;
        ' company 1's markup (10 %) and commission (5 %) taken out of the 16.00.
        Dim bill = Helper.HandleProratedBill(CStr(OrdersFixture.PackageId), "1", 4, 5, 31, 0, 1, New Date(2025, 1, 16))
        ' The next bill date is the first day of the month after the order.
        Assert.Equal(New Date(2025, 2, 1), CDate(bill(1)))
        Assert.Equal(16.0, CDbl(bill(3)))
        ' 16.00 for the remaining days plus the 5.00 set-up fee.
        Assert.Equal(21.0, CDbl(bill(4)))
        ' The markup is taken out first, 16 × 10 / 110 = 1.45, then 5 % of the remaining 14.55 is
        ' 0.73; together they make 2.18.
        Assert.Equal(2.18, CDbl(bill(9)))
    End Sub

End Class
