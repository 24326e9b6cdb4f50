Namespace RendaVik.TalriRel.BusinessObjects.Billing

    ''' <summary>
    ''' An invoice of a company's customer with its lines, as the API hands it out: the amounts (Amount
    ''' includes the tax), what is paid and due, its state and currency.
    ''' </summary>
    <Serializable()>
    Public Class Invoice

        Public Property InvoiceId As Integer
        Public Property CustomerId As Integer
        Public Property InvoiceDate As Date
        ''' <summary>The day the invoiced service starts.</summary>
        Public Property ServiceDate As Date?
        ''' <summary>The lines' amounts before tax.</summary>
        Public Property SubTotal As Double
        Public Property TaxAmount As Double
        ''' <summary>The total, tax included.</summary>
        Public Property Amount As Double
        Public Property PaidAmount As Double
        Public Property DueAmount As Double
        ''' <summary>0 unpaid, 1 paid, 2 partly paid, 3 cancelled (StatusName says which).</summary>
        Public Property Status As Integer
        Public Property StatusName As String = String.Empty
        Public Property TaxType As String = String.Empty
        Public Property TaxRate As Double
        Public Property Tax2Type As String = String.Empty
        Public Property Tax2Rate As Double
        Public Property CurrencySymbol As String = String.Empty
        Public Property CurrencyCode As String = String.Empty
        Public Property Notes As String = String.Empty
        Public Property Items As New List(Of InvoiceItem)

    End Class

    ''' <summary>
    ''' A line of an invoice: what it bills, for which period, how many units at what price.
    ''' </summary>
    <Serializable()>
    Public Class InvoiceItem

        Public Property InvoiceDetailId As Integer
        ''' <summary>The subscription (or, with PackageTypeId 15, the sold add-on) billed.</summary>
        Public Property AccountId As Integer
        Public Property PackageTypeId As Integer
        ''' <summary>What the line bills: the package, the add-on or the domain.</summary>
        Public Property Description As String = String.Empty
        Public Property SubscriptionName As String = String.Empty
        Public Property FromDate As Date?
        Public Property ToDate As Date?
        Public Property BillingCycleId As Integer
        Public Property Quantity As Integer
        ''' <summary>One unit's price for the period, after discount; the discount in percent.</summary>
        Public Property UnitPrice As Double
        Public Property Discount As Double
        Public Property SetupFee As Double
        ''' <summary>UnitPrice times Quantity plus the set-up fee.</summary>
        Public Property Amount As Double
        ''' <summary>A one-off part-period line; a cancelled line no longer bills its account.</summary>
        Public Property IsProrated As Boolean
        Public Property IsCancelled As Boolean

    End Class

End Namespace
