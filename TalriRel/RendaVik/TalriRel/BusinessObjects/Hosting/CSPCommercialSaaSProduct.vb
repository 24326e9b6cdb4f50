Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A commercial SaaS product (third-party software from the CSP marketplace) of a Microsoft 365
    ''' plan with its price in a payment group (HB_tblO365PackageSaaSProducts). ProductId and SkuId are
    ''' the marketplace's ids.
    ''' </summary>
    <Serializable()>
    Public Class CSPCommercialSaaSProduct

#Region "Properties"
        Public Property PlanId As Integer

        Public Property ProductId As String = String.Empty

        Public Property SkuId As String = String.Empty

        Public Property ProductName As String = String.Empty

        Public Property PublisherName As String = String.Empty

        Public Property PaymentGroupId As Integer

        ''' <summary>
        ''' The billing cycle (HB_tblBillingCycles.CycleId) and its name.
        ''' </summary>
        Public Property BillingCycleId As Integer

        Public Property CycleName As String = String.Empty

        Public Property SetupPrice As Double

        Public Property UnitPrice As Double
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The active SaaS products of a plan the company sells (its own or its parent company's),
        ''' priced in the payment group, by name and billing cycle.
        ''' </summary>
        Public Shared Function GetAll(ByVal CompanyId As Integer, ByVal PlanId As Integer, ByVal PaymentGroupId As Integer) As List(Of CSPCommercialSaaSProduct)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT s.PackageId, s.ProductId, s.SkuId, s.ProductName, s.PublisherName, s.PGId, s.CycleId, bc.CycleName, s.SetupPrice, s.Price " &
                "FROM HB_tblO365PackageSaaSProducts s INNER JOIN HB_tblPackages p ON p.PackageId = s.PackageId " &
                "LEFT JOIN HB_tblBillingCycles bc ON bc.CycleId = s.CycleId " &
                "WHERE s.PackageId = @PackageId AND s.PGId = @PGID AND s.IsActive = 1 AND " & DBCore.Products.SoldByCompany & " " &
                "ORDER BY s.ProductName, s.CycleId",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return DBCore.General.ReadList(reader, Function(row) New CSPCommercialSaaSProduct With {
                    .PlanId = CInt(row("PackageId")),
                    .ProductId = DBCore.General.ToText(row("ProductId")),
                    .SkuId = DBCore.General.ToText(row("SkuId")),
                    .ProductName = DBCore.General.ToText(row("ProductName")),
                    .PublisherName = DBCore.General.ToText(row("PublisherName")),
                    .PaymentGroupId = CInt(row("PGId")),
                    .BillingCycleId = CInt(row("CycleId")),
                    .CycleName = DBCore.General.ToText(row("CycleName")),
                    .SetupPrice = DBCore.Billing.ToDouble(row("SetupPrice")),
                    .UnitPrice = DBCore.Billing.ToDouble(row("Price"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
