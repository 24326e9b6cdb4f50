Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The resources (quotas) of subscriptions: what their packages give (HB_tblPackageResources), what a
    ''' subscription has instead (HB_tblSubscriptionResources) and what their add-ons add
    ''' (HB_tblAddOnTypeResources, HB_tblSoldAddOnResources); and what a reseller company is allocated.
    ''' </summary>
    Partial Public Class Subscriptions

#Region "Resources"

        ''' <summary>
        ''' How much of a resource a subscription has: its own quantity, else its package's, plus each active
        ''' sold add-on's quantity times what one unit gives. -1 when any part is unlimited.
        ''' </summary>
        Public Shared Function GetResourceQuota(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Integer, ByVal ResourceId As Integer) As Integer
            Dim total As Integer = General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT COALESCE(sr.Quantity, pr.Quantity, 0) FROM HB_tblSubscriptions s " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "LEFT JOIN HB_tblSubscriptionResources sr ON sr.SubscriptionId = s.Id AND sr.ResourceId = @ResourceId " &
                "LEFT JOIN HB_tblPackageResources pr ON pr.PackageId = sp.PackageId AND pr.ResourceId = @ResourceId " &
                "WHERE s.Id = @Id",
                General.Param("@Id", SubscriptionId), General.Param("@ResourceId", ResourceId)))
            If total = -1 Then Return -1
            Dim addOns As DataTable = General.FillTable(Cmd, "AddOnResources",
                "SELECT sa.Quantity, COALESCE(sr.Quantity, tr.Quantity, 0) AS PerUnit FROM HB_tblSoldAddOns sa " &
                "LEFT JOIN HB_tblSoldAddOnResources sr ON sr.SoldAddOnId = sa.SoldAddOnId AND sr.ResourceId = @ResourceId " &
                "LEFT JOIN HB_tblAddOnTypeResources tr ON tr.AddOnTypeId = sa.AddOnTypeId AND tr.ResourceId = @ResourceId " &
                "WHERE sa.AccountId = @Id AND sa.IsCancelled = 0",
                General.Param("@Id", SubscriptionId), General.Param("@ResourceId", ResourceId))
            For Each row As DataRow In addOns.Rows
                If CInt(row("PerUnit")) = -1 Then Return -1
                total += CInt(row("Quantity")) * CInt(row("PerUnit"))
            Next
            Return total
        End Function

        ''' <summary>
        ''' What a reseller company is allocated of a resource (one row, TotalQuota; -1 unlimited): the sum over
        ''' the subscriptions of its own account (the customer whose OwnerId is the company) of the package
        ''' type (and, when ProviderId is above 0, of that provider's packages) that are not cancelled. With
        ''' MailboxResourceInternalId (a per-mailbox resource's mailbox resource) each subscription counts its
        ''' quantity of the resource times its mailboxes. A company with no parent (the provider) is
        ''' unlimited.
        ''' </summary>
        Public Shared Function GetResellerAllocation(ByVal CompanyId As Object, ByVal ResourceInternalId As Object, ByVal PackageTypeId As Object,
                                                     ByVal ProviderId As Object, ByVal MailboxResourceInternalId As Object) As SqlDataReader
            Dim total As Integer = -1
            Dim parent As Integer = General.ToInt(General.ExecuteScalar(Nothing, "SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId))))
            If parent > 0 Then
                total = 0
                Dim mailboxResource As Integer = General.ToInt(MailboxResourceInternalId)
                Dim subscriptions As DataTable = General.FillTable(Nothing, "Subscriptions",
                    "SELECT s.Id FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                    "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId LEFT JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                    "WHERE c.OwnerId = @CompanyId AND s.PackageTypeId = @PackageTypeId AND s.IsCancelled = 0 " &
                    "AND (@ProviderId <= 0 OR ISNULL(p.ProviderId, 0) = @ProviderId) ORDER BY s.Id",
                    General.Param("@CompanyId", General.ToInt(CompanyId)), General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                    General.Param("@ProviderId", General.ToInt(ProviderId)))
                For Each row As DataRow In subscriptions.Rows
                    Dim quantity As Integer = GetResourceQuota(Nothing, CInt(row("Id")), General.ToInt(ResourceInternalId))
                    If quantity <> -1 AndAlso mailboxResource > 0 Then
                        Dim mailboxes As Integer = GetResourceQuota(Nothing, CInt(row("Id")), mailboxResource)
                        quantity = If(mailboxes = -1, -1, quantity * mailboxes)
                    End If
                    If quantity = -1 Then
                        total = -1
                        Exit For
                    End If
                    total += quantity
                Next
            End If
            Return General.ExecuteReader(Nothing, "SELECT @TotalQuota AS TotalQuota", General.Param("@TotalQuota", total))
        End Function

#End Region

    End Class

End Namespace
