Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Invoices (HB_tblInvoices) and their lines (HB_tblInvoiceDetails), credits, the payments that
    ''' apply credits to invoices, payment groups (currencies) and reseller commissions.
    ''' </summary>
    ''' <remarks>
    ''' The functions that take a SqlCommand write on the caller's connection and transaction, so a
    ''' caller can raise an invoice, its lines, a credit and a commission in one transaction.
    ''' An invoice's Amount includes its tax; PaidAmount is what credits and payments have settled.
    ''' Invoice status: 0 unpaid, 1 paid, 2 partly paid, 3 cancelled.
    ''' </remarks>
    Public Class Billing

        Friend Const InvoiceUnpaid As Integer = 0
        Friend Const InvoicePaid As Integer = 1
        Friend Const InvoicePartlyPaid As Integer = 2
        Friend Const InvoiceCancelled As Integer = 3

#Region "Payment groups"

        ''' <summary>
        ''' The payment group (HB_tblPaymentGroups: PGID, CompanyId, PGName, CurrencySymbol, CurrencyCode).
        ''' </summary>
        Public Shared Function GetPaymentGroupInfo(ByVal Cmd As SqlCommand, ByVal PGID As Object) As SqlDataReader
            Return General.ReadRowById(Cmd, "HB_tblPaymentGroups", "PGID", PGID)
        End Function

        ''' <summary>
        ''' The payment groups a catalogue item is priced in, each once: PGID, PGName, CurrencySymbol,
        ''' CurrencyCode and IsDefault, the default group first. PriceTable and KeyColumn are the data
        ''' layer's own constant names of the item's price table (with a PGID column) and key, never
        ''' caller text.
        ''' </summary>
        Friend Shared Function GetPricedPaymentGroups(ByVal PriceTable As String, ByVal KeyColumn As String, ByVal Id As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT pg.PGID, pg.PGName, pg.CurrencySymbol, pg.CurrencyCode, pg.IsDefault FROM HB_tblPaymentGroups pg " &
                "WHERE pg.PGID IN (SELECT PGID FROM " & PriceTable & " WHERE " & KeyColumn & " = @Id) " &
                "ORDER BY pg.IsDefault DESC, pg.PGID",
                General.Param("@Id", General.ToInt(Id)))
        End Function

#End Region

#Region "Package prices"

        ''' <summary>
        ''' One price of a package (HB_tblPackagePrices), by its id (the value of the package's cycle
        ''' pickers, which callers hold as "CycleId"): PackagePriceId, PackageId, PGID, CycleId (the
        ''' billing cycle it is charged per: 4 monthly, 8 yearly, 18 one-time…), SetupPrice, Price and
        ''' PercentageDiscount. Only prices of packages the company sells are found: its own packages
        ''' and its parent company's. No row otherwise.
        ''' </summary>
        Public Shared Function GetPackagePrice(ByVal PackagePriceId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT pp.PackagePriceId, pp.PackageId, pp.PGID, pp.CycleId, pp.SetupPrice, pp.Price, pp.PercentageDiscount " &
                "FROM HB_tblPackagePrices pp INNER JOIN HB_tblPackages p ON p.PackageId = pp.PackageId " &
                "WHERE pp.PackagePriceId = @PackagePriceId AND (p.CompanyId = @CompanyId OR " &
                "p.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))",
                General.Param("@PackagePriceId", General.ToInt(PackagePriceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "Invoices"

        ''' <summary>
        ''' The invoice of a company, with its payment group's CurrencySymbol and CurrencyCode.
        ''' </summary>
        Public Shared Function GetInvoice(ByVal InvoiceId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetInvoice(Nothing, InvoiceId, CompanyId)
        End Function

        ''' <summary>
        ''' The invoice of a company, read on the caller's command when Cmd is given.
        ''' </summary>
        Public Shared Function GetInvoice(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT i.*, pg.CurrencySymbol, pg.CurrencyCode FROM HB_tblInvoices i " &
                "LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = i.PGID " &
                "WHERE i.InvoiceId = @InvoiceId AND i.CompanyId = @CompanyId",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The invoice line that currently bills a subscription or sold add-on: the regular (not
        ''' prorated), not cancelled line of the package type and account that runs latest, on an invoice
        ''' that is not cancelled. Columns: Id, InvoiceId, CycleId, InvoicedFromDate, InvoicedToDate,
        ''' OInvoicedItemPrice, OInvoicedItemPercentageDiscount, Quantity, CycleQuantity (the cycles the
        ''' line bills), CurrentTotal (one unit for one cycle: the line's TotalAmount)… and the invoice's PGID.
        ''' </summary>
        Public Shared Function GetCurrentInvoiceDetail(ByVal PackageTypeId As Object, ByVal AccountId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 d.*, d.TotalAmount AS CurrentTotal, i.PGID FROM HB_tblInvoiceDetails d " &
                "INNER JOIN HB_tblInvoices i ON i.InvoiceId = d.InvoiceId " &
                "WHERE d.PackageTypeId = @PackageTypeId AND d.AccountId = @AccountId AND d.IsProrated = 0 AND d.IsCancelled = 0 AND i.Status <> @Cancelled " &
                "ORDER BY d.InvoicedToDate DESC, d.Id DESC",
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                General.Param("@AccountId", General.ToInt(AccountId)),
                General.Param("@Cancelled", InvoiceCancelled))
        End Function

        ''' <summary>
        ''' Raises an invoice and returns its id as a String.
        ''' </summary>
        ''' <param name="InvoiceTypeId">The kind of invoice ("2": raised by a change to a subscription).</param>
        ''' <param name="Amount">The total, tax included.</param>
        ''' <param name="Status">"0" unpaid, "1" paid, "2" partly paid, "3" cancelled.</param>
        ''' <param name="SendEmail">Whether the invoice e-mail is to be sent.</param>
        ''' <param name="IsSystemGenerated">Raised by the panel rather than typed in by staff.</param>
        ''' <param name="ServiceDate">The day the invoiced service starts (a Date or date text).</param>
        ''' <param name="IsShiftedVAT">Tax shifted to the buyer (reverse charge): the invoice carries no tax.</param>
        Public Shared Function InsertInvoice(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                             ByVal InvoiceTypeId As Object, ByVal Amount As Double,
                                             ByVal TaxType As Object, ByVal TaxRate As Object, ByVal InvoiceDate As Date,
                                             ByVal Status As Object, ByVal SendEmail As Boolean, ByVal PGID As Object,
                                             ByVal Notes As String, ByVal EmployeeId As Object, ByVal IsSystemGenerated As Boolean,
                                             ByVal Tax2Type As Object, ByVal Tax2Rate As Object, ByVal ServiceDate As Object,
                                             ByVal IsShiftedVAT As Boolean) As String
            Dim statusId As Integer = General.ToInt(Status)
            Dim paid As Double = If(statusId = InvoicePaid, Amount, 0)
            Dim id As Integer = General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblInvoices (CompanyId, CustomerId, InvoiceTypeId, Amount, PaidAmount, TaxType, TaxRate, Tax2Type, Tax2Rate, " &
                "InvoiceDate, ServiceDate, Status, SendEmail, PGID, Notes, EmployeeId, IsSystemGenerated, IsShiftedVAT, CreatedDate) " &
                "VALUES (@CompanyId, @CustomerId, @InvoiceTypeId, @Amount, @PaidAmount, @TaxType, @TaxRate, @Tax2Type, @Tax2Rate, " &
                "@InvoiceDate, @ServiceDate, @Status, @SendEmail, @PGID, @Notes, @EmployeeId, @IsSystemGenerated, @IsShiftedVAT, GETDATE())",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@InvoiceTypeId", General.ToInt(InvoiceTypeId)),
                General.Param("@Amount", Math.Round(Amount, 2)),
                General.Param("@PaidAmount", Math.Round(paid, 2)),
                General.Param("@TaxType", General.ToText(TaxType)),
                General.Param("@TaxRate", ToDouble(TaxRate)),
                General.Param("@Tax2Type", General.ToText(Tax2Type)),
                General.Param("@Tax2Rate", ToDouble(Tax2Rate)),
                General.Param("@InvoiceDate", InvoiceDate),
                General.Param("@ServiceDate", General.ToDate(ServiceDate)),
                General.Param("@Status", statusId),
                General.Param("@SendEmail", SendEmail),
                General.Param("@PGID", General.ToInt(PGID)),
                General.Param("@Notes", If(Notes, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@IsSystemGenerated", IsSystemGenerated),
                General.Param("@IsShiftedVAT", IsShiftedVAT))
            Return id.ToString()
        End Function

        ''' <summary>
        ''' Records a change to an invoice in its history (HB_tblInvoiceLogs).
        ''' </summary>
        Public Shared Sub InsertInvoice_Log(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object,
                                            ByVal Amount As Double, ByVal Status As Object, ByVal EmployeeId As Object, ByVal Comments As String)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblInvoiceLogs (InvoiceId, CompanyId, Amount, Status, EmployeeId, Comments, LogDate) " &
                "VALUES (@InvoiceId, @CompanyId, @Amount, @Status, @EmployeeId, @Comments, GETDATE())",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@Amount", Math.Round(Amount, 2)),
                General.Param("@Status", General.ToInt(Status)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@Comments", If(Comments, String.Empty)))
        End Sub

        ''' <summary>
        ''' Adds a line to an invoice and returns the line's id as a String.
        ''' </summary>
        ''' <param name="AccountId">The subscription (or sold add-on) the line bills.</param>
        ''' <param name="PackageTypeId">Its package type ("15" for add-ons).</param>
        ''' <param name="ItemId">The sold package or add-on billed.</param>
        ''' <param name="IsProrated">A one-off part-period line rather than the regular billing of the account.</param>
        ''' <param name="CycleId">The billing cycle ("18": one-off).</param>
        ''' <param name="IsSetupFeeInvoiced">The line includes the set-up fee.</param>
        ''' <param name="ParentDetailId">The line this one adjusts (0: none).</param>
        ''' <param name="IsRecurring">The line's item renews with the account.</param>
        ''' <param name="OInvoicedItemPrice">The unit price before discount.</param>
        ''' <param name="OInvoicedItemPercentageDiscount">The unit price's discount in percent.</param>
        ''' <param name="Quantity">The units billed.</param>
        Public Shared Function InsertInvoiceDetail(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object,
                                                   ByVal AccountId As Object, ByVal PackageTypeId As Object, ByVal ItemId As Object,
                                                   ByVal SetupFee As Double, ByVal Price As Double, ByVal PercentageDiscount As Double,
                                                   ByVal Amount As Double, ByVal TotalAmount As Double,
                                                   ByVal InvoicedFromDate As Object, ByVal InvoicedToDate As Object,
                                                   ByVal IsProrated As Boolean, ByVal CycleId As Object, ByVal IsSetupFeeInvoiced As Boolean,
                                                   ByVal ParentDetailId As Object, ByVal IsRecurring As Boolean,
                                                   ByVal OInvoicedItemPrice As Double, ByVal OInvoicedItemPercentageDiscount As Double,
                                                   ByVal OInvoicedItemAmount As Double, ByVal OInvoicedItemTotal As Double,
                                                   ByVal Quantity As Integer) As String
            Dim id As Integer = General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblInvoiceDetails (InvoiceId, CompanyId, AccountId, PackageTypeId, ItemId, SetupFee, Price, PercentageDiscount, " &
                "Amount, TotalAmount, InvoicedFromDate, InvoicedToDate, IsProrated, CycleId, IsSetupFeeInvoiced, ParentDetailId, IsRecurring, " &
                "OInvoicedItemPrice, OInvoicedItemPercentageDiscount, OInvoicedItemAmount, OInvoicedItemTotal, Quantity, CreatedDate) " &
                "VALUES (@InvoiceId, @CompanyId, @AccountId, @PackageTypeId, @ItemId, @SetupFee, @Price, @PercentageDiscount, " &
                "@Amount, @TotalAmount, @InvoicedFromDate, @InvoicedToDate, @IsProrated, @CycleId, @IsSetupFeeInvoiced, @ParentDetailId, @IsRecurring, " &
                "@OInvoicedItemPrice, @OInvoicedItemPercentageDiscount, @OInvoicedItemAmount, @OInvoicedItemTotal, @Quantity, GETDATE())",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@AccountId", General.ToInt(AccountId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                General.Param("@ItemId", General.ToInt(ItemId)),
                General.Param("@SetupFee", Math.Round(SetupFee, 2)),
                General.Param("@Price", Math.Round(Price, 2)),
                General.Param("@PercentageDiscount", PercentageDiscount),
                General.Param("@Amount", Math.Round(Amount, 2)),
                General.Param("@TotalAmount", Math.Round(TotalAmount, 2)),
                General.Param("@InvoicedFromDate", General.ToDate(InvoicedFromDate)),
                General.Param("@InvoicedToDate", General.ToDate(InvoicedToDate)),
                General.Param("@IsProrated", IsProrated),
                General.Param("@CycleId", General.ToInt(CycleId)),
                General.Param("@IsSetupFeeInvoiced", IsSetupFeeInvoiced),
                General.Param("@ParentDetailId", General.ToInt(ParentDetailId)),
                General.Param("@IsRecurring", IsRecurring),
                General.Param("@OInvoicedItemPrice", Math.Round(OInvoicedItemPrice, 2)),
                General.Param("@OInvoicedItemPercentageDiscount", OInvoicedItemPercentageDiscount),
                General.Param("@OInvoicedItemAmount", Math.Round(OInvoicedItemAmount, 2)),
                General.Param("@OInvoicedItemTotal", Math.Round(OInvoicedItemTotal, 2)),
                General.Param("@Quantity", Quantity))
            Return id.ToString()
        End Function

        ''' <summary>
        ''' Records a change to an invoice line in its history (HB_tblInvoiceDetailLogs).
        ''' </summary>
        Public Shared Sub InsertInvoiceDetail_Log(ByVal Cmd As SqlCommand, ByVal InvoiceDetailId As Object, ByVal Amount As Double,
                                                  ByVal Comments As String, ByVal EmployeeId As Object, ByVal IsDeleted As Boolean)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblInvoiceDetailLogs (InvoiceDetailId, Amount, Comments, EmployeeId, IsDeleted, LogDate) " &
                "VALUES (@InvoiceDetailId, @Amount, @Comments, @EmployeeId, @IsDeleted, GETDATE())",
                General.Param("@InvoiceDetailId", General.ToInt(InvoiceDetailId)),
                General.Param("@Amount", Math.Round(Amount, 2)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@IsDeleted", IsDeleted))
        End Sub

        ''' <summary>
        ''' Copies an invoice line, as it now stands, into the archive of lines
        ''' (HB_tblInvoiceDetailsArchive) that offline payments are matched against.
        ''' </summary>
        Public Shared Sub UpdateInvoiceDetailArchive(ByVal Cmd As SqlCommand, ByVal InvoiceDetailId As Object, ByVal CompanyId As Object)
            Const columns As String = "InvoiceId, CompanyId, AccountId, PackageTypeId, ItemId, SetupFee, Price, PercentageDiscount, " &
                "Amount, TotalAmount, InvoicedFromDate, InvoicedToDate, IsProrated, CycleId, IsSetupFeeInvoiced, ParentDetailId, IsRecurring, " &
                "OInvoicedItemPrice, OInvoicedItemPercentageDiscount, OInvoicedItemAmount, OInvoicedItemTotal, Quantity"
            Dim id As Integer = General.ToInt(InvoiceDetailId)
            Dim company As Integer = General.ToInt(CompanyId)
            General.ExecuteNonQuery(Cmd,
                "DELETE FROM HB_tblInvoiceDetailsArchive WHERE InvoiceDetailId = @InvoiceDetailId AND CompanyId = @CompanyId",
                General.Param("@InvoiceDetailId", id),
                General.Param("@CompanyId", company))
            Dim copied As Integer = General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblInvoiceDetailsArchive (InvoiceDetailId, " & columns & ", ArchivedDate) " &
                "SELECT Id, " & columns & ", GETDATE() FROM HB_tblInvoiceDetails WHERE Id = @InvoiceDetailId AND CompanyId = @CompanyId",
                General.Param("@InvoiceDetailId", id),
                General.Param("@CompanyId", company))
            If copied = 0 Then
                Throw New DataException("No record found: invoice line " & id & " of company " & company & ".")
            End If
        End Sub

#End Region

#Region "Stored cards"

        ''' <summary>
        ''' A stored payment card of one of the company's customers (HB_tblCreditCards: CardId,
        ''' CustomerId, CardType, CardHolderName, CardNumber — the last four digits —, ExpiryMonth,
        ''' ExpiryYear, IsDefault, IsEnabled). No row when the card is not of the company's customers.
        ''' </summary>
        Public Shared Function GetCreditCardDetail(ByVal CardId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT CardId, CustomerId, CompanyId, CardType, CardHolderName, CardNumber, ExpiryMonth, ExpiryYear, IsDefault, IsEnabled " &
                "FROM HB_tblCreditCards WHERE CardId = @CardId AND CompanyId = @CompanyId",
                General.Param("@CardId", General.ToInt(CardId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' Deletes a stored card. A card that paid invoices is kept for the records of those payments:
        ''' deleting it throws InvalidOperationException (disable it instead).
        ''' </summary>
        Public Shared Sub DelteCreditCards(ByVal CardId As Object)
            Dim id As Integer = General.ToInt(CardId)
            If General.ToInt(General.ExecuteScalar(Nothing, "SELECT COUNT(*) FROM HB_tblInvoicePayments WHERE CardId = @CardId",
                                                   General.Param("@CardId", id))) > 0 Then
                Throw New InvalidOperationException("Card " & id & " paid invoices and is kept for their records.")
            End If
            General.ExecuteNonQuery(Nothing, "DELETE FROM HB_tblCreditCards WHERE CardId = @CardId", General.Param("@CardId", id))
        End Sub

        ''' <summary>
        ''' Offers a stored card for payments again (Enabled True) or no longer; a disabled card is no
        ''' longer the customer's default.
        ''' </summary>
        Public Shared Sub DisableCreditCard(ByVal CardId As Object, ByVal Enabled As Boolean)
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblCreditCards SET IsEnabled = @Enabled, IsDefault = CASE WHEN @Enabled = 1 THEN IsDefault ELSE 0 END WHERE CardId = @CardId",
                General.Param("@Enabled", Enabled), General.Param("@CardId", General.ToInt(CardId)))
        End Sub

#End Region

#Region "Credits and balance"

        ''' <summary>
        ''' Gives a customer a credit (HB_tblCredits) against an invoice; the credit is applied to
        ''' unpaid invoices by ApplyBalanceOnInvoicesOfCustomer. An amount of zero or less records nothing.
        ''' </summary>
        ''' <param name="ReferenceNo">The credit's reference text.</param>
        ''' <param name="IsTaxIncluded">The amount includes tax.</param>
        Public Shared Sub InsertCreditAdjustment(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object,
                                                 ByVal CustomerId As Object, ByVal ReferenceNo As Object, ByVal Amount As Double,
                                                 ByVal CreditDate As Date, ByVal Comments As String, ByVal EmployeeId As Object,
                                                 ByVal IsTaxIncluded As Boolean)
            Dim value As Double = Math.Round(Amount, 2)
            ' Nothing to credit (e.g. a free item): no credit row.
            If value <= 0 Then Return
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblCredits (InvoiceId, CompanyId, CustomerId, ReferenceNo, Amount, RemainingAmount, CreditDate, Comments, EmployeeId, IsTaxIncluded) " &
                "VALUES (@InvoiceId, @CompanyId, @CustomerId, @ReferenceNo, @Amount, @Amount, @CreditDate, @Comments, @EmployeeId, @IsTaxIncluded)",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@ReferenceNo", General.ToText(ReferenceNo)),
                General.Param("@Amount", value),
                General.Param("@CreditDate", CreditDate),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@IsTaxIncluded", IsTaxIncluded))
        End Sub

        ''' <summary>
        ''' Applies the customer's remaining credits to the customer's unpaid and partly paid invoices,
        ''' oldest first, recording each application as a payment (HB_tblInvoicePayments) and updating
        ''' the invoices' PaidAmount and Status and the credits' RemainingAmount.
        ''' </summary>
        Public Shared Sub ApplyBalanceOnInvoicesOfCustomer(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal EmployeeId As Object, ByVal CompanyId As Object)
            Dim customer As Integer = General.ToInt(CustomerId)
            Dim company As Integer = General.ToInt(CompanyId)
            Dim employee As Integer = General.ToInt(EmployeeId)

            Dim credits As DataTable = General.FillTable(Cmd, "Credits",
                "SELECT CreditId, RemainingAmount FROM HB_tblCredits " &
                "WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId AND RemainingAmount > 0 ORDER BY CreditDate, CreditId",
                General.Param("@CustomerId", customer),
                General.Param("@CompanyId", company))
            If credits.Rows.Count = 0 Then Return

            Dim invoices As DataTable = General.FillTable(Cmd, "Invoices",
                "SELECT InvoiceId, Amount, PaidAmount FROM HB_tblInvoices " &
                "WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId AND (Status = @Unpaid OR Status = @PartlyPaid) " &
                "ORDER BY InvoiceDate, InvoiceId",
                General.Param("@CustomerId", customer),
                General.Param("@CompanyId", company),
                General.Param("@Unpaid", InvoiceUnpaid),
                General.Param("@PartlyPaid", InvoicePartlyPaid))

            Dim c As Integer = 0
            Dim creditLeft As Double = If(credits.Rows.Count > 0, ToDouble(credits.Rows(0)("RemainingAmount")), 0)
            For Each invoice As DataRow In invoices.Rows
                Dim due As Double = Math.Round(ToDouble(invoice("Amount")) - ToDouble(invoice("PaidAmount")), 2)
                While due > 0 AndAlso c < credits.Rows.Count
                    If creditLeft <= 0 Then
                        c += 1
                        If c < credits.Rows.Count Then creditLeft = ToDouble(credits.Rows(c)("RemainingAmount"))
                        Continue While
                    End If
                    Dim applied As Double = Math.Round(Math.Min(due, creditLeft), 2)
                    Dim creditId As Integer = CInt(credits.Rows(c)("CreditId"))
                    Dim invoiceId As Integer = CInt(invoice("InvoiceId"))

                    General.ExecuteNonQuery(Cmd,
                        "INSERT INTO HB_tblInvoicePayments (InvoiceId, CreditId, CustomerId, CompanyId, Amount, PaymentDate, EmployeeId, Comments) " &
                        "VALUES (@InvoiceId, @CreditId, @CustomerId, @CompanyId, @Amount, GETDATE(), @EmployeeId, @Comments)",
                        General.Param("@InvoiceId", invoiceId),
                        General.Param("@CreditId", creditId),
                        General.Param("@CustomerId", customer),
                        General.Param("@CompanyId", company),
                        General.Param("@Amount", applied),
                        General.Param("@EmployeeId", employee),
                        General.Param("@Comments", "Credit " & creditId & " applied"))

                    due = Math.Round(due - applied, 2)
                    creditLeft = Math.Round(creditLeft - applied, 2)
                    General.ExecuteNonQuery(Cmd,
                        "UPDATE HB_tblCredits SET RemainingAmount = @RemainingAmount WHERE CreditId = @CreditId",
                        General.Param("@RemainingAmount", creditLeft),
                        General.Param("@CreditId", creditId))
                    General.ExecuteNonQuery(Cmd,
                        "UPDATE HB_tblInvoices SET PaidAmount = Amount - @Due, Status = @Status WHERE InvoiceId = @InvoiceId",
                        General.Param("@Due", due),
                        General.Param("@Status", If(due <= 0, InvoicePaid, InvoicePartlyPaid)),
                        General.Param("@InvoiceId", invoiceId))
                End While
                If c >= credits.Rows.Count Then Exit For
            Next
        End Sub

#End Region

#Region "SEPA mandates"

        ''' <summary>
        ''' Saves a SEPA direct-debit mandate after the debtor came back from the bank
        ''' (HB_tblSEPAMandates): the row with the EMandateId is replaced, or added when there is none.
        ''' With Cmd it is written on the caller's connection and transaction.
        ''' </summary>
        ''' <remarks>
        ''' The SEPA pages keep the request in Session("SEPAParams"), its values joined by "×", in this
        ''' order: 0 PublicKey, 2 MaxAmount, 3 EntranceCode, 4 Language, 5 DebtorBankId, 8
        ''' IssuerAuthenticationUrl, 9 EMandateId, 10 TransactionId, 11 CustomerId, 12 PurchaseId, 13 IsB2B
        ''' (1/0), 14 DebtorIBAN, 15 CompanyId, 16 IsDefault (1/0), 17 InvoiceId, 18 Amount, 19 EmployeeId,
        ''' 20 ReturnUrl (Helper.ParseSEPAResponse passes them here); the debtor, creditor and message
        ''' values come from the gateway's acceptance report.
        ''' </remarks>
        ''' <param name="IsAccepted">"1" when the gateway returned an acceptance report, "0" otherwise.</param>
        ''' <param name="SequenceType">"Rcur" (recurring debits) or "Ooff" (one debit).</param>
        ''' <param name="StatusResponse">The gateway's status answer (JSON), or empty.</param>
        ''' <param name="Status">The status the bank's return address carried.</param>
        ''' <param name="IsFailed">True when no acceptance report came back.</param>
        Public Shared Sub SaveSEPAMandates(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal PublicKey As String,
                                           ByVal DebtorBankId As String, ByVal EMandateId As String, ByVal DebtorReference As String,
                                           ByVal DebtorAccountName As String, ByVal DebtorIBAN As String, ByVal DebtorSignerName As String,
                                           ByVal IsAccepted As String, ByVal IsB2B As Boolean, ByVal EntranceCode As String,
                                           ByVal Language As String, ByVal SequenceType As String, ByVal StatusResponse As String,
                                           ByVal MaxAmount As String, ByVal Status As String, ByVal TransactionId As String,
                                           ByVal IsFailed As Boolean, ByVal IssuerAuthenticationUrl As String, ByVal PurchaseId As String,
                                           ByVal AcceptedDateTime As String, ByVal CompanyId As Object, ByVal CreditorId As String,
                                           ByVal CreditorName As String, ByVal CreditorCountry As String, ByVal EMandateReason As String,
                                           ByVal MandateRequestId As String, ByVal ValidationReference As String, ByVal IsDefault As Boolean,
                                           ByVal InvoiceId As String, ByVal Amount As String, ByVal EmployeeId As String, ByVal ReturnUrl As String,
                                           ByVal MessageId As String, ByVal MessageNameId As String, ByVal OriginalMandateId As String,
                                           ByVal OriginalMessageId As String)
            If String.IsNullOrWhiteSpace(EMandateId) Then
                Throw New ArgumentException("A SEPA mandate needs its EMandateId.", NameOf(EMandateId))
            End If
            Dim columns As String() = {
                "CustomerId", "CompanyId", "PublicKey", "DebtorBankId", "DebtorReference", "DebtorAccountName", "DebtorIBAN",
                "DebtorSignerName", "IsAccepted", "IsB2B", "EntranceCode", "Language", "SequenceType", "StatusResponse", "MaxAmount",
                "Status", "TransactionId", "IsFailed", "IssuerAuthenticationUrl", "PurchaseId", "AcceptedDateTime", "CreditorId",
                "CreditorName", "CreditorCountry", "EMandateReason", "MandateRequestId", "ValidationReference", "IsDefault",
                "InvoiceId", "Amount", "EmployeeId", "ReturnUrl", "MessageId", "MessageNameId", "OriginalMandateId", "OriginalMessageId"}
            Dim values As Object() = {
                General.ToInt(CustomerId), General.ToInt(CompanyId), Text(PublicKey), Text(DebtorBankId), Text(DebtorReference),
                Text(DebtorAccountName), Text(DebtorIBAN), Text(DebtorSignerName), General.ToText(IsAccepted).Trim() = "1", IsB2B,
                Text(EntranceCode), Text(Language), Text(SequenceType), Text(StatusResponse), Text(MaxAmount), Text(Status),
                Text(TransactionId), IsFailed, Text(IssuerAuthenticationUrl), Text(PurchaseId), Text(AcceptedDateTime), Text(CreditorId),
                Text(CreditorName), Text(CreditorCountry), Text(EMandateReason), Text(MandateRequestId), Text(ValidationReference),
                IsDefault, Text(InvoiceId), Text(Amount), Text(EmployeeId), Text(ReturnUrl), Text(MessageId), Text(MessageNameId),
                Text(OriginalMandateId), Text(OriginalMessageId)}

            Dim parameters As New List(Of SqlParameter)
            For i As Integer = 0 To columns.Length - 1
                parameters.Add(General.Param("@" & columns(i), values(i)))
            Next
            parameters.Add(General.Param("@EMandateId", EMandateId.Trim()))

            ' The column names are the fixed list above, never caller text.
            Dim assignments As New List(Of String)
            For Each column As String In columns
                assignments.Add(column & " = @" & column)
            Next
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSEPAMandates SET " & String.Join(", ", assignments) & ", UpdatedDate = GETDATE() WHERE EMandateId = @EMandateId",
                CloneParameters(parameters))
            If changed = 0 Then
                General.ExecuteNonQuery(Cmd,
                    "INSERT INTO HB_tblSEPAMandates (EMandateId, " & String.Join(", ", columns) & ", CreatedDate, UpdatedDate) " &
                    "VALUES (@EMandateId, @" & String.Join(", @", columns) & ", GETDATE(), GETDATE())",
                    CloneParameters(parameters))
            End If
        End Sub

        ''' <summary>
        ''' Fresh copies of parameters (a SqlParameter belongs to one command's collection at a time).
        ''' </summary>
        Private Shared Function CloneParameters(ByVal Parameters As List(Of SqlParameter)) As SqlParameter()
            Dim copies As New List(Of SqlParameter)
            For Each p As SqlParameter In Parameters
                copies.Add(General.Param(p.ParameterName, If(IsDBNull(p.Value), Nothing, p.Value)))
            Next
            Return copies.ToArray()
        End Function

        Private Shared Function Text(ByVal Value As String) As String
            Return If(Value, String.Empty).Trim()
        End Function

#End Region

#Region "Reseller commissions"

        ''' <summary>
        ''' Records the commission a reseller earns on an invoice (HB_tblResellerCommissions) and
        ''' returns its id as a String.
        ''' </summary>
        Public Shared Function InsertResellerComission(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object,
                                                       ByVal Status As Constants.CommissionStatus, ByVal Amount As Double,
                                                       ByVal CommissionDate As Date, ByVal Comments As String, ByVal PGID As Object) As String
            Dim id As Integer = General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblResellerCommissions (InvoiceId, CompanyId, StatusId, Amount, CommissionDate, Comments, PGID) " &
                "VALUES (@InvoiceId, @CompanyId, @StatusId, @Amount, @CommissionDate, @Comments, @PGID)",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@StatusId", CInt(Status)),
                General.Param("@Amount", Math.Round(Amount, 2)),
                General.Param("@CommissionDate", CommissionDate),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@PGID", General.ToInt(PGID)))
            Return id.ToString()
        End Function

        ''' <summary>
        ''' Records how a commission was worked out for one invoice line (HB_tblResellerCommissionDetails).
        ''' </summary>
        Public Shared Sub InsertResellerComissionDetail(ByVal Cmd As SqlCommand, ByVal CommissionId As Object, ByVal InvoiceDetailId As Object,
                                                        ByVal BaseAmount As Double, ByVal CommissionPercentage As Double, ByVal Markup As Double,
                                                        ByVal CommissionAmount As Double, ByVal Comments As String, ByVal Quantity As Object)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblResellerCommissionDetails (CommissionId, InvoiceDetailId, BaseAmount, CommissionPercentage, Markup, CommissionAmount, Comments, Quantity) " &
                "VALUES (@CommissionId, @InvoiceDetailId, @BaseAmount, @CommissionPercentage, @Markup, @CommissionAmount, @Comments, @Quantity)",
                General.Param("@CommissionId", General.ToInt(CommissionId)),
                General.Param("@InvoiceDetailId", General.ToInt(InvoiceDetailId)),
                General.Param("@BaseAmount", Math.Round(BaseAmount, 2)),
                General.Param("@CommissionPercentage", CommissionPercentage),
                General.Param("@Markup", Markup),
                General.Param("@CommissionAmount", Math.Round(CommissionAmount, 2)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@Quantity", General.ToInt(Quantity, 1)))
        End Sub

        ''' <summary>
        ''' Makes pending commissions whose invoice is paid active, and enters each in the reseller's
        ''' commission ledger (HB_tblResellerCommissionTrans, TransTypeId 0 "commission earned").
        ''' </summary>
        Public Shared Sub ProcessResellerCommmission(ByVal Cmd As SqlCommand)
            Dim due As DataTable = General.FillTable(Cmd, "Commissions",
                "SELECT c.CommissionId, c.CompanyId, c.PGID, c.Amount, c.InvoiceId FROM HB_tblResellerCommissions c " &
                "INNER JOIN HB_tblInvoices i ON i.InvoiceId = c.InvoiceId " &
                "WHERE c.StatusId = @Pending AND i.Status = @Paid ORDER BY c.CommissionId",
                General.Param("@Pending", CInt(Constants.CommissionStatus.Pending)),
                General.Param("@Paid", InvoicePaid))
            For Each row As DataRow In due.Rows
                Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                    "UPDATE HB_tblResellerCommissions SET StatusId = @Active WHERE CommissionId = @CommissionId AND StatusId = @Pending",
                    General.Param("@Active", CInt(Constants.CommissionStatus.Active)),
                    General.Param("@CommissionId", CInt(row("CommissionId"))),
                    General.Param("@Pending", CInt(Constants.CommissionStatus.Pending)))
                If changed = 0 Then Continue For
                ResellerHosting.SaveResellerComissionTrans(Cmd, row("CompanyId"), row("PGID"), 0, ToDouble(row("Amount")), Date.Now,
                    "Commission_" & row("CommissionId").ToString(), "Commission earned on invoice " & row("InvoiceId").ToString(), 0)
            Next
        End Sub

#End Region

        ''' <summary>
        ''' A Double from a caller's or a column's value; Nothing, DBNull and blank text give 0.
        ''' </summary>
        Friend Shared Function ToDouble(ByVal Value As Object) As Double
            If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
            If TypeOf Value Is String AndAlso String.IsNullOrWhiteSpace(CStr(Value)) Then Return 0
            Return CDbl(Value)
        End Function

    End Class

End Namespace
