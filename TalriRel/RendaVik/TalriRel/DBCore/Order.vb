Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Order forms of the web store (HB_tblOrderForms) and the sub-resellers an order can be placed for.
    ''' </summary>
    Public Class Order

        ''' <summary>
        ''' The order form: FormName, CompanyId and which store header and footer it shows
        ''' (ShowMCHeaderFooter, ShowINETHeaderFooter, ShowUnified365HeaderFooter).
        ''' </summary>
        Public Shared Function GetOrderForm(ByVal OrderFormId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblOrderForms", "OrderFormId", OrderFormId)
        End Function

        ''' <summary>
        ''' The active sub-resellers of a company (the companies whose ParentCompanyId it is), each as
        ''' the staff member who stands for it: its default employee, else its first one still employed.
        ''' Columns: EmployeeID, FirstName, LastName, Email, CompanyId and CName (the sub-reseller's
        ''' name), by name. A sub-reseller with no staff is left out.
        ''' </summary>
        Public Shared Function GetSubResellersAgainstCompanyID(ByVal CompanyId As Object) As DataTable
            Return General.FillTable(Nothing, "SubResellers",
                "SELECT e.EmployeeId AS EmployeeID, e.FirstName, e.LastName, e.PrimaryEmail AS Email, c.CompanyId, c.CName " &
                "FROM HB_tblCompanies c INNER JOIN HB_tblEmployees e ON e.EmployeeId = " &
                "(SELECT TOP 1 d.EmployeeId FROM HB_tblEmployees d WHERE d.CompanyId = c.CompanyId AND d.IsStillEmployee = 1 " &
                "ORDER BY d.IsDefault DESC, d.EmployeeId) " &
                "WHERE c.ParentCompanyId = @CompanyId AND c.IsActive = 1 ORDER BY e.FirstName, e.LastName, e.EmployeeId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

    End Class

End Namespace
