Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ActiveDirectory

#Region "Active Directory subscriptions"

        ''' <summary>
        ''' The Active Directory subscriptions (HB_tblSubscriptions of package type 3) of a customer that are
        ''' not cancelled, with the directory domain of their plan: Id, CustomerId, CompanyId, PackageId,
        ''' PackageName, ADDomainId, Status, IsPending and IsSuspended, oldest first. Id and PackageId
        ''' narrow the list to one subscription or one plan; 0 takes all.
        ''' </summary>
        Public Shared Function GetADHosting(ByVal Id As Integer, ByVal CustomerId As Object, ByVal PackageId As Integer) As DataTable
            Return General.FillTable(Nothing, "ADHosting",
                "SELECT s.Id, s.CustomerId, s.CompanyId, p.PackageId, p.PackageName, p.ADDomainId, s.Status, s.IsPending, s.IsSuspended " &
                "FROM HB_tblSubscriptions s INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "INNER JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "WHERE s.PackageTypeId = @PackageTypeId AND s.CustomerId = @CustomerId AND s.IsCancelled = 0 " &
                "AND (@Id = 0 OR s.Id = @Id) AND (@PackageId = 0 OR p.PackageId = @PackageId) ORDER BY s.Id",
                General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.ActiveDirectory)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@Id", Id),
                General.Param("@PackageId", PackageId))
        End Function

#End Region

    End Class

End Namespace
