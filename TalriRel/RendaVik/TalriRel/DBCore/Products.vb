Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Packages (plans) of the catalogue (HB_tblPackages), the packages sold to customers
    ''' (HB_tblSoldPackages) and a reseller company's markup and commission on a package
    ''' (HB_tblResellerMarkups, ItemType 1).
    ''' </summary>
    Public Class Products

        ''' <summary>
        ''' The markup row kind of a package in HB_tblResellerMarkups.
        ''' </summary>
        Friend Const MarkupItemPackage As Integer = 1

        ''' <summary>
        ''' The condition on a package row "p" that the company @CompanyId sells it: its own packages and its
        ''' parent company's (a reseller sells its provider's plans).
        ''' </summary>
        Friend Const SoldByCompany As String = "(p.CompanyId = @CompanyId OR p.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))"

        ''' <summary>
        ''' Whether the company sells the package (SoldByCompany).
        ''' </summary>
        Public Shared Function IsSoldByCompany(ByVal PackageId As Object, ByVal CompanyId As Object) As Boolean
            Return General.ToInt(General.ExecuteScalar(Nothing, "SELECT COUNT(*) FROM HB_tblPackages p WHERE p.PackageId = @PackageId AND " & SoldByCompany,
                General.Param("@PackageId", General.ToInt(PackageId)), General.Param("@CompanyId", General.ToInt(CompanyId)))) > 0
        End Function

        ''' <summary>
        ''' The package (IsResellerPackage also as ResellerPackage), with the company's Markup and ComissioninPercentage on it (0 when the company
        ''' has none).
        ''' </summary>
        Public Shared Function GetProduct(ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetProduct(Nothing, PackageId, CompanyId)
        End Function

        ''' <summary>
        ''' The package with the company's markup and commission, read on the caller's command (its
        ''' connection and transaction) when Cmd is given.
        ''' </summary>
        Public Shared Function GetProduct(ByVal Cmd As SqlCommand, ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT p.*, p.IsResellerPackage AS ResellerPackage, ISNULL(m.Markup, 0) AS Markup, ISNULL(m.ComissioninPercentage, 0) AS ComissioninPercentage " &
                "FROM HB_tblPackages p " &
                "LEFT JOIN HB_tblResellerMarkups m ON m.ItemType = @ItemType AND m.ItemId = p.PackageId AND m.CompanyId = @CompanyId " &
                "WHERE p.PackageId = @PackageId",
                General.Param("@ItemType", MarkupItemPackage),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

        ''' <summary>
        ''' The payment groups the package is priced in (those of its HB_tblPackagePrices rows and, for a
        ''' Microsoft 365 package, of its offers' and commercial SaaS products' prices), each once: PGID,
        ''' PGName, CurrencySymbol, CurrencyCode and IsDefault, the company's default group first. No row
        ''' when the package has no price.
        ''' </summary>
        Public Shared Function GetPackagePaymentGroups(ByVal PackageId As Object) As SqlDataReader
            Return Billing.GetPricedPaymentGroups(PackagePriceRows, "PackageId", PackageId)
        End Function

        ''' <summary>
        ''' Every price row of the packages (PackageId, PGID): package prices, Microsoft 365 offer prices and
        ''' commercial SaaS product prices.
        ''' </summary>
        Private Const PackagePriceRows As String = "(SELECT PackageId, PGID FROM HB_tblPackagePrices UNION SELECT PackageId, PGId AS PGID FROM HB_tblO365PackageOffers " &
            "UNION SELECT PackageId, PGId AS PGID FROM HB_tblO365PackageSaaSProducts) prices"

        ''' <summary>
        ''' The package types (HB_tblPackageTypes), by id: PackageTypeId (Utility.Constants.PackageTypes),
        ''' PackageTypeName, Trans_Id (the resource key of the type's display name) and IsActive.
        ''' </summary>
        Public Shared Function GetPackageTypesDT() As DataTable
            Return General.FillTable(Nothing, "PackageTypes", PackageTypesQuery)
        End Function

        ''' <summary>
        ''' The package types (as GetPackageTypesDT) in the named table of the DataSet, which is returned.
        ''' </summary>
        Public Shared Function GetPackageTypes(ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing, PackageTypesQuery)
            Return Ds
        End Function

        Private Const PackageTypesQuery As String = "SELECT PackageTypeId, PackageTypeName, Trans_Id, IsActive FROM HB_tblPackageTypes ORDER BY PackageTypeId"

        ''' <summary>
        ''' The provider (ProviderId of the package) of a sold package, as a String. Throws "No record
        ''' found" when the sold package is not of that package type.
        ''' </summary>
        Public Shared Function GetProviderIDBySoldPackageID(ByVal PackageTypeId As Object, ByVal SoldPackageId As Object) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT p.ProviderId FROM HB_tblSoldPackages sp INNER JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "WHERE sp.SoldPackageId = @SoldPackageId AND p.PackageTypeId = @PackageTypeId",
                General.Param("@SoldPackageId", General.ToInt(SoldPackageId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
            If value Is Nothing Then
                Throw New DataException("No record found: sold package " & CStr(SoldPackageId) & " of package type " & CStr(PackageTypeId) & ".")
            End If
            Return value.ToString()
        End Function

        ''' <summary>
        ''' Sets the quantity of the sold package behind a subscription of the package type.
        ''' </summary>
        Public Shared Sub UpdateSoldPackageQuantity(ByVal Cmd As SqlCommand, ByVal AccountId As Object, ByVal Quantity As Integer, ByVal PackageTypeId As Object)
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSoldPackages SET Quantity = @Quantity, UpdatedDate = GETDATE() WHERE SoldPackageId IN " &
                "(SELECT SoldPackageId FROM HB_tblSubscriptions WHERE Id = @AccountId AND PackageTypeId = @PackageTypeId)",
                General.Param("@Quantity", Quantity),
                General.Param("@AccountId", General.ToInt(AccountId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
            If changed = 0 Then
                Throw New DataException("No record found: subscription " & CStr(AccountId) & " of package type " & CStr(PackageTypeId) & ".")
            End If
        End Sub

#Region "Product editors"

        ''' <summary>
        ''' Fills the named table of the DataSet with the company's packages of a package type and returns
        ''' the DataSet: PackageId, PackageName, ResellerPackage (a plan sold to resellers), IsSingleVM,
        ''' ADDomainId, CountryID, PartnerProfileID, ProviderId and IsActive, by name. ProviderId and
        ''' IsActive narrow the list; "-1" (or blank) takes every provider, every state.
        ''' </summary>
        Public Shared Function GetPackagesByPackageTypeId(ByVal PackageTypeId As Object, ByVal CompanyId As Object, ByVal ProviderId As Object, ByVal IsActive As Object,
                                                          ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT PackageId, PackageName, IsResellerPackage AS ResellerPackage, IsSingleVM, ADDomainId, CountryID, PartnerProfileID, ProviderId, IsActive " &
                "FROM HB_tblPackages WHERE PackageTypeId = @PackageTypeId AND CompanyId = @CompanyId " &
                "AND (@ProviderId = -1 OR ProviderId = @ProviderId) AND (@IsActive = -1 OR IsActive = @IsActive) ORDER BY PackageName, PackageId",
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@ProviderId", General.ToInt(ProviderId, -1)),
                General.Param("@IsActive", General.ToInt(IsActive, -1)))
            Return Ds
        End Function

        ''' <summary>
        ''' Checks that the package is priced in the payment group (has an HB_tblPackagePrices row in it);
        ''' throws "No record found" when it is not.
        ''' </summary>
        Public Shared Sub CheckPackagePGID(ByVal PGID As Object, ByVal PackageId As Object)
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblPackagePrices WHERE PackageId = @PackageId AND PGID = @PGID",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@PGID", General.ToInt(PGID)))
            If General.ToInt(value) = 0 Then
                Throw New DataException("No record found: package " & CStr(PackageId) & " has no price in payment group " & CStr(PGID) & ".")
            End If
        End Sub

        ''' <summary>
        ''' The billing cycles the package is priced for (CycleId of its HB_tblPackagePrices rows), each once.
        ''' </summary>
        Public Shared Function GetPackageCycles(ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT DISTINCT CycleId FROM HB_tblPackagePrices WHERE PackageId = @PackageId ORDER BY CycleId",
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

        ''' <summary>
        ''' The active prices of a package the company sells, as the cycle pickers offer them: CycleID (the price
        ''' row, HB_tblPackagePrices.PackagePriceId, which an order names as its CycleId), BillingCycleId (the
        ''' billing cycle it is charged per), PGID, SetupPrice and Price; the company's default payment group
        ''' first (as GetPackagePaymentGroups orders them), then by billing cycle. Throws "No records found"
        ''' when there is none.
        ''' </summary>
        Public Shared Function GetBillingCyclesByPackageId(ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("package " & General.ToText(PackageId) & " has no active price the company sells",
                "SELECT pp.PackagePriceId AS CycleID, pp.CycleId AS BillingCycleId, pp.PGID, pp.SetupPrice, pp.Price FROM HB_tblPackagePrices pp " &
                "INNER JOIN HB_tblPackages p ON p.PackageId = pp.PackageId LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = pp.PGID " &
                "WHERE pp.PackageId = @PackageId AND pp.IsActive = 1 AND " & SoldByCompany & " " &
                "ORDER BY ISNULL(pg.IsDefault, 0) DESC, pp.PGID, pp.CycleId, pp.PackagePriceId",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The billing cycles (CycleID, HB_tblBillingCycles) a Microsoft 365 package the company sells has
        ''' active offers priced in the payment group (HB_tblO365PackageOffers), each once, shortest first.
        ''' Throws "No records found" when there is none (a package that sells only commercial SaaS products).
        ''' </summary>
        Public Shared Function GetPackageCyclesWithPriceForO365Offers(ByVal PackageId As Object, ByVal PaymentGroupId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("package " & General.ToText(PackageId) & " has no Microsoft 365 offer priced in payment group " & General.ToText(PaymentGroupId),
                "SELECT DISTINCT o.CycleId AS CycleID FROM HB_tblO365PackageOffers o INNER JOIN HB_tblPackages p ON p.PackageId = o.PackageId " &
                "WHERE o.PackageId = @PackageId AND o.PGId = @PGId AND o.IsActive = 1 AND " & SoldByCompany & " ORDER BY o.CycleId",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@PGId", General.ToInt(PaymentGroupId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The active prices of the commercial SaaS products of a Microsoft 365 package the company sells, in the
        ''' payment group (HB_tblO365PackageSaaSProducts), shortest billing cycle first: PackageSaaSProductId,
        ''' ProductId, SkuId, ProductName, SkuTitle, CycleId and PackagePriceDetails, the row's price as JSON (a
        ''' list of one RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo: CommitmentTerm,
        ''' BillingCycleType, SalePrice, IsSelectedInPackage). Throws "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetPackageCommercialSaaSProdsPriceDetailsWithPGId(ByVal CompanyId As Object, ByVal PackageId As Object, ByVal PaymentGroupId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("package " & General.ToText(PackageId) & " has no commercial SaaS product priced in payment group " & General.ToText(PaymentGroupId),
                "SELECT s.PackageSaaSProductId, s.ProductId, s.SkuId, s.ProductName, s.SkuTitle, s.CycleId, " &
                "N'[{""CommitmentTerm"":""' + s.CommitmentTerm + N'"",""BillingCycleType"":""' + " &
                "CASE s.CycleId WHEN 4 THEN N'Monthly' WHEN 8 THEN N'Annual' WHEN 18 THEN N'OneTime' ELSE N'None' END + " &
                "N'"",""SalePrice"":' + CAST(s.Price AS NVARCHAR(50)) + N',""IsSelectedInPackage"":true}]' AS PackagePriceDetails " &
                "FROM HB_tblO365PackageSaaSProducts s INNER JOIN HB_tblPackages p ON p.PackageId = s.PackageId " &
                "WHERE s.PackageId = @PackageId AND s.PGId = @PGId AND s.IsActive = 1 AND " & SoldByCompany & " " &
                "ORDER BY s.CycleId, s.PackageSaaSProductId",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@PGId", General.ToInt(PaymentGroupId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The payment groups the package's per-resource prices are in (PGID of its
        ''' HB_tblPackageResourcePrices rows), each once.
        ''' </summary>
        Public Shared Function GetPackagePaymentGroupsFromResourcePrices(ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT DISTINCT PGID FROM HB_tblPackageResourcePrices WHERE PackageId = @PackageId ORDER BY PGID",
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

        ''' <summary>
        ''' The packages the company lets a customer upgrade the package to (PackageIdToSwitch).
        ''' </summary>
        Public Shared Function GetPackageUpGrades(ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetPackageSwitches(PackageId, CompanyId, True)
        End Function

        ''' <summary>
        ''' The packages the company lets a customer downgrade the package to (PackageIdToSwitch).
        ''' </summary>
        Public Shared Function GetPackageDownGrades(ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetPackageSwitches(PackageId, CompanyId, False)
        End Function

        Private Shared Function GetPackageSwitches(ByVal PackageId As Object, ByVal CompanyId As Object, ByVal Upgrades As Boolean) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT PackageIdToSwitch FROM HB_tblPackageSwitches WHERE PackageId = @PackageId AND CompanyId = @CompanyId AND IsUpgrade = @IsUpgrade ORDER BY Id",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@IsUpgrade", Upgrades))
        End Function

        ''' <summary>
        ''' The add-on types (AddOnTypeId) the company offers with the package.
        ''' </summary>
        Public Shared Function GetPackagesAddOn(ByVal PackageId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT AddOnTypeId FROM HB_tblPackageAddOns WHERE PackageId = @PackageId AND CompanyId = @CompanyId ORDER BY Id",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

    End Class

End Namespace
