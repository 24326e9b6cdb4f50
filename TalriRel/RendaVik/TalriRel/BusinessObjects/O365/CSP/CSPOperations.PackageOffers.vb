Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels.Entities.CSP.Products
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    Partial Public Class CSPOperations

#Region "Offers and products of a plan"

        ''' <summary>
        ''' The active CSP offers of a Microsoft 365 plan priced in the payment group and billing cycle (CycleId:
        ''' HB_tblBillingCycles), when the plan is sold in the market CountryId (0: any): OfferId (the plan's
        ''' offer, HB_tblO365PackageOffers.PackageOfferId), MSOfferId and MSOfferName (Microsoft's), CustomOfferName
        ''' (the name the plan sells it as), UnitPrice, SetupPrice and IsAddOn, by name. The culture (LocaleId)
        ''' does not narrow the offers.
        ''' </summary>
        Public Shared Function GetAllCSPPackageOffersWithPrice(ByVal PackageId As Object, ByVal PaymentGroupId As Object, ByVal CycleId As Object,
                                                               ByVal CountryId As Object, ByVal LocaleId As Object) As DataTable
            Return General.FillTable(Nothing, "PackageOffers",
                "SELECT o.PackageOfferId AS OfferId, o.OfferId AS MSOfferId, o.MSOfferName, o.OfferName AS CustomOfferName, " &
                "o.Price AS UnitPrice, o.SetupPrice, o.IsAddOn FROM HB_tblO365PackageOffers o " &
                "INNER JOIN HB_tblPackages p ON p.PackageId = o.PackageId " &
                "WHERE o.PackageId = @PackageId AND o.PGId = @PGId AND o.CycleId = @CycleId AND o.IsActive = 1 " &
                "AND (@CountryId = 0 OR p.CountryID = @CountryId) ORDER BY o.OfferName",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@PGId", General.ToInt(PaymentGroupId)),
                General.Param("@CycleId", General.ToInt(CycleId)),
                General.Param("@CountryId", General.ToInt(CountryId)))
        End Function

        ''' <summary>
        ''' The commercial SaaS products (third-party SKUs of the CSP marketplace) of a company's Microsoft 365
        ''' plan sold through the partner profile in the market (CountryId, 0: any), priced in the payment group:
        ''' one row per product SKU with PPPId and ProdDetailId (the plan's first row of it), ProdId, SkuId,
        ''' ProdTitle, SkuTitle, PublisherName, IsTrial, IsRemovedFromBackend (no price of it is active) and
        ''' PackagePriceDetails (its prices as JSON, a list of SkuPriceInfo; IsSelectedInPackage for the active
        ''' ones). Narrowed by ProductTitle, SkuTitle and PublisherName (parts of the names; empty: any), CycleId
        ''' (-1: any), Trial (-1 any, 0 paid, 1 trial) and ActiveOnly (the removed SKUs left out); MaxRows -1 is
        ''' all. The culture (LocaleId) does not narrow them. With Cmd it is read on the caller's connection.
        ''' </summary>
        Public Shared Function GetCSPPlan3rdPartyProducts(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal PartnerProfileId As Object, ByVal CountryId As Object,
                                                          ByVal LocaleId As Object, ByVal PaymentGroupId As Object, ByVal PackageId As Object,
                                                          ByVal ProductTitle As String, ByVal SkuTitle As String, ByVal PublisherName As String,
                                                          ByVal CycleId As Integer, ByVal Trial As Integer, ByVal ActiveOnly As Boolean, ByVal MaxRows As Integer) As DataTable
            Dim prices As DataTable = General.FillTable(Cmd, "ProductPrices",
                "SELECT s.* FROM HB_tblO365PackageSaaSProducts s INNER JOIN HB_tblPackages p ON p.PackageId = s.PackageId " &
                "WHERE s.PackageId = @PackageId AND s.PGId = @PGId AND p.CompanyId = @CompanyId AND p.PartnerProfileID = @PartnerProfileId " &
                "AND (@CountryId = 0 OR p.CountryID = @CountryId) AND (@CycleId = -1 OR s.CycleId = @CycleId) " &
                "AND (@Trial = -1 OR s.IsTrial = @Trial) AND (@ActiveOnly = 0 OR s.IsActive = 1) " &
                "AND (@ProductTitle = N'' OR s.ProductName LIKE N'%' + @ProductTitle + N'%') AND (@SkuTitle = N'' OR s.SkuTitle LIKE N'%' + @SkuTitle + N'%') " &
                "AND (@PublisherName = N'' OR s.PublisherName LIKE N'%' + @PublisherName + N'%') " &
                "ORDER BY s.ProductName, s.SkuTitle, s.PackageSaaSProductId",
                General.Param("@PackageId", General.ToInt(PackageId)), General.Param("@PGId", General.ToInt(PaymentGroupId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)), General.Param("@PartnerProfileId", General.ToInt(PartnerProfileId)),
                General.Param("@CountryId", General.ToInt(CountryId)), General.Param("@CycleId", CycleId), General.Param("@Trial", Trial),
                General.Param("@ActiveOnly", If(ActiveOnly, 1, 0)), General.Param("@ProductTitle", If(ProductTitle, String.Empty).Trim()),
                General.Param("@SkuTitle", If(SkuTitle, String.Empty).Trim()), General.Param("@PublisherName", If(PublisherName, String.Empty).Trim()))

            Dim products As New DataTable("PlanProducts")
            For Each column As String In {"PPPId", "ProdDetailId"}
                products.Columns.Add(column, GetType(Integer))
            Next
            For Each column As String In {"ProdId", "SkuId", "ProdTitle", "SkuTitle", "PublisherName", "PackagePriceDetails"}
                products.Columns.Add(column, GetType(String))
            Next
            products.Columns.Add("IsTrial", GetType(Boolean))
            products.Columns.Add("IsRemovedFromBackend", GetType(Boolean))
            For Each sku In prices.Rows.Cast(Of DataRow)().GroupBy(Function(r) CStr(r("ProductId")) & ":" & CStr(r("SkuId")))
                If MaxRows >= 0 AndAlso products.Rows.Count >= MaxRows Then Exit For
                Dim first As DataRow = sku.First()
                Dim list As List(Of SkuPriceInfo) = sku.Select(Function(r) New SkuPriceInfo With {
                    .CommitmentTerm = General.ToText(r("CommitmentTerm")),
                    .BillingCycleType = CycleType(CInt(r("CycleId"))),
                    .SalePrice = CDbl(r("Price")),
                    .IsSelectedInPackage = CBool(r("IsActive"))}).ToList()
                products.Rows.Add(CInt(first("PackageSaaSProductId")), CInt(first("PackageSaaSProductId")), first("ProductId"), first("SkuId"),
                                  first("ProductName"), If(General.ToText(first("SkuTitle")) = String.Empty, first("ProductName"), first("SkuTitle")),
                                  first("PublisherName"), JsonConvert.SerializeObject(list), CBool(first("IsTrial")),
                                  Not sku.Any(Function(r) CBool(r("IsActive"))))
            Next
            Return products
        End Function

        ''' <summary>
        ''' How a price billed in the panel's billing cycle is billed within its CSP term.
        ''' </summary>
        Private Shared Function CycleType(ByVal CycleId As Integer) As BillingCycleType
            Select Case CycleId
                Case 4 : Return BillingCycleType.Monthly
                Case 8 : Return BillingCycleType.Annual
                Case 18 : Return BillingCycleType.OneTime
                Case Else : Return BillingCycleType.None
            End Select
        End Function

#End Region

    End Class

End Namespace
