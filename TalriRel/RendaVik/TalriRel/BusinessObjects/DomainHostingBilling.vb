Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Prices of domain names (TLDs) for billing.
    ''' </summary>
    Public Class DomainHostingBilling

        ''' <summary>
        ''' The price row of a TLD registration period (HB_tblDomainTLDPrices): CycleId, TLDID, PGID,
        ''' Years, Price, Discount, TransferPrice, RenewalPrice. The reader holds its own connection
        ''' and closes it when it is closed; with an unknown CycleId it has no row.
        ''' </summary>
        Public Shared Function GetDomainPrice(ByVal CycleId As Object) As SqlDataReader
            Return DBCore.General.ExecuteReader(Nothing,
                "SELECT CycleId, TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice FROM HB_tblDomainTLDPrices WHERE CycleId = @CycleId",
                DBCore.General.Param("@CycleId", DBCore.General.ToInt(CycleId)))
        End Function

    End Class

End Namespace
