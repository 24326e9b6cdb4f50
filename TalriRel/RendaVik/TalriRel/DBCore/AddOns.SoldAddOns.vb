Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Add-ons sold on a subscription (HB_tblSoldAddOns): the sold row, its resources, the subscription it
    ''' is sold on and its notes (HB_tblAddOnNotes).
    ''' </summary>
    Partial Public Class AddOns

#Region "Sold add-ons"

        ''' <summary>
        ''' The sold add-on (every column of HB_tblSoldAddOns), with AddOnId (its add-on type, the item
        ''' its invoice lines bill), the add-on type's AddOnTypeName and PackageTypeId, and the PackageTypeId of the
        ''' subscription it is sold on (SoldToPackageTypeId). No row when there is none.
        ''' </summary>
        Public Shared Function GetSoldAddOn(ByVal SoldAddonId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT sa.*, sa.AddOnTypeId AS AddOnId, t.AddOnTypeName, t.PackageTypeId, s.PackageTypeId AS SoldToPackageTypeId " &
                "FROM HB_tblSoldAddOns sa " &
                "INNER JOIN HB_tblAddOnTypes t ON t.AddOnTypeId = sa.AddOnTypeId " &
                "LEFT JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
        End Function

        ''' <summary>
        ''' Sets a sold add-on's cancelled flag and status (BusinessObjects.Hosting.Constants.ServiceStatus), on the
        ''' caller's command. An unknown sold add-on throws.
        ''' </summary>
        Public Shared Sub UpdateSoldAddOnState(ByVal Cmd As SqlCommand, ByVal SoldAddOnId As Integer, ByVal IsCancelled As Boolean, ByVal Status As Integer)
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSoldAddOns SET IsCancelled = @IsCancelled, Status = @Status WHERE SoldAddOnId = @SoldAddOnId",
                General.Param("@IsCancelled", IsCancelled),
                General.Param("@Status", Status),
                General.Param("@SoldAddOnId", SoldAddOnId))
            If changed = 0 Then Throw New DataException("No record found: sold add-on " & SoldAddOnId & ".")
        End Sub

        ''' <summary>
        ''' True when the subscription the add-on is sold on is a reseller subscription (a reseller's own
        ''' account with its parent company: HB_tblSubscriptions.ResellerPackage). Read on the caller's
        ''' command when Cmd is given. An unknown sold add-on throws.
        ''' </summary>
        Public Shared Function GetAddonSubscriptionIsResellerSubscription(ByVal Cmd As SqlCommand, ByVal SoldAddonId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Cmd,
                "SELECT ISNULL(s.ResellerPackage, 0) FROM HB_tblSoldAddOns sa LEFT JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
            If value Is Nothing Then Throw New DataException("No record found: sold add-on " & General.ToText(SoldAddonId) & ".")
            Return CBool(value)
        End Function

        ''' <summary>
        ''' How much of a resource one unit of the company's sold add-on gives: the sold add-on's own
        ''' quantity (HB_tblSoldAddOnResources) or else its add-on type's (HB_tblAddOnTypeResources); 0
        ''' when neither names the resource or the add-on is not the company's. -1 is unlimited.
        ''' </summary>
        ''' <param name="ResourceId">The resource (HB_tblResources), e.g. "801" Skype for Business users per unit.</param>
        Public Shared Function GetSoldAddOnResourceInfo(ByVal SoldAddonId As Object, ByVal ResourceId As Object, ByVal CompanyId As Object) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT ISNULL(sr.Quantity, ISNULL(tr.Quantity, 0)) FROM HB_tblSoldAddOns sa " &
                "LEFT JOIN HB_tblSoldAddOnResources sr ON sr.SoldAddOnId = sa.SoldAddOnId AND sr.ResourceId = @ResourceId " &
                "LEFT JOIN HB_tblAddOnTypeResources tr ON tr.AddOnTypeId = sa.AddOnTypeId AND tr.ResourceId = @ResourceId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId AND sa.CompanyId = @CompanyId",
                General.Param("@ResourceId", General.ToInt(ResourceId)),
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)),
                General.Param("@CompanyId", General.ToInt(CompanyId))))
        End Function

        ''' <summary>
        ''' Adds a note to a sold add-on's history (HB_tblAddOnNotes), on the caller's connection and
        ''' transaction.
        ''' </summary>
        Public Shared Sub InsertAddOnNotes(ByVal Cmd As SqlCommand, ByVal SoldAddonId As Object, ByVal Comments As String, ByVal EmployeeId As Object)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblAddOnNotes (SoldAddOnId, Comments, EmployeeId, CreatedDate) VALUES (@SoldAddOnId, @Comments, @EmployeeId, GETDATE())",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
        End Sub

        ''' <summary>
        ''' One price of an add-on type the company sells (its own or its parent company's), by its id
        ''' (HB_tblAddOnPrices.AddOnPriceId, the "CycleId" add-ons are ordered with): AddOnPriceId,
        ''' AddOnTypeId, PGID, CycleId (the billing cycle), SetupPrice, Price, with the add-on type's
        ''' AddOnTypeName and PackageTypeId. No row otherwise.
        ''' </summary>
        Public Shared Function GetAddOnPrice(ByVal AddOnPriceId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT ap.AddOnPriceId, ap.AddOnTypeId, ap.PGID, ap.CycleId, ap.SetupPrice, ap.Price, a.AddOnTypeName, a.PackageTypeId " &
                "FROM HB_tblAddOnPrices ap INNER JOIN HB_tblAddOnTypes a ON a.AddOnTypeId = ap.AddOnTypeId " &
                "WHERE ap.AddOnPriceId = @AddOnPriceId AND ap.IsActive = 1 AND a.IsActive = 1 AND " &
                "(a.CompanyId = @CompanyId OR a.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))",
                General.Param("@AddOnPriceId", General.ToInt(AddOnPriceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' Records an add-on sold on a subscription (AccountId) and returns its SoldAddOnId.
        ''' </summary>
        ''' <param name="CycleId">The billing cycle it is charged per.</param>
        ''' <param name="Price">One unit's price for one cycle.</param>
        Public Shared Function InsertSoldAddOn(ByVal Cmd As SqlCommand, ByVal AddOnTypeId As Integer, ByVal AccountId As Integer, ByVal CustomerId As Integer,
                                               ByVal CompanyId As Integer, ByVal PGID As Integer, ByVal CycleId As Integer, ByVal Quantity As Integer,
                                               ByVal Price As Double) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblSoldAddOns (AddOnTypeId, AccountId, CustomerId, CompanyId, PGID, CycleId, Quantity, Price, Status, CreatedDate) " &
                "VALUES (@AddOnTypeId, @AccountId, @CustomerId, @CompanyId, @PGID, @CycleId, @Quantity, @Price, 1, GETDATE())",
                General.Param("@AddOnTypeId", AddOnTypeId),
                General.Param("@AccountId", AccountId),
                General.Param("@CustomerId", CustomerId),
                General.Param("@CompanyId", CompanyId),
                General.Param("@PGID", PGID),
                General.Param("@CycleId", CycleId),
                General.Param("@Quantity", Quantity),
                General.Param("@Price", Math.Round(Price, 2)))
        End Function


        ''' <summary>
        ''' The add-ons sold on a subscription of the package type, cancelled ones too, by SoldAddOnId: every
        ''' column of HB_tblSoldAddOns with the add-on type's AddOnTypeName, Description and PackageTypeId.
        ''' </summary>
        Public Shared Function GetAccountAddOns(ByVal PackageTypeId As Integer, ByVal SubscriptionId As Integer) As DataTable
            Return General.FillTable(Nothing, "SoldAddOns",
                "SELECT sa.*, t.AddOnTypeName, t.Description, t.PackageTypeId FROM HB_tblSoldAddOns sa " &
                "INNER JOIN HB_tblAddOnTypes t ON t.AddOnTypeId = sa.AddOnTypeId " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId " &
                "WHERE sa.AccountId = @SubscriptionId AND s.PackageTypeId = @PackageTypeId ORDER BY sa.SoldAddOnId",
                General.Param("@SubscriptionId", SubscriptionId),
                General.Param("@PackageTypeId", PackageTypeId))
        End Function

#End Region

    End Class

End Namespace
