Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    Partial Public Class O365Hosting

#Region "Price"

        ''' <summary>
        ''' The price of a Microsoft 365 order. Its offers are billed one by one as they are bought
        ''' (SubscribeOffers), so the tenant's subscription itself costs nothing; CycleId is the billing cycle
        ''' (HB_tblBillingCycles) the package's active offers or commercial SaaS products are priced in, in the
        ''' payment group PaymentGroupId (0: the first such group).
        ''' </summary>
        Protected Overrides Function ReadPrice() As OrderPrice
            Dim group As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 prices.PGId FROM (SELECT PackageId, PGId, CycleId, IsActive FROM HB_tblO365PackageOffers " &
                "UNION SELECT PackageId, PGId, CycleId, IsActive FROM HB_tblO365PackageSaaSProducts) prices INNER JOIN HB_tblPackages p ON p.PackageId = prices.PackageId " &
                "WHERE prices.PackageId = @PackageId AND prices.CycleId = @CycleId AND prices.IsActive = 1 AND (@PGId = 0 OR prices.PGId = @PGId) AND " &
                DBCore.Products.SoldByCompany & " ORDER BY prices.PGId",
                General.Param("@PackageId", PackageId), General.Param("@CycleId", CycleId), General.Param("@PGId", PaymentGroupId), General.Param("@CompanyId", CompanyId))
            If group Is Nothing Then
                Throw New OrderRefusedException(ResponseCodes.InvalidCycle, "Package " & PackageId & " is not a package the company sells with an offer in billing cycle " & CycleId & " and payment group " & PaymentGroupId & ".")
            End If
            Dim price As New OrderPrice With {.ItemId = PackageId, .PGID = CInt(group), .BillingCycleId = CycleId}
            ReadPackage(price)
            Return price
        End Function

#End Region

    End Class

End Namespace
