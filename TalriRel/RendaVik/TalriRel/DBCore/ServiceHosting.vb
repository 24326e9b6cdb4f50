Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Service subscriptions sold as plans of several package types (Office 365, RDS, work folders,
    ''' SPLA reporting…).
    ''' </summary>
    Public Class ServiceHosting

        ''' <summary>
        ''' The state of a service subscription of the package type (Utility.Constants.PackageTypes value):
        ''' Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId, SubscriptionName, Status, IsPending,
        ''' IsSuspended, IsCancelled, CreatedDate, UpdatedDate. No row when the subscription is of another type.
        ''' </summary>
        Public Shared Function GetServiceHosting_AdvancedStatus(ByVal Id As Object, ByVal PackageTypeId As Integer) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id, PackageTypeId)
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with a customer's active subscriptions (neither pending,
        ''' suspended nor cancelled) of the package type and their plans: ServiceHostingId (the
        ''' subscription), SubscriptionName, PackageId, PackageName, PGID, and for a Microsoft 365
        ''' subscription its PartnerProfileId, CountryId and LocaleId, for a SIP hosting subscription its
        ''' CountryId (0 and empty otherwise). Used for a reseller's own subscriptions with its parent
        ''' company (CustomerId: the reseller's client account). With Cmd it runs on the caller's
        ''' connection and transaction.
        ''' </summary>
        Public Shared Sub GetActiveServiceHostingAndPlanByResellerCustomerId(ByVal Cmd As SqlCommand, ByVal Ds As DataSet, ByVal TableName As String,
                                                                             ByVal CustomerId As Object, ByVal PackageTypeId As Object)
            General.FillDataSet(Ds, TableName, Cmd,
                "SELECT s.Id AS ServiceHostingId, s.SubscriptionName, sp.PackageId, p.PackageName, sp.PGID, " &
                "ISNULL(o.PartnerProfileId, 0) AS PartnerProfileId, ISNULL(o.CountryId, ISNULL(sip.CountryId, 0)) AS CountryId, " &
                "ISNULL(o.LocaleId, '') AS LocaleId " &
                "FROM HB_tblSubscriptions s " &
                "INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "INNER JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "LEFT JOIN HB_tblO365Hosting o ON o.SubscriptionId = s.Id " &
                "LEFT JOIN HB_tblSIPHosting sip ON sip.SubscriptionId = s.Id " &
                "WHERE s.CustomerId = @CustomerId AND s.PackageTypeId = @PackageTypeId " &
                "AND s.IsPending = 0 AND s.IsSuspended = 0 AND s.IsCancelled = 0 ORDER BY s.Id",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
        End Sub

    End Class

End Namespace
