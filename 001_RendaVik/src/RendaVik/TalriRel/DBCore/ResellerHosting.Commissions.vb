Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ResellerHosting

#Region "Commission summary"

        ''' <summary>
        ''' A reseller's commission account per payment group (PGID, PGName, CurrencySymbol), for one
        ''' reseller company or, for company 1, for every reseller: TotalIncome (commissions earned: active
        ''' and paid), Bonuses (commission transactions added, ledger type 0), Deductions (credits issued to
        ''' its customers, ledger type 1), NetIncome (income plus bonuses less deductions), AmountPaid
        ''' (commissions paid out) and BalanceAmount (still owed). PGID "0" (or blank) covers every payment
        ''' group; ResellerName, unless empty, narrows to resellers whose name contains it; a sub-reseller
        ''' (SubResellerId: the signed-in sub-reseller employee) sees only its own company. The staff role
        ''' does not narrow it.
        ''' </summary>
        Public Shared Function GetResellerComissionSummary(ByVal CompanyId As String, ByVal PGID As String, ByVal ResellerName As String,
                                                           ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As DataTable
            Dim company As Integer = General.ToInt(CompanyId, 1)
            If General.ToInt(SubResellerId) > 0 Then
                company = General.ToInt(General.ExecuteScalar(Nothing,
                    "SELECT CompanyId FROM HB_tblEmployees WHERE EmployeeId = @EmployeeId",
                    General.Param("@EmployeeId", General.ToInt(SubResellerId))))
            End If
            Const scope As String = "(@CompanyId = 1 OR x.CompanyId = @CompanyId) AND (@PGID = 0 OR x.PGID = @PGID) " &
                "AND (@ResellerName = N'' OR x.CompanyId IN (SELECT CompanyId FROM HB_tblCompanies WHERE CName LIKE @ResellerName))"
            Dim table As DataTable = General.FillTable(Nothing, "CommissionSummary",
                "SELECT pg.PGID, pg.PGName, pg.CurrencySymbol, " &
                "(SELECT ISNULL(SUM(x.Amount), 0) FROM HB_tblResellerCommissions x WHERE x.PGID = pg.PGID AND x.StatusId IN (1, 2) AND " & scope & ") AS TotalIncome, " &
                "(SELECT ISNULL(SUM(x.Amount), 0) FROM HB_tblResellerCommissionTrans x WHERE x.PGID = pg.PGID AND x.TransTypeId = 0 AND " & scope & ") AS Bonuses, " &
                "(SELECT ISNULL(SUM(x.Amount), 0) FROM HB_tblResellerCommissionTrans x WHERE x.PGID = pg.PGID AND x.TransTypeId = 1 AND " & scope & ") AS Deductions, " &
                "(SELECT ISNULL(SUM(x.Amount), 0) FROM HB_tblResellerCommissions x WHERE x.PGID = pg.PGID AND x.StatusId = 2 AND " & scope & ") AS AmountPaid " &
                "FROM HB_tblPaymentGroups pg WHERE pg.CompanyId IN (1, @CompanyId) AND (@PGID = 0 OR pg.PGID = @PGID) ORDER BY pg.PGName, pg.PGID",
                General.Param("@CompanyId", company),
                General.Param("@PGID", General.ToInt(PGID)),
                General.Param("@ResellerName", If(String.IsNullOrWhiteSpace(ResellerName), String.Empty, "%" & ResellerName.Trim() & "%")))
            table.Columns.Add("NetIncome", GetType(Double))
            table.Columns.Add("BalanceAmount", GetType(Double))
            For Each row As DataRow In table.Rows
                Dim net As Double = Billing.ToDouble(row("TotalIncome")) + Billing.ToDouble(row("Bonuses")) - Billing.ToDouble(row("Deductions"))
                row("NetIncome") = net
                row("BalanceAmount") = net - Billing.ToDouble(row("AmountPaid"))
            Next
            Return table
        End Function

#End Region

    End Class

End Namespace
