Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' CRM (Dynamics CRM hosting) subscriptions.
    ''' </summary>
    Public Class CRMHosting

        ''' <summary>
        ''' The state of a CRM (Dynamics CRM hosting) subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetHosting_Status_Advanced(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

    End Class

End Namespace
