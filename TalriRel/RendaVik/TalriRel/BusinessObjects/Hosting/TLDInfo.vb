Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A domain-name extension (TLD, HB_tblDomainTLDs) a company sells: its own TLDs and its parent
    ''' company's.
    ''' </summary>
    <Serializable()>
    Public Class TLDInfo

#Region "Properties"
        Public Property TLDId As Integer

        ''' <summary>
        ''' The extension without the dot, e.g. "com".
        ''' </summary>
        Public Property TLD As String = String.Empty

        Public Property CategoryId As Integer

        Public Property CategoryName As String = String.Empty

        ''' <summary>
        ''' The shortest registration, in years.
        ''' </summary>
        Public Property MinimumTerm As Integer
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The condition on a TLD row "t" that company @CompanyId sells it.
        ''' </summary>
        Private Const SoldByCompany As String = "(t.CompanyId = @CompanyId OR t.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))"

        ''' <summary>
        ''' The active TLDs the company sells, by extension.
        ''' </summary>
        Public Shared Function GetTLDList(ByVal CompanyId As Integer) As List(Of TLDInfo)
            Return GetTLDList(CompanyId, -1)
        End Function

        ''' <summary>
        ''' The active TLDs the company sells that have a price in the payment group (-1: any), by extension.
        ''' </summary>
        Public Shared Function GetTLDList(ByVal CompanyId As Integer, ByVal PaymentGroupId As Integer) As List(Of TLDInfo)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT t.TLDID, t.TLD, t.CategoryId, ISNULL(c.CategoryName, '') AS CategoryName, t.MinimumTerm FROM HB_tblDomainTLDs t " &
                "LEFT JOIN HB_tblTLDCategories c ON c.CategoryId = t.CategoryId " &
                "WHERE t.IsActive = 1 AND " & SoldByCompany & " " &
                "AND (@PGID = -1 OR t.TLDID IN (SELECT TLDID FROM HB_tblDomainTLDPrices WHERE PGID = @PGID)) ORDER BY t.TLD",
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@PGID", PaymentGroupId))
                Return DBCore.General.ReadList(reader, Function(row) New TLDInfo With {
                    .TLDId = CInt(row("TLDID")),
                    .TLD = DBCore.General.ToText(row("TLD")),
                    .CategoryId = CInt(row("CategoryId")),
                    .CategoryName = DBCore.General.ToText(row("CategoryName")),
                    .MinimumTerm = CInt(row("MinimumTerm"))})
            End Using
        End Function

        ''' <summary>
        ''' The payment groups a TLD the company sells is priced in, the default first. Empty when the
        ''' company does not sell it.
        ''' </summary>
        Public Shared Function GetPaymentGroupsOfTLD(ByVal TLDId As Integer, ByVal CompanyId As Integer) As List(Of PaymentGroup)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT pg.PGID, pg.PGName, pg.CurrencySymbol, pg.CurrencyCode, pg.IsDefault FROM HB_tblPaymentGroups pg " &
                "WHERE pg.PGID IN (SELECT tp.PGID FROM HB_tblDomainTLDPrices tp INNER JOIN HB_tblDomainTLDs t ON t.TLDID = tp.TLDID " &
                "WHERE tp.TLDID = @TLDID AND " & SoldByCompany & ") ORDER BY pg.IsDefault DESC, pg.PGID",
                DBCore.General.Param("@TLDID", TLDId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return PaymentGroup.ReadAll(reader)
            End Using
        End Function
#End Region

    End Class

    ''' <summary>
    ''' What a domain name of a TLD costs for a registration period (a TLD price row) in a payment group,
    ''' as a company sells it: the list price, its discount, the transfer and renewal prices, the price
    ''' the customer pays (a transfer adds the transfer price) and what the company earns on it. A
    ''' commission-based reseller earns neither markup nor commission here (its income is the provider's
    ''' commission); the provider and product-based resellers earn their markup and commission on the TLD.
    ''' </summary>
    <Serializable()>
    Public Class TLDPriceInfo

#Region "Properties"
        Public Property TLDId As Integer

        Public Property TLD As String = String.Empty

        Public Property PaymentGroupId As Integer

        Public Property CurrencySymbol As String = String.Empty

        ''' <summary>
        ''' The price row (the registration period) priced.
        ''' </summary>
        Public Property CycleId As Integer

        Public Property Years As Integer

        Public Property OrderType As Constants.DomainOrderTypes

        Public Property Price As Double

        ''' <summary>
        ''' In percent.
        ''' </summary>
        Public Property Discount As Double

        Public Property TransferPrice As Double

        Public Property RenewalPrice As Double

        ''' <summary>
        ''' What the customer pays.
        ''' </summary>
        Public Property SalesPrice As Double

        ''' <summary>
        ''' The markup and the commission the company earns on the sale, as amounts.
        ''' </summary>
        Public Property Markup As Double

        Public Property Commission As Double
#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Prices a registration period of a TLD the company sells. Throws "No record found" when
        ''' CycleId is not a price of that TLD in that payment group, or the company does not sell the TLD.
        ''' </summary>
        Public Sub New(ByVal TLDId As Integer, ByVal PaymentGroupId As Integer, ByVal CycleId As Integer, ByVal CompanyId As Integer,
                       ByVal OrderType As Constants.DomainOrderTypes, ByVal IsCommissionBasedReseller As Boolean)
            Using priceRow As SqlDataReader = DomainHostingBilling.GetDomainPrice(CycleId)
                If Not priceRow.Read() OrElse CInt(priceRow("TLDID")) <> TLDId OrElse CInt(priceRow("PGID")) <> PaymentGroupId Then
                    Throw New DataException("No record found: price " & CycleId & " of TLD " & TLDId & " in payment group " & PaymentGroupId & ".")
                End If
                Me.Years = CInt(priceRow("Years"))
                Me.Price = DBCore.Billing.ToDouble(priceRow("Price"))
                Me.Discount = DBCore.Billing.ToDouble(priceRow("Discount"))
                Me.TransferPrice = DBCore.Billing.ToDouble(priceRow("TransferPrice"))
                Me.RenewalPrice = DBCore.Billing.ToDouble(priceRow("RenewalPrice"))
            End Using
            Me.TLDId = TLDId
            Me.PaymentGroupId = PaymentGroupId
            Me.CycleId = CycleId
            Me.OrderType = OrderType
            Me.CurrencySymbol = DBCore.General.ToText(DBCore.General.ExecuteScalar(Nothing,
                "SELECT CurrencySymbol FROM HB_tblPaymentGroups WHERE PGID = @PGID", DBCore.General.Param("@PGID", PaymentGroupId)))

            Dim markupRate As Double = 0
            Dim commissionRate As Double = 0
            Using tldRow As SqlDataReader = DBCore.Domain.GetTLDByTLDId(TLDId, CompanyId)
                If Not tldRow.Read() OrElse Not TLDInfo.GetTLDList(CompanyId).Exists(Function(t) t.TLDId = TLDId) Then
                    Throw New DataException("No record found: TLD " & TLDId & " is not sold by company " & CompanyId & ".")
                End If
                Me.TLD = DBCore.General.ToText(tldRow("TLD"))
                If Not IsCommissionBasedReseller Then
                    markupRate = DBCore.Billing.ToDouble(tldRow("Markup"))
                    commissionRate = DBCore.Billing.ToDouble(tldRow("ComissioninPercentage"))
                End If
            End Using

            ' The discount is taken off first; GetPriceTLD then adds a transfer's price and splits the
            ' income (nothing for a commission-based reseller).
            Dim sales As Double = Utility.Utility.RoundTo2(Me.Price - Me.Price * Me.Discount / 100)
            Utility.Utility.GetPriceTLD(CInt(OrderType).ToString(), 0, Me.Price, markupRate, IsCommissionBasedReseller, sales, commissionRate, Me.TransferPrice)
            Me.SalesPrice = sales
            Me.Markup = markupRate
            Me.Commission = commissionRate
        End Sub

    End Class

End Namespace
