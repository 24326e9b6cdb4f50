Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' New subscriptions and their sold packages, and the state of a subscription, written on the caller's
    ''' connection and transaction.
    ''' </summary>
    Partial Public Class Subscriptions

#Region "New subscriptions"

        ''' <summary>
        ''' Records a package sold to a customer (HB_tblSoldPackages) and returns its SoldPackageId.
        ''' </summary>
        ''' <param name="CycleId">The billing cycle it is charged per (4 monthly, 8 yearly…).</param>
        ''' <param name="Price">One unit's price for one cycle, after discount.</param>
        Public Shared Function InsertSoldPackage(ByVal Cmd As SqlCommand, ByVal PackageId As Integer, ByVal CustomerId As Integer, ByVal CompanyId As Integer,
                                                 ByVal PGID As Integer, ByVal CycleId As Integer, ByVal Quantity As Integer, ByVal Price As Double) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblSoldPackages (PackageId, CustomerId, CompanyId, PGID, CycleId, Quantity, Price, CreatedDate, UpdatedDate) " &
                "VALUES (@PackageId, @CustomerId, @CompanyId, @PGID, @CycleId, @Quantity, @Price, GETDATE(), GETDATE())",
                General.Param("@PackageId", PackageId),
                General.Param("@CustomerId", CustomerId),
                General.Param("@CompanyId", CompanyId),
                General.Param("@PGID", PGID),
                General.Param("@CycleId", CycleId),
                General.Param("@Quantity", Quantity),
                General.Param("@Price", Math.Round(Price, 2)))
        End Function

        ''' <summary>
        ''' Records a subscription (HB_tblSubscriptions), pending until the provisioning service has set
        ''' up its service, and returns its Id.
        ''' </summary>
        ''' <param name="Status">BusinessObjects.Hosting.Constants.ServiceStatus value.</param>
        ''' <param name="ResellerPackage">A reseller's own subscription with its parent company.</param>
        Public Shared Function InsertSubscription(ByVal Cmd As SqlCommand, ByVal PackageTypeId As Integer, ByVal SoldPackageId As Integer, ByVal CustomerId As Integer,
                                                  ByVal CompanyId As Integer, ByVal SubscriptionName As String, ByVal Status As Integer,
                                                  ByVal ResellerPackage As Boolean, ByVal EmployeeId As Integer, ByVal Comments As String,
                                                  ByVal SignUpDate As Date) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblSubscriptions (PackageTypeId, SoldPackageId, CustomerId, CompanyId, SubscriptionName, Status, IsPending, " &
                "ResellerPackage, CreatedByEmployeeId, Comments, CreatedDate, UpdatedDate) " &
                "VALUES (@PackageTypeId, @SoldPackageId, @CustomerId, @CompanyId, @SubscriptionName, @Status, 1, " &
                "@ResellerPackage, @EmployeeId, @Comments, @CreatedDate, GETDATE())",
                General.Param("@PackageTypeId", PackageTypeId),
                General.Param("@SoldPackageId", SoldPackageId),
                General.Param("@CustomerId", CustomerId),
                General.Param("@CompanyId", CompanyId),
                General.Param("@SubscriptionName", If(SubscriptionName, String.Empty)),
                General.Param("@Status", Status),
                General.Param("@ResellerPackage", ResellerPackage),
                General.Param("@EmployeeId", EmployeeId),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@CreatedDate", SignUpDate))
        End Function

#End Region

#Region "State"

        ''' <summary>
        ''' The company's subscription of the package type with its plan and billing: Id, CustomerId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, SoldPackageId, PackageId, PGID,
        ''' CycleId, Quantity, Price. No row when the company has no such subscription.
        ''' </summary>
        Public Shared Function GetCompanySubscription(ByVal Cmd As SqlCommand, ByVal CompanyId As Integer, ByVal Id As Integer, ByVal PackageTypeId As Integer) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT s.Id, s.CustomerId, s.SubscriptionName, s.Status, s.IsPending, s.IsSuspended, s.IsCancelled, s.SoldPackageId, " &
                "ISNULL(sp.PackageId, 0) AS PackageId, ISNULL(sp.PGID, 0) AS PGID, ISNULL(sp.CycleId, 0) AS CycleId, " &
                "ISNULL(sp.Quantity, 1) AS Quantity, ISNULL(sp.Price, 0) AS Price " &
                "FROM HB_tblSubscriptions s LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "WHERE s.Id = @Id AND s.CompanyId = @CompanyId AND s.PackageTypeId = @PackageTypeId",
                General.Param("@Id", Id),
                General.Param("@CompanyId", CompanyId),
                General.Param("@PackageTypeId", PackageTypeId))
        End Function

        ''' <summary>
        ''' Sets a subscription's state flags and status, and adds the comments to its history.
        ''' </summary>
        Public Shared Sub UpdateSubscriptionState(ByVal Cmd As SqlCommand, ByVal Id As Integer, ByVal IsSuspended As Boolean, ByVal IsCancelled As Boolean,
                                                  ByVal Status As Integer, ByVal Comments As String)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSubscriptions SET IsSuspended = @IsSuspended, IsCancelled = @IsCancelled, Status = @Status, " &
                "Comments = CASE WHEN @Comments = N'' THEN Comments ELSE Comments + @Separator + @Comments END, UpdatedDate = GETDATE() WHERE Id = @Id",
                General.Param("@IsSuspended", IsSuspended),
                General.Param("@IsCancelled", IsCancelled),
                General.Param("@Status", Status),
                General.Param("@Comments", If(Comments, String.Empty).Trim()),
                General.Param("@Separator", Environment.NewLine),
                General.Param("@Id", Id))
        End Sub

#End Region

    End Class

End Namespace
