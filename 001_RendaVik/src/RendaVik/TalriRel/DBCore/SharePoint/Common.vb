Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.SharePoint

    ''' <summary>
    ''' SharePoint hosting subscriptions.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' The state of a SharePoint subscription: Id, PackageTypeId, SoldPackageId, CustomerId,
        ''' CompanyId, SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetSPHosting_AdvancedStatus(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

    End Class

End Namespace
