Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore.TaxCalculators

    ''' <summary>
    ''' Tax worked out by the Avalara AvaTax service (REST v2) for companies that switched it on
    ''' (HB_tblAvalaraSettings). The settings name the service address, the account and licence key and
    ''' the company code; the company's and the customer's addresses go with every transaction.
    ''' </summary>
    Public Class Avalara_Avatax

        ''' <summary>
        ''' The AvaTax document types the panel creates.
        ''' </summary>
        Public Enum DocumentType
            SalesOrder = 0
            SalesInvoice = 1
            ReturnOrder = 2
            ReturnInvoice = 3
        End Enum

        Private ReadOnly _settings As JObject

        ''' <summary>
        ''' A calculator for the settings GetCompanyAvalaraSettings returned.
        ''' </summary>
        Public Sub New(ByVal Settings As JObject)
            If Settings Is Nothing Then Throw New ArgumentNullException(NameOf(Settings))
            _settings = Settings
        End Sub

#Region "Settings"

        ''' <summary>
        ''' True when the company has switched AvaTax on (an enabled HB_tblAvalaraSettings row). Runs on
        ''' the caller's command when Cmd is given.
        ''' </summary>
        Public Shared Function IsCompanyAvalaraEnabled(ByVal Cmd As SqlCommand, ByVal CompanyId As Object) As Boolean
            Dim count As Object = General.ExecuteScalar(Cmd,
                "SELECT COUNT(*) FROM HB_tblAvalaraSettings WHERE CompanyId = @CompanyId AND IsEnabled = 1",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            Return General.ToInt(count) > 0
        End Function

        ''' <summary>
        ''' The company's AvaTax settings for a customer (serviceUrl, accountId, licenseKey, companyCode,
        ''' defaultTaxCode, customerCode and the shipFrom / shipTo addresses), or Nothing when the company
        ''' has not switched AvaTax on or the customer is tax exempt.
        ''' </summary>
        Public Shared Function GetCompanyAvalaraSettings(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object) As JObject
            Dim company As Integer = General.ToInt(CompanyId)
            Dim settings As DataTable = General.FillTable(Cmd, "AvalaraSettings",
                "SELECT TOP 1 * FROM HB_tblAvalaraSettings WHERE CompanyId = @CompanyId AND IsEnabled = 1",
                General.Param("@CompanyId", company))
            If settings.Rows.Count = 0 Then Return Nothing

            Dim customer As DataTable = General.FillTable(Cmd, "Customer",
                "SELECT cu.CustomerId, cu.IsTaxExempt, cu.Address1, cu.City, cu.State, cu.PostalCode, co.Country_ISO_2 " &
                "FROM HB_tblCustomers cu LEFT JOIN HB_tblCountries co ON co.CountryId = cu.CountryId WHERE cu.CustomerId = @CustomerId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If customer.Rows.Count = 0 Then Return Nothing
            Dim c As DataRow = customer.Rows(0)
            If Not IsDBNull(c("IsTaxExempt")) AndAlso CBool(c("IsTaxExempt")) Then Return Nothing

            Dim seller As DataTable = General.FillTable(Cmd, "Company",
                "SELECT cm.Address1, cm.City, cm.State, cm.PostalCode, co.Country_ISO_2 " &
                "FROM HB_tblCompanies cm LEFT JOIN HB_tblCountries co ON co.CountryId = cm.CountryId WHERE cm.CompanyId = @CompanyId",
                General.Param("@CompanyId", company))

            Dim s As DataRow = settings.Rows(0)
            Dim result As New JObject()
            result("companyId") = company
            result("serviceUrl") = General.ToText(s("ServiceURL")).TrimEnd("/"c)
            result("accountId") = General.ToText(s("AccountId"))
            result("licenseKey") = General.ToText(s("LicenseKey"))
            result("companyCode") = General.ToText(s("CompanyCode"))
            result("defaultTaxCode") = General.ToText(s("DefaultTaxCode"))
            result("customerCode") = c("CustomerId").ToString()
            result("shipTo") = Address(c)
            If seller.Rows.Count > 0 Then result("shipFrom") = Address(seller.Rows(0))
            Return result
        End Function

        Private Shared Function Address(ByVal Row As DataRow) As JObject
            Dim a As New JObject()
            a("line1") = General.ToText(Row("Address1"))
            a("city") = General.ToText(Row("City"))
            a("region") = General.ToText(Row("State"))
            a("postalCode") = General.ToText(Row("PostalCode"))
            a("country") = General.ToText(Row("Country_ISO_2"))
            Return a
        End Function

#End Region

#Region "Transactions"

        ''' <summary>
        ''' One line of a transaction: the line's total amount, its item code, the quantity and the
        ''' AvaTax tax code (the company's default tax code when empty).
        ''' </summary>
        Public Function CreateLineItemModel(ByVal Amount As Double, ByVal ItemCode As String, ByVal Quantity As Double, ByVal TaxCode As String) As JObject
            Dim line As New JObject()
            line("amount") = Math.Round(Amount, 2)
            line("quantity") = Quantity
            line("itemCode") = If(ItemCode, String.Empty)
            line("description") = If(ItemCode, String.Empty)
            Dim code As String = If(String.IsNullOrWhiteSpace(TaxCode), _settings.Value(Of String)("defaultTaxCode"), TaxCode)
            If Not String.IsNullOrWhiteSpace(code) Then line("taxCode") = code
            Return line
        End Function

        ''' <summary>
        ''' Creates a transaction at AvaTax and returns its answer (JSON with totalTax, code, lines…).
        ''' A SalesInvoice that is not committed only works the tax out. Throws with AvaTax's message
        ''' when the service refuses.
        ''' </summary>
        ''' <param name="CurrencyCode">ISO currency code, or a payment group's currency symbol (translated to its code).</param>
        ''' <param name="Commit">Record the transaction at AvaTax as final.</param>
        ''' <param name="Code">The transaction's code (e.g. the invoice number); AvaTax makes one when empty.</param>
        Public Function GenerateTransaction(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                            ByVal DocumentDate As Date, ByVal DocType As DocumentType, ByVal Lines As JArray,
                                            ByVal CurrencyCode As String,
                                            Optional ByVal Commit As Boolean = False, Optional ByVal Code As String = Nothing) As String
            Dim numbered As New JArray()
            Dim n As Integer = 0
            For Each item As JToken In Lines
                n += 1
                Dim line As JObject = CType(item.DeepClone(), JObject)
                line("number") = n.ToString()
                numbered.Add(line)
            Next

            Dim body As New JObject()
            body("type") = DocType.ToString()
            body("companyCode") = _settings.Value(Of String)("companyCode")
            body("date") = DocumentDate.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            body("customerCode") = If(CustomerId Is Nothing, _settings.Value(Of String)("customerCode"), CustomerId.ToString())
            body("currencyCode") = IsoCurrency(Cmd, CurrencyCode)
            body("commit") = Commit
            If Not String.IsNullOrWhiteSpace(Code) Then body("code") = Code
            Dim addresses As New JObject()
            If _settings("shipFrom") IsNot Nothing Then addresses("shipFrom") = _settings("shipFrom")
            If _settings("shipTo") IsNot Nothing Then addresses("shipTo") = _settings("shipTo")
            body("addresses") = addresses
            body("lines") = numbered

            Return Post("/api/v2/transactions/create", body)
        End Function

        ''' <summary>
        ''' Sends an invoice's lines to AvaTax as a committed SalesInvoice (code "INV-" and the invoice
        ''' id) and records the answer (HB_tblAvalaraTransactions), on the caller's command. Does nothing
        ''' when the company has not switched AvaTax on.
        ''' </summary>
        Public Shared Sub ProcessTransactionFromInvoiceDetail(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object,
                                                              ByVal CustomerId As Object, ByVal DocumentDate As Date)
            Dim settings As JObject = GetCompanyAvalaraSettings(Cmd, CompanyId, CustomerId)
            If settings Is Nothing Then Return
            Dim invoice As Integer = General.ToInt(InvoiceId)

            Dim details As DataTable = General.FillTable(Cmd, "InvoiceDetails",
                "SELECT d.Id, d.PackageTypeId, d.AccountId, d.TotalAmount, d.Quantity, pg.CurrencyCode FROM HB_tblInvoiceDetails d " &
                "INNER JOIN HB_tblInvoices i ON i.InvoiceId = d.InvoiceId LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = i.PGID " &
                "WHERE d.InvoiceId = @InvoiceId ORDER BY d.Id",
                General.Param("@InvoiceId", invoice))
            If details.Rows.Count = 0 Then Return

            Dim calculator As New Avalara_Avatax(settings)
            Dim lines As New JArray()
            For Each row As DataRow In details.Rows
                Dim quantity As Integer = Math.Max(1, General.ToInt(row("Quantity"), 1))
                lines.Add(calculator.CreateLineItemModel(Billing.ToDouble(row("TotalAmount")) * quantity,
                                                         row("PackageTypeId").ToString() & "-" & row("AccountId").ToString(), quantity, String.Empty))
            Next
            Dim answer As String = calculator.GenerateTransaction(Cmd, CompanyId, CustomerId, DocumentDate, DocumentType.SalesInvoice, lines,
                                                                  General.ToText(details.Rows(0)("CurrencyCode")), True, "INV-" & invoice)
            Dim parsed As JObject = JObject.Parse(answer)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblAvalaraTransactions (InvoiceId, CompanyId, CustomerId, TransactionCode, TotalTax, Response, CreatedDate) " &
                "VALUES (@InvoiceId, @CompanyId, @CustomerId, @TransactionCode, @TotalTax, @Response, GETDATE())",
                General.Param("@InvoiceId", invoice),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@TransactionCode", If(parsed.Value(Of String)("code"), String.Empty)),
                General.Param("@TotalTax", If(parsed("totalTax") Is Nothing, 0, parsed.Value(Of Double)("totalTax"))),
                General.Param("@Response", answer))
        End Sub

        ''' <summary>
        ''' A three-letter code as given; otherwise the code of the payment group with that symbol.
        ''' </summary>
        Private Shared Function IsoCurrency(ByVal Cmd As SqlCommand, ByVal Currency As String) As String
            Dim text As String = If(Currency, String.Empty).Trim()
            If text.Length = 3 AndAlso text.All(Function(ch) Char.IsLetter(ch)) Then Return text.ToUpperInvariant()
            Dim code As Object = General.ExecuteScalar(Cmd,
                "SELECT TOP 1 CurrencyCode FROM HB_tblPaymentGroups WHERE CurrencySymbol = @CurrencySymbol ORDER BY PGID",
                General.Param("@CurrencySymbol", text))
            If code Is Nothing Then Throw New ArgumentException("Unknown currency """ & text & """.", NameOf(Currency))
            Return code.ToString()
        End Function

        ''' <summary>
        ''' POSTs JSON to the AvaTax service with the account's basic authentication and returns the answer.
        ''' </summary>
        Private Function Post(ByVal Path_ As String, ByVal Body As JObject) As String
            Dim url As String = _settings.Value(Of String)("serviceUrl")
            If String.IsNullOrWhiteSpace(url) Then Throw New InvalidOperationException("The AvaTax service address is not set.")
            Dim credentials As String = _settings.Value(Of String)("accountId") & ":" & _settings.Value(Of String)("licenseKey")
            Try
                Return JsonHttp.Post(url & Path_, Body, "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(credentials)))
            Catch refused As JsonHttp.RefusedException
                Dim message As String = refused.Body
                Try
                    Dim err As JObject = JObject.Parse(message)
                    If err("error") IsNot Nothing AndAlso err("error")("message") IsNot Nothing Then message = err("error")("message").ToString()
                Catch parseError As Newtonsoft.Json.JsonException
                End Try
                Throw New InvalidOperationException("AvaTax refused the transaction: " & message, refused)
            End Try
        End Function

#End Region

    End Class

End Namespace
