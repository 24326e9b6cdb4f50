Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' What the hosted services (subscriptions) of every type have in common.
    ''' </summary>
    <Serializable()>
    Public Class ServiceHostingBase

        ''' <summary>
        ''' The service-queue action of a package switch (HB_tblServiceQueue.Action).
        ''' </summary>
        Public Const SwitchPackageAction As String = "SwitchPackage"

        ''' <summary>
        ''' Queues moving the company's subscription HostingId of the given service type to another
        ''' package and billing cycle, for the provisioning service to carry out, and returns the id of
        ''' the queued task. The new package must be of the same service type, be sold by the company
        ''' (its own or its parent company's) and be priced in the billing cycle. An unknown
        ''' subscription or package, or the package the subscription already has, throws
        ''' InvalidOperationException; a cycle the package has no price for ArgumentOutOfRangeException.
        ''' </summary>
        Public Shared Function SwitchPackage(ByVal HostingId As Integer, ByVal CompanyId As Integer, ByVal HostingType As Constants.ServiceTypes,
                                             ByVal EmployeeId As Integer, ByVal NewPackageId As Integer, ByVal CycleId As Integer, ByVal Comments As String) As String
            Dim subscription As DataTable = General.FillTable(Nothing, "Subscription",
                "SELECT s.Id, s.CustomerId, s.PackageTypeId, ISNULL(sp.PackageId, 0) AS PackageId FROM HB_tblSubscriptions s " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "WHERE s.Id = @HostingId AND s.CompanyId = @CompanyId AND s.PackageTypeId = @PackageTypeId AND s.IsCancelled = 0",
                General.Param("@HostingId", HostingId), General.Param("@CompanyId", CompanyId), General.Param("@PackageTypeId", CInt(HostingType)))
            If subscription.Rows.Count = 0 Then
                Throw New InvalidOperationException("Subscription " & HostingId & " is not an active " & HostingType.ToString() & " subscription of the company.")
            End If
            If CInt(subscription.Rows(0)("PackageId")) = NewPackageId Then
                Throw New InvalidOperationException("The subscription already has package " & NewPackageId & ".")
            End If
            Dim package As Object = General.ExecuteScalar(Nothing,
                "SELECT p.PackageId FROM HB_tblPackages p INNER JOIN HB_tblCompanies c ON c.CompanyId = @CompanyId " &
                "WHERE p.PackageId = @PackageId AND p.PackageTypeId = @PackageTypeId AND p.IsActive = 1 " &
                "AND (p.CompanyId = c.CompanyId OR p.CompanyId = c.ParentCompanyId)",
                General.Param("@CompanyId", CompanyId), General.Param("@PackageId", NewPackageId), General.Param("@PackageTypeId", CInt(HostingType)))
            If package Is Nothing Then
                Throw New InvalidOperationException("Package " & NewPackageId & " is not a " & HostingType.ToString() & " package the company sells.")
            End If
            If General.ExecuteScalar(Nothing, "SELECT PackagePriceId FROM HB_tblPackagePrices WHERE PackageId = @PackageId AND CycleId = @CycleId AND IsActive = 1",
                                     General.Param("@PackageId", NewPackageId), General.Param("@CycleId", CycleId)) Is Nothing Then
                Throw New ArgumentOutOfRangeException(NameOf(CycleId), CycleId, "Package " & NewPackageId & " has no price for billing cycle " & CycleId & ".")
            End If
            Dim taskId As Integer = DBCore.ServiceHosting.InsertServiceJob(Nothing, CompanyId, CInt(subscription.Rows(0)("CustomerId")), HostingId, CInt(HostingType),
                                                                           SwitchPackageAction, NewPackageId, CycleId, EmployeeId, Comments, String.Empty, 1)
            Return taskId.ToString()
        End Function

    End Class

End Namespace
