Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ResellerHosting

#Region "Resellers"

        ''' <summary>
        ''' The active resellers of the company a member of staff works for, each as its account with its
        ''' parent company (a customer whose OwnerId is the reseller's company): Name (the account's first
        ''' and last name), CustCompanyName, OwnerId (the reseller's company), CustomerId and ResellerType
        ''' (1 product-based, 0 commission-based), by company name. The parent company is that of the
        ''' sub-reseller employee SubResellerId when it is above 0, else that of the staff role
        ''' StaffRoleId (HB_tblRoles.CompanyId); an unknown role (0 for customers) gives no row.
        ''' </summary>
        Public Shared Function GetActiveResellers(ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As DataTable
            Return General.FillTable(Nothing, "Resellers",
                "SELECT c.FirstName + ' ' + c.LastName AS Name, c.CompanyName AS CustCompanyName, c.OwnerId, c.CustomerId, co.ResellerType " &
                "FROM HB_tblCustomers c INNER JOIN HB_tblCompanies co ON co.CompanyId = c.OwnerId " &
                "WHERE c.StillCustomer = 1 AND co.IsActive = 1 AND co.ParentCompanyId = " &
                "(CASE WHEN @SubResellerId > 0 THEN (SELECT e.CompanyId FROM HB_tblEmployees e WHERE e.EmployeeId = @SubResellerId) " &
                "ELSE (SELECT r.CompanyId FROM HB_tblRoles r WHERE r.RoleId = @StaffRoleId) END) " &
                "ORDER BY c.CompanyName, c.CustomerId",
                General.Param("@SubResellerId", General.ToInt(SubResellerId)),
                General.Param("@StaffRoleId", General.ToInt(StaffRoleId)))
        End Function

#End Region

    End Class

End Namespace
