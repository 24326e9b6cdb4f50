Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A service plan (package, HB_tblPackages) as the API lists it. A company sells its own plans and
    ''' its parent company's; reseller plans (IsResellerPlan) are the plans sold to resellers, the others
    ''' are sold to end customers.
    ''' </summary>
    <Serializable()>
    Public Class HostingPlan

#Region "Properties"
        Public Property PlanId As Integer

        Public Property PlanName As String = String.Empty

        Public Property Description As String = String.Empty

        ''' <summary>
        ''' The service type (Constants.ServiceTypes, the package type).
        ''' </summary>
        Public Property ServiceTypeId As Integer

        ''' <summary>
        ''' A plan sold to resellers rather than to end customers.
        ''' </summary>
        Public Property IsResellerPlan As Boolean
#End Region

#Region "Shared functions"
        Private Const PlanColumns As String = "p.PackageId, p.PackageName, p.Description, p.PackageTypeId, p.IsResellerPackage"

        ''' <summary>
        ''' The active plans of a service type the company sells, reseller plans or end-customer plans,
        ''' by name.
        ''' </summary>
        Public Shared Function GetPlansList(ByVal CompanyId As Integer, ByVal ServiceTypeId As Integer, ByVal ResellerPlans As Boolean) As List(Of HostingPlan)
            Return GetPlansList(CompanyId, ServiceTypeId, Nothing, ResellerPlans)
        End Function

        ''' <summary>
        ''' As GetPlansList, the plans with a price in the payment group.
        ''' </summary>
        Public Shared Function GetPlansList(ByVal CompanyId As Integer, ByVal ServiceTypeId As Integer, ByVal PaymentGroupId As Integer?, ByVal ResellerPlans As Boolean) As List(Of HostingPlan)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT " & PlanColumns & " FROM HB_tblPackages p WHERE p.PackageTypeId = @PackageTypeId AND p.IsActive = 1 " &
                "AND p.IsResellerPackage = @IsResellerPackage AND " & DBCore.Products.SoldByCompany & " " &
                "AND (@PGID = -1 OR p.PackageId IN (SELECT PackageId FROM HB_tblPackagePrices WHERE PGID = @PGID)) ORDER BY p.PackageName, p.PackageId",
                DBCore.General.Param("@PackageTypeId", ServiceTypeId),
                DBCore.General.Param("@IsResellerPackage", ResellerPlans),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@PGID", If(PaymentGroupId, -1)))
                Return ReadAll(reader)
            End Using
        End Function

        ''' <summary>
        ''' The payment groups a plan the company sells is priced in, the default first. Empty when the
        ''' company does not sell the plan.
        ''' </summary>
        Public Shared Function GetPaymentGroupsOfPlan(ByVal PlanId As Integer, ByVal CompanyId As Integer) As List(Of PaymentGroup)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT pg.PGID, pg.PGName, pg.CurrencySymbol, pg.CurrencyCode, pg.IsDefault FROM HB_tblPaymentGroups pg " &
                "WHERE pg.PGID IN (SELECT pp.PGID FROM HB_tblPackagePrices pp INNER JOIN HB_tblPackages p ON p.PackageId = pp.PackageId " &
                "WHERE pp.PackageId = @PackageId AND " & DBCore.Products.SoldByCompany & ") ORDER BY pg.IsDefault DESC, pg.PGID",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return PaymentGroup.ReadAll(reader)
            End Using
        End Function

        ''' <summary>
        ''' The Microsoft 365 (CSP) plans a web store lists for a market: active end-customer plans of the
        ''' company on store StoreId (HB_tblOrderFormPackages) for the country and the offer culture, with
        ''' at least one active offer priced in the payment group and billing cycle whose Microsoft offer id
        ''' (read from the CSP catalogue) is one of Offers (comma separated, any case).
        ''' </summary>
        Public Shared Function GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers(ByVal CompanyId As Integer, ByVal StoreId As Integer, ByVal CountryId As Integer, ByVal LocaleId As Integer,
                                                                                       ByVal PaymentGroupId As String, ByVal BillingCycleId As Integer, ByVal Offers As String) As List(Of HostingPlan)
            Dim plans As List(Of HostingPlan)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT " & PlanColumns & " FROM HB_tblPackages p WHERE p.PackageTypeId = @PackageTypeId AND p.IsActive = 1 AND p.IsResellerPackage = 0 " &
                "AND p.CountryID = @CountryID AND p.LocaleID = @LocaleID AND " & DBCore.Products.SoldByCompany & " " &
                "AND p.PackageId IN (SELECT PackageId FROM HB_tblOrderFormPackages WHERE OrderFormId = @StoreId) " &
                "AND p.PackageId IN (SELECT PackageId FROM HB_tblO365PackageOffers WHERE PGId = @PGID AND CycleId = @CycleId AND IsActive = 1) " &
                "ORDER BY p.PackageName, p.PackageId",
                DBCore.General.Param("@PackageTypeId", CInt(Constants.ServiceTypes.Office365)),
                DBCore.General.Param("@CountryID", CountryId),
                DBCore.General.Param("@LocaleID", LocaleId),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@StoreId", StoreId),
                DBCore.General.Param("@PGID", DBCore.General.ToInt(PaymentGroupId)),
                DBCore.General.Param("@CycleId", BillingCycleId))
                plans = ReadAll(reader)
            End Using
            Dim wanted As New HashSet(Of String)(If(Offers, String.Empty).Split(","c).Select(Function(o) o.Trim().ToLowerInvariant()).Where(Function(o) o.Length > 0))
            Dim pgId As Integer = DBCore.General.ToInt(PaymentGroupId)
            Return plans.Where(Function(plan) CSPPlanOffers.GetAll(CompanyId, plan.PlanId, pgId, BillingCycleId).Any(
                Function(offer) wanted.Contains(O365.CSP.CSPOperations.GETCSPOffer(offer.OfferId, Nothing).MSOfferId.ToLowerInvariant()))).ToList()
        End Function

        ''' <summary>
        ''' What a plan gives of a grouping resource (ResourceGrouping, HB_tblPackageResources): a plan without
        ''' a row for it gives 0.
        ''' </summary>
        Public Shared Function GetPlanResource(ByVal PlanId As Integer, ByVal Grouping As ResourceGrouping) As PlanResource
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT r.ResourceId, r.ResourceName, ISNULL(pr.Quantity, 0) AS Quantity FROM HB_tblResources r " &
                "LEFT JOIN HB_tblPackageResources pr ON pr.ResourceId = r.ResourceId AND pr.PackageId = @PackageId WHERE r.ResourceId = @ResourceId",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@ResourceId", CInt(Grouping)))
                Dim resource As New PlanResource With {.PlanId = PlanId, .ResourceId = CInt(Grouping)}
                If reader.Read() Then
                    resource.ResourceName = DBCore.General.ToText(reader("ResourceName"))
                    resource.ResourceQuantity = CInt(reader("Quantity"))
                End If
                Return resource
            End Using
        End Function

        Private Shared Function ReadAll(ByVal Reader As SqlDataReader) As List(Of HostingPlan)
            Return DBCore.General.ReadList(Reader, Function(row) New HostingPlan With {
                .PlanId = CInt(row("PackageId")),
                .PlanName = DBCore.General.ToText(row("PackageName")),
                .Description = DBCore.General.ToText(row("Description")),
                .ServiceTypeId = CInt(row("PackageTypeId")),
                .IsResellerPlan = CBool(row("IsResellerPackage"))})
        End Function
#End Region

    End Class

    ''' <summary>
    ''' How much of a resource (HB_tblResources) a plan gives; -1 is unlimited.
    ''' </summary>
    <Serializable()>
    Public Class PlanResource
        Public Property PlanId As Integer
        Public Property ResourceId As Integer
        Public Property ResourceName As String = String.Empty
        Public Property ResourceQuantity As Integer
    End Class

End Namespace
