Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' A SEPA direct-debit mandate completed from the bank's return (Helper.ParseSEPAResponse) against the
''' gateways' stand-in, which refuses every mandate unless the test accepts it.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class PaymentTests
    Implements IClassFixture(Of OrdersFixture)

    ''' <summary>
    ''' Completes a SEPA direct-debit mandate the way the bank's return page does. The test first
    ''' creates a mandate at the gateway and then calls Helper.ParseSEPAResponse with its
    ''' transaction id. ParseSEPAResponse reads its request values from Session("SEPAParams") of the
    ''' current PanelRequest, so that session entry must be set before every call. The first call is
    ''' refused: it throws, marks the mandate failed and leaves the invoice unpaid. After the test
    ''' accepts the payment at the gateway, the same call sets its ByRef flag and records the
    ''' mandate as accepted, together with the debtor's IBAN.
    ''' </summary>
    Private ReadOnly _db As OrdersFixture

    Public Sub New(db As OrdersFixture)
        _db = db
    End Sub

    ''' <summary>The SEPA page's request as it keeps it in Session("SEPAParams"), its values joined by "×".</summary>
    Private Shared Function SepaParams(mandate As JObject, invoiceId As Integer) As String
        ' There are 21 slots, and those left unset stay empty. Every index has to match the
        ' position where ParseSEPAResponse expects that value after splitting on "×".
        Dim values = Enumerable.Repeat("", 21).ToArray()
        values(0) = "creditor-key" : values(2) = "50.00" : values(3) = "entrance" : values(4) = "nl" : values(5) = "BANKNL2A"
        ' The authentication URL, mandate id and transaction id are copied from the gateway's
        ' answer, so the session refers to the mandate that was actually created.
        values(8) = CStr(mandate("issuerAuthenticationUrl")) : values(9) = CStr(mandate("eMandateId")) : values(10) = CStr(mandate("transactionId"))
        values(11) = CStr(OrdersFixture.CustomerId) : values(12) = "P-" & invoiceId : values(13) = "0" : values(15) = "1" : values(16) = "1"
        ' The invoice id goes at position 17. The amount 50.00 at positions 2 and 18 matches both
        ' the invoice amount and the mandate's maxAmount.
        values(17) = CStr(invoiceId) : values(18) = "50.00" : values(19) = "1" : values(20) = "http://127.0.0.1/pay.aspx"
        Return String.Join("×", values)
    End Function

    <Fact>
    Public Sub DeclinedMandateLeavesTheInvoiceUnpaid()
        Dim invoice = CInt(_db.Scalar("INSERT INTO HB_tblInvoices (CompanyId, CustomerId, Amount, InvoiceDate, PGID) VALUES (1, @p0, 50, GETDATE(), 1); " &
                                      "SELECT CAST(SCOPE_IDENTITY() AS INT)", OrdersFixture.CustomerId))
        Dim mandate = _db.Gateway("sepa/mandates", New JObject From {{"publicKey", "creditor-key"}, {"maxAmount", "50.00"}, {"purchaseId", "P-" & invoice}})
        Dim request As New PanelRequest()
        request.Session("SEPAParams") = SepaParams(mandate, invoice)
        Dim again As Boolean
        ' The return status says Success, but the gateway still refuses the mandate, so the call
        ' throws anyway.
        Assert.ThrowsAny(Of Exception)(Sub() Helper.ParseSEPAResponse("Success", CStr(mandate("transactionId")), again))
        Assert.True(CBool(_db.Scalar("SELECT IsFailed FROM HB_tblSEPAMandates WHERE EMandateId = @p0", CStr(mandate("eMandateId")))))
        Assert.Equal(0, CInt(_db.Scalar("SELECT Status FROM HB_tblInvoices WHERE InvoiceId = @p0", invoice)))
        Assert.Equal(0.0, CDbl(_db.Scalar("SELECT PaidAmount FROM HB_tblInvoices WHERE InvoiceId = @p0", invoice)))

        ' Only the test's own call makes the debtor's bank accept it.
        _db.Gateway("test/pay", New JObject From {{"id", mandate("transactionId")}, {"debtorIban", "NL91ABNA0417164300"}, {"debtorAccountName", "Ann Buyer"}})
        ' The session entry is written again before the second call, so that call reads the same
        ' values whatever the first call left behind.
        request.Session("SEPAParams") = SepaParams(mandate, invoice)
        Helper.ParseSEPAResponse("Success", CStr(mandate("transactionId")), again)
        ' The ByRef argument is set to True once the mandate is accepted.
        Assert.True(again)
        Assert.True(CBool(_db.Scalar("SELECT IsAccepted FROM HB_tblSEPAMandates WHERE EMandateId = @p0", CStr(mandate("eMandateId")))))
        Assert.Equal("NL91ABNA0417164300", _db.Scalar("SELECT DebtorIBAN FROM HB_tblSEPAMandates WHERE EMandateId = @p0", CStr(mandate("eMandateId"))))
    End Sub

End Class
