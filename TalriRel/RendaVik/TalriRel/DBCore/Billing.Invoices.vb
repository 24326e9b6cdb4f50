Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' A customer's invoices and the lines of an invoice as the API reads them.
    ''' </summary>
    Partial Public Class Billing

#Region "Invoices of a customer"

        ''' <summary>
        ''' The ids of a customer's invoices, oldest first; none when the customer is not the company's.
        ''' </summary>
        Public Shared Function GetInvoicesAgainstCustomer(ByVal CustomerId As Object, ByVal CompanyId As Object) As String()
            Dim table As DataTable = General.FillTable(Nothing, "Invoices",
                "SELECT i.InvoiceId FROM HB_tblInvoices i INNER JOIN HB_tblCustomers c ON c.CustomerId = i.CustomerId " &
                "WHERE i.CustomerId = @CustomerId AND i.CompanyId = @CompanyId AND c.CompanyId = @CompanyId ORDER BY i.InvoiceId",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            Return table.Rows.Cast(Of DataRow)().Select(Function(row) row("InvoiceId").ToString()).ToArray()
        End Function

        ''' <summary>
        ''' The lines of a company's invoice, in their order: every column of HB_tblInvoiceDetails with
        ''' Description, what the line bills (the package of a sold package, the add-on type of a sold add-on,
        ''' the TLD of a domain) and the subscription's name.
        ''' </summary>
        Public Shared Function GetInvoiceLines(ByVal InvoiceId As Object, ByVal CompanyId As Object) As DataTable
            Return General.FillTable(Nothing, "InvoiceLines",
                "SELECT d.*, ISNULL(s.SubscriptionName, N'') AS SubscriptionName, " &
                "CASE WHEN d.PackageTypeId = @AddOn THEN ISNULL(a.AddOnTypeName, N'') " &
                "WHEN d.PackageTypeId = @Domain THEN ISNULL(s.SubscriptionName, N'') ELSE ISNULL(p.PackageName, N'') END AS Description " &
                "FROM HB_tblInvoiceDetails d " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = d.ItemId AND d.PackageTypeId <> @AddOn " &
                "LEFT JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "LEFT JOIN HB_tblAddOnTypes a ON a.AddOnTypeId = d.ItemId AND d.PackageTypeId = @AddOn " &
                "LEFT JOIN HB_tblSoldAddOns sa ON sa.SoldAddOnId = d.AccountId AND d.PackageTypeId = @AddOn " &
                "LEFT JOIN HB_tblSubscriptions s ON s.Id = CASE WHEN d.PackageTypeId = @AddOn THEN sa.AccountId ELSE d.AccountId END " &
                "WHERE d.InvoiceId = @InvoiceId AND d.CompanyId = @CompanyId ORDER BY d.Id",
                General.Param("@AddOn", AddOnPackageTypeId),
                General.Param("@Domain", 10),
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

    End Class

End Namespace
