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

        ''' <summary>
        ''' The active CRM servers of the server groups a CRM package is set up on (HB_tblPackageServerGroups,
        ''' HB_tblCRMServerGroupMembers): SGMemberId, ServerGroupId, ServerName and IFDSiteUrl (the address the
        ''' server's organisations are reached at), by server. No row for a package with none.
        ''' </summary>
        Public Shared Function GetSGMembersByPackageId(ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT m.SGMemberId, m.ServerGroupId, m.ServerName, m.IFDSiteUrl FROM HB_tblCRMServerGroupMembers m " &
                "INNER JOIN HB_tblPackageServerGroups g ON g.ServerGroupId = m.ServerGroupId " &
                "WHERE g.PackageId = @PackageId AND m.IsActive = 1 ORDER BY m.SGMemberId",
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

    End Class

End Namespace
