Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' Hosted Exchange (the multi-tenant "HMC 4.0" layout): Exchange hosting subscriptions.
    ''' </summary>
    Public Class HMC40

        ''' <summary>
        ''' The state of an Exchange hosting subscription: Id, PackageTypeId, SoldPackageId, CustomerId,
        ''' CompanyId, SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetExchangeHosting_AdvancedStatus(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

    End Class

End Namespace
