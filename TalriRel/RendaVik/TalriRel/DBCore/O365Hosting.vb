Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Microsoft 365 subscriptions (package type 21): the tenant record of a subscription
    ''' (HB_tblO365Hosting) with the subscription and its sold package.
    ''' </summary>
    Public Class O365Hosting

        ''' <summary>
        ''' A Microsoft 365 subscription's tenant record, by the subscription's id: O365HostingId,
        ''' SubscriptionId, PartnerProfileId, CountryId, LocaleId, DeferBilling, the subscription's
        ''' CustomerId, CompanyId, SubscriptionName and state (Status, IsPending, IsSuspended,
        ''' IsCancelled), its SoldPackageId, PackageId, CycleId and PGId (the payment group it is billed
        ''' in). No row when the subscription has no tenant record.
        ''' </summary>
        Public Shared Function GetHostingInfo(ByVal SubscriptionId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT o.O365HostingId, o.SubscriptionId, o.PartnerProfileId, o.CountryId, o.LocaleId, o.DeferBilling, " &
                "s.CustomerId, s.CompanyId, s.SubscriptionName, s.Status, s.IsPending, s.IsSuspended, s.IsCancelled, " &
                "s.SoldPackageId, sp.PackageId, sp.CycleId, sp.PGID AS PGId " &
                "FROM HB_tblO365Hosting o " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = o.SubscriptionId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "WHERE o.SubscriptionId = @SubscriptionId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
        End Function

        ''' <summary>
        ''' Whether the billing of a Microsoft 365 tenant record (by O365HostingId) is deferred: a change
        ''' to its offers is billed with the next invoice rather than at once. Throws "No record found"
        ''' when there is no such record. With Cmd it is read on the caller's connection and transaction.
        ''' </summary>
        Public Shared Function GetDeferBillingEnabled(ByVal Cmd As SqlCommand, ByVal O365HostingId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Cmd,
                "SELECT DeferBilling FROM HB_tblO365Hosting WHERE O365HostingId = @O365HostingId",
                General.Param("@O365HostingId", General.ToInt(O365HostingId)))
            If value Is Nothing Then
                Throw New DataException("No record found: Microsoft 365 hosting " & General.ToText(O365HostingId) & ".")
            End If
            Return CBool(value)
        End Function

    End Class

End Namespace
