Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A way to pay for a catalogue item in a payment group: one of its price rows. CycleId is the id
    ''' of that price row, the value a subscription is ordered with (for a plan its PackagePriceId, for
    ''' an add-on its AddOnPriceId, for a TLD the CycleId of its registration period); BillingCycleId is
    ''' the billing cycle it is charged per (HB_tblBillingCycles: 4 monthly, 8 yearly…).
    ''' </summary>
    <Serializable()>
    Public Class BillingCycle

#Region "Properties"
        ''' <summary>
        ''' The price row to order with.
        ''' </summary>
        Public Property CycleId As Integer

        ''' <summary>
        ''' The billing cycle (HB_tblBillingCycles.CycleId).
        ''' </summary>
        Public Property BillingCycleId As Integer

        Public Property CycleName As String = String.Empty

        Public Property PaymentGroupId As Integer

        Public Property SetupPrice As Double

        Public Property Price As Double

        ''' <summary>
        ''' The discount on Price, in percent.
        ''' </summary>
        Public Property Discount As Double
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The prices of a plan the company sells (its own or its parent company's) in a payment group,
        ''' by billing cycle. Empty when the plan has no price in that group or the company does not sell it.
        ''' </summary>
        Public Shared Function GetCyclesList(ByVal PlanId As Integer, ByVal PaymentGroupId As Integer, ByVal CompanyId As Integer) As List(Of BillingCycle)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT pp.PackagePriceId AS PriceId, pp.CycleId, bc.CycleName, pp.PGID, pp.SetupPrice, pp.Price, pp.PercentageDiscount AS Discount " &
                "FROM HB_tblPackagePrices pp INNER JOIN HB_tblPackages p ON p.PackageId = pp.PackageId " &
                "INNER JOIN HB_tblBillingCycles bc ON bc.CycleId = pp.CycleId " &
                "WHERE pp.PackageId = @PackageId AND pp.PGID = @PGID AND pp.IsActive = 1 AND " & DBCore.Products.SoldByCompany & " ORDER BY pp.CycleId",
                DBCore.General.Param("@PackageId", PlanId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return ReadAll(reader)
            End Using
        End Function

        ''' <summary>
        ''' The registration periods of a TLD the company sells (its own or its parent company's) in a
        ''' payment group, shortest first, each named "N Year(s)" and charged per its whole-year billing
        ''' cycle. Empty when the TLD has no price in that group.
        ''' </summary>
        Public Shared Function GetDomainCycles(ByVal TLDId As Integer, ByVal PaymentGroupId As Integer, ByVal CompanyId As Integer) As List(Of BillingCycle)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT tp.CycleId AS PriceId, tp.Years, tp.PGID, tp.Price, tp.Discount, " &
                "(SELECT bc.CycleId FROM HB_tblBillingCycles bc WHERE bc.IsDomainCycle = 1 AND bc.Months = tp.Years * 12) AS BillingCycleId " &
                "FROM HB_tblDomainTLDPrices tp INNER JOIN HB_tblDomainTLDs p ON p.TLDID = tp.TLDID " &
                "WHERE tp.TLDID = @TLDID AND tp.PGID = @PGID AND p.IsActive = 1 AND " & DBCore.Products.SoldByCompany & " ORDER BY tp.Years, tp.CycleId",
                DBCore.General.Param("@TLDID", TLDId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return DBCore.General.ReadList(reader, Function(row) New BillingCycle With {
                    .CycleId = CInt(row("PriceId")),
                    .BillingCycleId = DBCore.General.ToInt(row("BillingCycleId")),
                    .CycleName = CInt(row("Years")) & " Year(s)",
                    .PaymentGroupId = CInt(row("PGID")),
                    .Price = DBCore.Billing.ToDouble(row("Price")),
                    .Discount = DBCore.Billing.ToDouble(row("Discount"))})
            End Using
        End Function

        ''' <summary>
        ''' The cycles of a reader with the columns PriceId, CycleId (the billing cycle), CycleName, PGID,
        ''' SetupPrice, Price and Discount, in its order.
        ''' </summary>
        Friend Shared Function ReadAll(ByVal Reader As SqlDataReader) As List(Of BillingCycle)
            Return DBCore.General.ReadList(Reader, Function(row) New BillingCycle With {
                .CycleId = CInt(row("PriceId")),
                .BillingCycleId = CInt(row("CycleId")),
                .CycleName = DBCore.General.ToText(row("CycleName")),
                .PaymentGroupId = CInt(row("PGID")),
                .SetupPrice = DBCore.Billing.ToDouble(row("SetupPrice")),
                .Price = DBCore.Billing.ToDouble(row("Price")),
                .Discount = DBCore.Billing.ToDouble(row("Discount"))})
        End Function
#End Region

    End Class

End Namespace
