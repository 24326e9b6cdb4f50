Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' SIP hosting subscriptions (package type 24): the SIP record of a subscription (HB_tblSIPHosting)
    ''' with the subscription and its sold package.
    ''' </summary>
    Public Class SIPHosting

        ''' <summary>
        ''' SIP hosting records: SIPHostingId, SubscriptionId, CountryId, the subscription's CustomerId,
        ''' CompanyId, SubscriptionName and state (Status, IsPending, IsSuspended, IsCancelled), its
        ''' SoldPackageId, PackageId, CycleId and PGId (the payment group it is billed in). Each filter
        ''' given as 0 (or blank) matches any: the customer, the company, the subscription. With Cmd it
        ''' runs on the caller's connection and transaction (the reader then leaves it open).
        ''' </summary>
        Public Shared Function GetSIPHosting(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal CompanyId As Object,
                                             ByVal SubscriptionId As Object) As SqlDataReader
            Dim where As New List(Of String)
            Dim params As New List(Of SqlParameter)
            If General.ToInt(CustomerId) > 0 Then
                where.Add("s.CustomerId = @CustomerId")
                params.Add(General.Param("@CustomerId", General.ToInt(CustomerId)))
            End If
            If General.ToInt(CompanyId) > 0 Then
                where.Add("s.CompanyId = @CompanyId")
                params.Add(General.Param("@CompanyId", General.ToInt(CompanyId)))
            End If
            If General.ToInt(SubscriptionId) > 0 Then
                where.Add("h.SubscriptionId = @SubscriptionId")
                params.Add(General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
            End If
            Return General.ExecuteReader(Cmd,
                "SELECT h.SIPHostingId, h.SubscriptionId, h.CountryId, " &
                "s.CustomerId, s.CompanyId, s.SubscriptionName, s.Status, s.IsPending, s.IsSuspended, s.IsCancelled, " &
                "s.SoldPackageId, sp.PackageId, sp.CycleId, sp.PGID AS PGId " &
                "FROM HB_tblSIPHosting h " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = h.SubscriptionId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId" &
                If(where.Count > 0, " WHERE " & String.Join(" AND ", where), String.Empty) &
                " ORDER BY h.SIPHostingId",
                params.ToArray())
        End Function

    End Class

End Namespace
