Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' VPS (Hyper-V / VMware guest) subscriptions.
    ''' </summary>
    Public Class VPSHosting

        ''' <summary>
        ''' The state of a VPS (Hyper-V / VMware guest) subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetVPSHosting_AdvancedStatus(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

    End Class

End Namespace
