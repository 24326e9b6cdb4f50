Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Domain-name extensions (HB_tblDomainTLDs), their prices per payment group and registration
    ''' period (HB_tblDomainTLDPrices) and a reseller company's markup and commission on them
    ''' (HB_tblResellerMarkups, ItemType 3).
    ''' </summary>
    Public Class Domain

        ''' <summary>
        ''' The markup row kind of a TLD in HB_tblResellerMarkups.
        ''' </summary>
        Friend Const MarkupItemTLD As Integer = 3

        ''' <summary>
        ''' The TLD row (TLDID, TLD, IsActive…) with the company's Markup and ComissioninPercentage on
        ''' it (0 when the company has none).
        ''' </summary>
        Public Shared Function GetAllFromHB_tblDomainTLDsAgainst_TLDID(ByVal TLDID As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetTLDByTLDId(Nothing, TLDID, CompanyId)
        End Function

        ''' <summary>
        ''' The TLD row with the company's Markup and ComissioninPercentage on it (0 when the company
        ''' has none), as GetAllFromHB_tblDomainTLDsAgainst_TLDID reads it.
        ''' </summary>
        Public Shared Function GetTLDByTLDId(ByVal TLDID As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetTLDByTLDId(Nothing, TLDID, CompanyId)
        End Function

        ''' <summary>
        ''' The TLD row with the company's markup and commission, read on the caller's command (its
        ''' connection and transaction) when Cmd is given.
        ''' </summary>
        Public Shared Function GetTLDByTLDId(ByVal Cmd As SqlCommand, ByVal TLDID As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT t.*, ISNULL(m.Markup, 0) AS Markup, ISNULL(m.ComissioninPercentage, 0) AS ComissioninPercentage " &
                "FROM HB_tblDomainTLDs t " &
                "LEFT JOIN HB_tblResellerMarkups m ON m.ItemType = @ItemType AND m.ItemId = t.TLDID AND m.CompanyId = @CompanyId " &
                "WHERE t.TLDID = @TLDID",
                General.Param("@ItemType", MarkupItemTLD),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@TLDID", General.ToInt(TLDID)))
        End Function

        ''' <summary>
        ''' The renewal and transfer price of a TLD in a payment group (TransferPrice, RenewalPrice,
        ''' Price, Discount, Years, CycleId), from its shortest registration period.
        ''' </summary>
        Public Shared Function GetDomainRenewalTransferPrice(ByVal TLDID As Object, ByVal PGID As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 CycleId, TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice FROM HB_tblDomainTLDPrices " &
                "WHERE TLDID = @TLDID AND PGID = @PGID ORDER BY Years, CycleId",
                General.Param("@TLDID", General.ToInt(TLDID)),
                General.Param("@PGID", General.ToInt(PGID)))
        End Function

    End Class

End Namespace
