Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A Microsoft 365 (CSP) offer of a plan with its price in a payment group and billing cycle
    ''' (HB_tblO365PackageOffers). OfferId is the offer's id in Microsoft's catalogue.
    ''' </summary>
    <Serializable()>
    Public Class CSPPlanOffers

#Region "Properties"
        Public Property PlanId As Integer

        Public Property OfferId As String = String.Empty

        Public Property OfferName As String = String.Empty

        Public Property PaymentGroupId As Integer

        ''' <summary>
        ''' The billing cycle (HB_tblBillingCycles.CycleId).
        ''' </summary>
        Public Property BillingCycleId As Integer

        Public Property SetupPrice As Double

        ''' <summary>
        ''' The price of one licence per billing cycle.
        ''' </summary>
        Public Property UnitPrice As Double
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The active offers of a plan the company sells (its own or its parent company's), priced in the
        ''' payment group and billing cycle, by name.
        ''' </summary>
        Public Shared Function GetAll(ByVal CompanyId As Integer, ByVal PlanId As Integer, ByVal PaymentGroupId As Integer, ByVal BillingCycleId As Integer) As List(Of CSPPlanOffers)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT o.PackageId, o.OfferId, o.OfferName, o.PGId, o.CycleId, o.SetupPrice, o.Price FROM HB_tblO365PackageOffers o " &
                "INNER JOIN HB_tblPackages p ON p.PackageId = o.PackageId " &
                "WHERE o.PackageId = @PackageId AND o.PGId = @PGID AND o.CycleId = @CycleId AND o.IsActive = 1 AND " & DBCore.Products.SoldByCompany & " " &
                "ORDER BY o.OfferName, o.PackageOfferId",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CycleId", BillingCycleId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return DBCore.General.ReadList(reader, Function(row) New CSPPlanOffers With {
                    .PlanId = CInt(row("PackageId")),
                    .OfferId = DBCore.General.ToText(row("OfferId")),
                    .OfferName = DBCore.General.ToText(row("OfferName")),
                    .PaymentGroupId = CInt(row("PGId")),
                    .BillingCycleId = CInt(row("CycleId")),
                    .SetupPrice = DBCore.Billing.ToDouble(row("SetupPrice")),
                    .UnitPrice = DBCore.Billing.ToDouble(row("Price"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
