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
            Dim products As New List(Of CSPCommercialSaaSProduct)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT s.PackageId, s.ProductId, s.SkuId, s.ProductName, s.PublisherName, s.PGId, s.CycleId, bc.CycleName, s.SetupPrice, s.Price " &
                "FROM HB_tblO365PackageSaaSProducts s INNER JOIN HB_tblPackages p ON p.PackageId = s.PackageId " &
                "LEFT JOIN HB_tblBillingCycles bc ON bc.CycleId = s.CycleId " &
                "WHERE s.PackageId = @PackageId AND s.PGId = @PGID AND s.IsActive = 1 AND " & DBCore.Products.SoldByCompany & " " &
                "ORDER BY s.ProductName, s.CycleId",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CompanyId", CompanyId))
                While reader.Read()
                    products.Add(New CSPCommercialSaaSProduct With {
                        .PlanId = CInt(reader("PackageId")),
                        .ProductId = DBCore.General.ToText(reader("ProductId")),
                        .SkuId = DBCore.General.ToText(reader("SkuId")),
                        .ProductName = DBCore.General.ToText(reader("ProductName")),
                        .PublisherName = DBCore.General.ToText(reader("PublisherName")),
                        .PaymentGroupId = CInt(reader("PGId")),
                        .BillingCycleId = CInt(reader("CycleId")),
                        .CycleName = DBCore.General.ToText(reader("CycleName")),
                        .SetupPrice = DBCore.Billing.ToDouble(reader("SetupPrice")),
                        .UnitPrice = DBCore.Billing.ToDouble(reader("Price"))})
                End While
            End Using
            Return products
        End Function
#End Region

    End Class

End Namespace
