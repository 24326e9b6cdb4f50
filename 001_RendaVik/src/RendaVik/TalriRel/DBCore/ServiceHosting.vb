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

    End Class

End Namespace
