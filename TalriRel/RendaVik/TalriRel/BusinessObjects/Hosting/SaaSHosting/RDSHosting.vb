Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' Remote Desktop Services hosting (package type 22): an order of published desktops and applications
    ''' for the customer's hosted organisation (OU), and the priced components of an RDS package.
    ''' </summary>
    <Serializable()>
    Public Class RDSHosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The domain the users' session hosts answer for (the organisation's primary domain); empty: the
        ''' order's DomainName.
        ''' </summary>
        Public Property PrimaryDomainName As String = String.Empty

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.RDS), "RDS Hosting", True)
        End Sub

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

        ''' <summary>
        ''' The primary domain falls back on the order's domain.
        ''' </summary>
        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            If String.IsNullOrWhiteSpace(PrimaryDomainName) Then PrimaryDomainName = DomainName
            MyBase.CheckOrder(Price)
        End Sub

    End Class

End Namespace
