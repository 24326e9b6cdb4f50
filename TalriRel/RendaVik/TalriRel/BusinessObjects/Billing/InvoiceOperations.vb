Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Billing

    ''' <summary>
    ''' The invoices of the business layer, reached as BusinessObjects.Billing.X. A module, so that a file that
    ''' imports both RendaVik.TalriRel.BusinessObjects and RendaVik.TalriRel.DBCore still means the data layer's
    ''' Billing class by "Billing".
    ''' </summary>
    Public Module InvoiceOperations

        ''' <summary>
        ''' Indexed by Status (0 to 3); a status outside that range is shown as its number.
        ''' </summary>
        Private ReadOnly StatusNames As String() = {"Unpaid", "Paid", "Partly paid", "Cancelled"}

        ''' <summary>
        ''' A company's invoice with its lines; Nothing when the company has no such invoice.
        ''' </summary>
        Public Function GetInvoicewithDetails(ByVal InvoiceId As Integer, ByVal CompanyId As Object) As Invoice
            Dim invoice As Invoice
            ' The Using closes the invoice reader before the lines are fetched, so the two queries
            ' never hold a reader open at the same time.
            Using reader As SqlDataReader = DBCore.Billing.GetInvoice(InvoiceId, CompanyId)
                ' Returning inside the Using still disposes the reader, and for a missing invoice
                ' the lines are never queried.
                If Not reader.Read() Then Return Nothing
                ' The status is read once for both properties; e.g. 2 gives "Partly paid" and 5
                ' gives "5".
                Dim status As Integer = CInt(reader("Status"))
                invoice = New Invoice With {
                    .InvoiceId = InvoiceId,
                    .CustomerId = CInt(reader("CustomerId")),
                    .InvoiceDate = CDate(reader("InvoiceDate")),
                    .ServiceDate = If(IsDBNull(reader("ServiceDate")), CType(Nothing, Date?), CDate(reader("ServiceDate"))),
                    .Amount = DBCore.Billing.ToDouble(reader("Amount")),
                    .PaidAmount = DBCore.Billing.ToDouble(reader("PaidAmount")),
                    .Status = status,
                    .StatusName = If(status >= 0 AndAlso status < StatusNames.Length, StatusNames(status), status.ToString()),
                    .TaxType = General.ToText(reader("TaxType")),
                    .TaxRate = DBCore.Billing.ToDouble(reader("TaxRate")),
                    .Tax2Type = General.ToText(reader("Tax2Type")),
                    .Tax2Rate = DBCore.Billing.ToDouble(reader("Tax2Rate")),
                    .CurrencySymbol = General.ToText(reader("CurrencySymbol")),
                    .CurrencyCode = General.ToText(reader("CurrencyCode")),
                    .Notes = General.ToText(reader("Notes"))}
            End Using
            ' The lines are fetched with the same company filter as the invoice.
            For Each row As DataRow In DBCore.Billing.GetInvoiceLines(InvoiceId, CompanyId).Rows
                Dim item As New InvoiceItem With {
                    .InvoiceDetailId = CInt(row("Id")),
                    .AccountId = CInt(row("AccountId")),
                    .PackageTypeId = CInt(row("PackageTypeId")),
                    .Description = General.ToText(row("Description")),
                    .SubscriptionName = General.ToText(row("SubscriptionName")),
                    .FromDate = If(IsDBNull(row("InvoicedFromDate")), CType(Nothing, Date?), CDate(row("InvoicedFromDate"))),
                    .ToDate = If(IsDBNull(row("InvoicedToDate")), CType(Nothing, Date?), CDate(row("InvoicedToDate"))),
                    .BillingCycleId = CInt(row("CycleId")),
                    .Quantity = CInt(row("Quantity")),
                    .UnitPrice = DBCore.Billing.ToDouble(row("Price")),
                    .Discount = DBCore.Billing.ToDouble(row("PercentageDiscount")),
                    .SetupFee = DBCore.Billing.ToDouble(row("SetupFee")),
                    .IsProrated = CBool(row("IsProrated")),
                    .IsCancelled = CBool(row("IsCancelled"))}
                ' The line amount is computed, not read. Discount is not applied again because
                ' UnitPrice already carries it; e.g. 9.99 × 3 + 5.00 set-up gives 34.97. Prorated
                ' and cancelled lines are counted alike.
                item.Amount = Math.Round(item.UnitPrice * item.Quantity + item.SetupFee, 2)
                invoice.Items.Add(item)
            Next
            ' With no lines, SubTotal is 0.
            invoice.SubTotal = Math.Round(invoice.Items.Sum(Function(i) i.Amount), 2)
            ' Tax is taken as what the total holds beyond the lines rather than from TaxRate; e.g.
            ' Amount 41.96 less SubTotal 34.97 gives 6.99, and an invoice without lines counts its
            ' whole Amount as tax.
            invoice.TaxAmount = Math.Round(invoice.Amount - invoice.SubTotal, 2)
            ' E.g. 41.96 with 20.00 paid leaves 21.96 due; an overpaid invoice gets a negative
            ' DueAmount.
            invoice.DueAmount = Math.Round(invoice.Amount - invoice.PaidAmount, 2)
            Return invoice
        End Function

    End Module

End Namespace
