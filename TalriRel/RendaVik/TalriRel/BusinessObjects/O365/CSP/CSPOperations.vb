Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    ''' <summary>
    ''' Microsoft 365 packages sold through the Cloud Solution Provider (CSP) programme.
    ''' </summary>
    Partial Public Class CSPOperations

        ''' <summary>
        ''' A Microsoft 365 package with its prices and offers, as three tables: 0 "Package" (the
        ''' package, HB_tblPackages), 1 "PackagePrices" (its prices per payment group and billing cycle,
        ''' HB_tblPackagePrices) and 2 "SaaSComponents" (its CSP offers, one row per offer, payment group
        ''' and billing cycle, HB_tblO365PackageOffers: PackageOfferId, OfferId, OfferName, PGId with the
        ''' group's PGName, CycleId, SetupPrice, Price, IsActive). Throws "No record found" when there is
        ''' no Microsoft 365 package with that id.
        ''' </summary>
        Public Shared Function GetO365PackageDetailByPackageID(ByVal PackageId As Object) As DataSet
            Dim id As Integer = DBCore.General.ToInt(PackageId)
            Dim ds As New DataSet("O365Package")
            DBCore.General.FillDataSet(ds, "Package", Nothing,
                "SELECT * FROM HB_tblPackages WHERE PackageId = @PackageId AND PackageTypeId = @PackageTypeId",
                DBCore.General.Param("@PackageId", id),
                DBCore.General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.Office365)))
            If ds.Tables("Package").Rows.Count = 0 Then
                Throw New DataException("No record found: Microsoft 365 package " & id & ".")
            End If
            DBCore.General.FillDataSet(ds, "PackagePrices", Nothing,
                "SELECT PackagePriceId, PackageId, PGID, CycleId, SetupPrice, Price, PercentageDiscount, IsActive " &
                "FROM HB_tblPackagePrices WHERE PackageId = @PackageId ORDER BY PGID, CycleId",
                DBCore.General.Param("@PackageId", id))
            DBCore.General.FillDataSet(ds, "SaaSComponents", Nothing,
                "SELECT o.PackageOfferId, o.PackageId, o.OfferId, o.OfferName, o.PGId, pg.PGName, o.CycleId, o.SetupPrice, o.Price, o.IsActive " &
                "FROM HB_tblO365PackageOffers o LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = o.PGId " &
                "WHERE o.PackageId = @PackageId ORDER BY o.OfferName, o.PGId, o.CycleId",
                DBCore.General.Param("@PackageId", id))
            Return ds
        End Function

    End Class

End Namespace
