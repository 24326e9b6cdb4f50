Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The price a domain name is ordered at.
    ''' </summary>
    Partial Public Class Domain

        ''' <summary>
        ''' One registration price of a TLD the company sells (its own or its parent company's), by its id
        ''' (HB_tblDomainTLDPrices.CycleId, the "CycleId" domains are ordered with): PriceId, TLDID, TLD, PGID,
        ''' Years, Price, Discount, TransferPrice and BillingCycleId (the domain billing cycle of that many years, 0 when
        ''' there is none). No row otherwise.
        ''' </summary>
        Public Shared Function GetTLDPrice(ByVal PriceId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT tp.CycleId AS PriceId, tp.TLDID, t.TLD, tp.PGID, tp.Years, tp.Price, tp.Discount, tp.TransferPrice, " &
                "ISNULL((SELECT bc.CycleId FROM HB_tblBillingCycles bc WHERE bc.IsDomainCycle = 1 AND bc.Months = tp.Years * 12), 0) AS BillingCycleId " &
                "FROM HB_tblDomainTLDPrices tp INNER JOIN HB_tblDomainTLDs t ON t.TLDID = tp.TLDID " &
                "WHERE tp.CycleId = @PriceId AND t.IsActive = 1 AND " &
                "(t.CompanyId = @CompanyId OR t.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))",
                General.Param("@PriceId", General.ToInt(PriceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

    End Class

End Namespace
