Imports System.Data.SqlClient
Imports LyncManagement = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.LyncManagement

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' How much of a resource a subscription uses, for the resources the panel keeps the objects of: the
    ''' Exchange mailboxes (282 resource, 285 user, 326 shared mailboxes) and the Skype for Business users (800)
    ''' and Enterprise Voice users (802).
    ''' </summary>
    Partial Public Class Subscriptions

        ''' <summary>
        ''' The value GetResourceUsage gives for a resource the panel does not count.
        ''' </summary>
        Public Const UsageNotCounted As Integer = -1

        ''' <summary>
        ''' The resources of a package type (HB_tblResources): ResourceId, ResourceName, by id.
        ''' </summary>
        Public Shared Function GetResourcesOfPackageType(ByVal PackageTypeId As Integer) As DataTable
            Return General.FillTable(Nothing, "Resources",
                "SELECT ResourceId, ResourceName FROM HB_tblResources WHERE PackageTypeId = @PackageTypeId ORDER BY ResourceId",
                General.Param("@PackageTypeId", PackageTypeId))
        End Function

        ''' <summary>
        ''' How much of a resource the subscription uses, or UsageNotCounted for a resource the panel keeps no
        ''' objects of.
        ''' </summary>
        Public Shared Function GetResourceUsage(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Integer, ByVal ResourceId As Integer) As Integer
            Select Case ResourceId
                Case 282, 285, 326
                    Return Exchange2007.Common.GetMailboxResourceUsage(Cmd, SubscriptionId, ResourceId.ToString())
                Case LyncManagement.UsersResource, LyncManagement.EnterpriseVoiceUsersResource
                    Return General.ToInt(General.ExecuteScalar(Cmd,
                        "SELECT COUNT(*) FROM HB_tblLyncUsers WHERE SubscriptionId = @SubscriptionId AND (@VoiceOnly = 0 OR EnterpriseVoiceEnabled = 1)",
                        General.Param("@SubscriptionId", SubscriptionId),
                        General.Param("@VoiceOnly", If(ResourceId = LyncManagement.EnterpriseVoiceUsersResource, 1, 0))))
                Case Else
                    Return UsageNotCounted
            End Select
        End Function

        ''' <summary>
        ''' The resources a subscription of the package type uses more of than it has, as
        ''' Queue.GetSubscriptionsOverUsed last found them: ResourceId, ResourceName, Allocation (its own or its
        ''' package's quantity), NetAllocation (with its add-ons), Used, CheckedDate. With Cmd it is read on the
        ''' caller's connection and transaction.
        ''' </summary>
        Public Shared Function GetSubscriptionResourcesOverUsed(ByVal Cmd As SqlCommand, ByVal PackageTypeId As Object, ByVal SubscriptionId As Integer) As DataTable
            Return General.FillTable(Cmd, "OverUsedResources",
                "SELECT o.ResourceId, r.ResourceName, o.Allocation, o.NetAllocation, o.Used, o.CheckedDate FROM HB_tblSubscriptionOverUsage o " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = o.SubscriptionId LEFT JOIN HB_tblResources r ON r.ResourceId = o.ResourceId " &
                "WHERE o.SubscriptionId = @SubscriptionId AND s.PackageTypeId = @PackageTypeId ORDER BY o.ResourceId",
                General.Param("@SubscriptionId", SubscriptionId), General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
        End Function

    End Class

End Namespace
