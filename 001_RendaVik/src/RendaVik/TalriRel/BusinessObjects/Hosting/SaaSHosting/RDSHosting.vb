Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' Remote Desktop Services hosting (package type 22).
    ''' </summary>
    Public Class RDSHosting

        ''' <summary>
        ''' The priced components of an RDS package (HB_tblRDSPackagePrices): RDSPackagePriceId,
        ''' PackageId, ComponentName, PGId with the group's PGName, CycleId, SetupPrice and Price, by
        ''' component, payment group and cycle. Empty when the package has none.
        ''' </summary>
        Public Function GETRDSPackagePrice(ByVal PackageId As Object) As DataTable
            Return DBCore.General.FillTable(Nothing, "RDSPackagePrices",
                "SELECT r.RDSPackagePriceId, r.PackageId, r.ComponentName, r.PGId, pg.PGName, r.CycleId, r.SetupPrice, r.Price " &
                "FROM HB_tblRDSPackagePrices r LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = r.PGId " &
                "WHERE r.PackageId = @PackageId ORDER BY r.ComponentName, r.PGId, r.CycleId",
                DBCore.General.Param("@PackageId", DBCore.General.ToInt(PackageId)))
        End Function

    End Class

End Namespace
