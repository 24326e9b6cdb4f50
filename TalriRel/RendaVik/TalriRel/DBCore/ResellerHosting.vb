Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Reseller hosting: the subscriptions of package type "2" (reseller / miscellaneous products),
    ''' the reseller subscriptions that enable modules for a product-based reseller, the comments on an
    ''' account and the reseller's commission ledger.
    ''' </summary>
    Public Class ResellerHosting

        ''' <summary>
        ''' The general information of a reseller-hosting account: Id, CustomerId, CompanyId,
        ''' SoldPackageId, PackageId, ResellerId (the company the account's customer stands for, 0 for an
        ''' ordinary customer), SubscriptionName, Quantity, CycleId and the state columns.
        ''' </summary>
        Public Shared Function GetResellerHostingGeneralInfo(ByVal AccountId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT s.Id, s.CustomerId, s.CompanyId, s.SoldPackageId, sp.PackageId, cu.OwnerId AS ResellerId, " &
                "s.SubscriptionName, sp.Quantity, sp.CycleId, s.Status, s.IsPending, s.IsSuspended, s.IsCancelled, s.CreatedDate " &
                "FROM HB_tblSubscriptions s " &
                "INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId " &
                "WHERE s.Id = @AccountId",
                General.Param("@AccountId", General.ToInt(AccountId)))
        End Function

        ''' <summary>
        ''' The customer account a reseller company holds with its parent company (the account its
        ''' reseller subscriptions are sold to), as text; "0" when there is none (the provider has none).
        ''' </summary>
        Public Shared Function GetCustomerAccountOfReseller(ByVal CompanyId As Object) As String
            Return SystemSettings.GetResellerClientId(CompanyId)
        End Function

        ''' <summary>
        ''' True when the reseller's client account holds a reseller subscription of the package type
        ''' (Utility.Constants.PackageTypes value) that is not cancelled; with IgnorePendingSubscription,
        ''' subscriptions still pending provisioning do not count.
        ''' </summary>
        Public Shared Function IsResellerSubscriptionExists(ByVal ResellerClientId As Object, ByVal PackageTypeId As Integer, ByVal IgnorePendingSubscription As Boolean) As Boolean
            Dim customer As Integer = General.ToInt(ResellerClientId)
            If customer <= 0 Then Return False
            Dim sql As String =
                "SELECT COUNT(*) FROM HB_tblSubscriptions WHERE CustomerId = @CustomerId AND PackageTypeId = @PackageTypeId " &
                "AND ResellerPackage = 1 AND IsCancelled = 0"
            If IgnorePendingSubscription Then sql &= " AND IsPending = 0"
            Dim count As Object = General.ExecuteScalar(Nothing, sql,
                General.Param("@CustomerId", customer),
                General.Param("@PackageTypeId", PackageTypeId))
            Return count IsNot Nothing AndAlso CInt(count) > 0
        End Function

        ''' <summary>
        ''' Adds a comment to a reseller-hosting account's history (HB_tblResellerHostingComments).
        ''' </summary>
        Public Shared Sub AddRHComment(ByVal Cmd As SqlCommand, ByVal AccountId As Object, ByVal Comments As String, ByVal EmployeeId As Object)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblResellerHostingComments (AccountId, Comments, EmployeeId, CreatedDate) " &
                "VALUES (@AccountId, @Comments, @EmployeeId, GETDATE())",
                General.Param("@AccountId", General.ToInt(AccountId)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
        End Sub

        ''' <summary>
        ''' Enters a movement in a reseller company's commission ledger (HB_tblResellerCommissionTrans).
        ''' </summary>
        ''' <param name="PGID">The payment group (currency) of the amount.</param>
        ''' <param name="ReferenceId">What the movement belongs to, e.g. "1234_Cre" for a credit on invoice 1234.</param>
        ''' <param name="TransTypeId">0 commission earned, 1 credit issued (taken back from the reseller).</param>
        Public Shared Sub SaveResellerComissionTrans(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal PGID As Object,
                                                     ByVal EmployeeId As Object, ByVal Amount As Object, ByVal TransDate As Date,
                                                     ByVal ReferenceId As String, ByVal Description As String, ByVal TransTypeId As Integer)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblResellerCommissionTrans (CompanyId, PGID, EmployeeId, Amount, TransDate, ReferenceId, Description, TransTypeId) " &
                "VALUES (@CompanyId, @PGID, @EmployeeId, @Amount, @TransDate, @ReferenceId, @Description, @TransTypeId)",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PGID", General.ToInt(PGID)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@Amount", Math.Round(Billing.ToDouble(Amount), 2)),
                General.Param("@TransDate", TransDate),
                General.Param("@ReferenceId", If(ReferenceId, String.Empty)),
                General.Param("@Description", If(Description, String.Empty)),
                General.Param("@TransTypeId", TransTypeId))
        End Sub


        ''' <summary>
        ''' A reseller company's commission account per payment group, from its ledger
        ''' (HB_tblResellerCommissionTrans): PGName, CurrencySymbol, TotalIncome (commission earned),
        ''' Bonuses, Deductions (credits taken back), NetIncome, AmountPaid (paid out to the reseller)
        ''' and BalanceAmount (still owed). The ledger is CompanyId's, or with ResellerId that of one of
        ''' its resellers; PGId narrows it to one payment group (empty: all). For a sub-reseller's staff
        ''' member (SubResellerId, the employee) the ledger must be the staff member's company's, and a
        ''' StaffRoleId must be a role of CompanyId; otherwise there are no rows.
        ''' </summary>
        Public Shared Function GetResellerComissionSummary(ByVal CompanyId As Object, ByVal ResellerId As Object, ByVal PGId As String,
                                                           ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As DataTable
            Dim company As Integer = General.ToInt(CompanyId)
            Dim reseller As Integer = General.ToInt(ResellerId)
            Dim ledger As Integer = If(reseller > 0, reseller, company)
            Return General.FillTable(Nothing, "CommissionSummary",
                "SELECT g.PGName, g.CurrencySymbol, t.TotalIncome, t.Bonuses, t.Deductions, t.TotalIncome + t.Bonuses - t.Deductions AS NetIncome, " &
                "t.AmountPaid, t.TotalIncome + t.Bonuses - t.Deductions - t.AmountPaid AS BalanceAmount FROM (" &
                "SELECT PGID, SUM(CASE WHEN TransTypeId = 0 THEN Amount ELSE 0 END) AS TotalIncome, SUM(CASE WHEN TransTypeId = 2 THEN Amount ELSE 0 END) AS Bonuses, " &
                "SUM(CASE WHEN TransTypeId = 1 THEN Amount ELSE 0 END) AS Deductions, SUM(CASE WHEN TransTypeId = 3 THEN Amount ELSE 0 END) AS AmountPaid " &
                "FROM HB_tblResellerCommissionTrans WHERE CompanyId = @Ledger AND (@PGId <= 0 OR PGID = @PGId) GROUP BY PGID) t " &
                "INNER JOIN HB_tblPaymentGroups g ON g.PGID = t.PGID " &
                "WHERE (@Ledger = @CompanyId OR EXISTS (SELECT 1 FROM HB_tblCompanies c WHERE c.CompanyId = @Ledger AND c.ParentCompanyId = @CompanyId)) " &
                "AND (@SubResellerId <= 0 OR @Ledger = (SELECT e.CompanyId FROM HB_tblEmployees e WHERE e.EmployeeId = @SubResellerId)) " &
                "AND (@StaffRoleId <= 0 OR EXISTS (SELECT 1 FROM HB_tblRoles r WHERE r.RoleId = @StaffRoleId AND r.CompanyId = @CompanyId)) " &
                "ORDER BY g.PGName",
                General.Param("@Ledger", ledger), General.Param("@CompanyId", company), General.Param("@PGId", General.ToInt(PGId)),
                General.Param("@SubResellerId", General.ToInt(SubResellerId)), General.Param("@StaffRoleId", General.ToInt(StaffRoleId)))
        End Function

    End Class

End Namespace
