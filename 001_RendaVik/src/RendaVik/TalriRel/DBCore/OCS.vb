Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Skype for Business (Lync / OCS) subscriptions.
    ''' </summary>
    Public Class OCS

        ''' <summary>
        ''' The state of a Skype for Business (Lync / OCS) subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetHosting_Status_Advanced(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

    End Class

End Namespace
