Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Clients

#Region "WHMCS"

        ''' <summary>
        ''' True when the customer is linked to a WHMCS client (its WHMCS_UserId is set), so that WHMCS,
        ''' not the panel, manages its password.
        ''' </summary>
        Public Shared Function HasWHMCSUserIdConfigured(ByVal CustomerId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT WHMCS_UserId FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            Return General.ToInt(value) > 0
        End Function

#End Region

#Region "Customer pickers"

        ''' <summary>
        ''' Every customer still a customer, by name, for the customer pickers of the panel's pages:
        ''' CustomerId, CompanyId, FirstName, LastName, CompanyName, IsCompanyAdmin (the account stands for
        ''' a company, OwnerId not 0), OwnerId and SubResellerID (for a customer of a sub-reseller, a reseller
        ''' company sold to by a reseller, the staff member who stands for that company: its default
        ''' employee, else its first one still employed, as DBCore.Order lists sub-resellers; 0 otherwise).
        ''' </summary>
        Public Shared Function GetAllCustomers() As DataTable
            Dim customers As DataTable = General.FillTable(Nothing, "Customers",
                "SELECT cu.CustomerId, cu.CompanyId, cu.FirstName, cu.LastName, cu.CompanyName, cu.OwnerId, " &
                "CASE WHEN co.ParentCompanyId > 1 THEN ISNULL((SELECT TOP 1 e.EmployeeId FROM HB_tblEmployees e WHERE e.CompanyId = co.CompanyId " &
                "AND e.IsStillEmployee = 1 ORDER BY e.IsDefault DESC, e.EmployeeId), 0) ELSE 0 END AS SubResellerID " &
                "FROM HB_tblCustomers cu INNER JOIN HB_tblCompanies co ON co.CompanyId = cu.CompanyId " &
                "WHERE cu.StillCustomer = 1 ORDER BY cu.FirstName, cu.LastName, cu.CustomerId")
            customers.Columns.Add("IsCompanyAdmin", GetType(Boolean))
            For Each row As DataRow In customers.Rows
                row("IsCompanyAdmin") = General.ToInt(row("OwnerId")) <> 0
            Next
            Return customers
        End Function

#End Region

    End Class

End Namespace
