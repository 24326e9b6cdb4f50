Imports System.Data.SqlClient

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
                Case 800, 802
                    Return General.ToInt(General.ExecuteScalar(Cmd,
                        "SELECT COUNT(*) FROM HB_tblLyncUsers WHERE SubscriptionId = @SubscriptionId AND (@VoiceOnly = 0 OR EnterpriseVoiceEnabled = 1)",
                        General.Param("@SubscriptionId", SubscriptionId),
                        General.Param("@VoiceOnly", If(ResourceId = 802, 1, 0))))
                Case Else
                    Return UsageNotCounted
            End Select
        End Function

    End Class

End Namespace
