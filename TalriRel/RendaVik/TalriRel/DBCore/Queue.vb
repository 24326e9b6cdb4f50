Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The work the provisioning service does on subscriptions and sold add-ons beside the queued jobs
    ''' (HB_tblServiceQueue): finding the subscriptions that use more than they have, and carrying out a
    ''' queued change of a sold add-on.
    ''' </summary>
    Public Class Queue

#Region "Over-use"

        ''' <summary>
        ''' Finds again which resources a subscription of the package type uses more of than it has (its
        ''' quota with its add-ons, Subscriptions.GetResourceQuota, against its use, Subscriptions.GetResourceUsage;
        ''' resources the panel does not count and unlimited ones never are) and records them
        ''' (HB_tblSubscriptionOverUsage) in place of what was found before; with AllSubscriptions every
        ''' active subscription of the package type is checked, else only SubscriptionId. Each over-used
        ''' resource is written to the log file LogFile.
        ''' </summary>
        Public Shared Sub GetSubscriptionsOverUsed(ByVal LogFile As String, ByVal AllSubscriptions As Boolean, ByVal SubscriptionId As Integer, ByVal PackageTypeId As Object)
            Dim packageType As Integer = General.ToInt(PackageTypeId)
            Dim ids As New List(Of Integer)
            If AllSubscriptions Then
                For Each row As DataRow In General.FillTable(Nothing, "Subscriptions",
                        "SELECT Id FROM HB_tblSubscriptions WHERE PackageTypeId = @PackageTypeId AND IsCancelled = 0 ORDER BY Id",
                        General.Param("@PackageTypeId", packageType)).Rows
                    ids.Add(CInt(row("Id")))
                Next
            Else
                ids.Add(SubscriptionId)
            End If
            Dim resources As DataTable = Subscriptions.GetResourcesOfPackageType(packageType)
            For Each id As Integer In ids
                General.ExecuteNonQuery(Nothing, "DELETE FROM HB_tblSubscriptionOverUsage WHERE SubscriptionId = @SubscriptionId", General.Param("@SubscriptionId", id))
                For Each resource As DataRow In resources.Rows
                    Dim resourceId As Integer = CInt(resource("ResourceId"))
                    Dim used As Integer = Subscriptions.GetResourceUsage(Nothing, id, resourceId)
                    If used = Subscriptions.UsageNotCounted Then Continue For
                    Dim quota As Integer = Subscriptions.GetResourceQuota(Nothing, id, resourceId)
                    If quota = -1 OrElse used <= quota Then Continue For
                    Dim own As Integer = General.ToInt(General.ExecuteScalar(Nothing,
                        "SELECT COALESCE(sr.Quantity, pr.Quantity, 0) FROM HB_tblSubscriptions s " &
                        "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                        "LEFT JOIN HB_tblSubscriptionResources sr ON sr.SubscriptionId = s.Id AND sr.ResourceId = @ResourceId " &
                        "LEFT JOIN HB_tblPackageResources pr ON pr.PackageId = sp.PackageId AND pr.ResourceId = @ResourceId WHERE s.Id = @Id",
                        General.Param("@Id", id), General.Param("@ResourceId", resourceId)))
                    General.ExecuteNonQuery(Nothing,
                        "INSERT INTO HB_tblSubscriptionOverUsage (SubscriptionId, ResourceId, Allocation, NetAllocation, Used, CheckedDate) " &
                        "VALUES (@SubscriptionId, @ResourceId, @Allocation, @NetAllocation, @Used, GETDATE())",
                        General.Param("@SubscriptionId", id), General.Param("@ResourceId", resourceId), General.Param("@Allocation", own),
                        General.Param("@NetAllocation", quota), General.Param("@Used", used))
                    Utility.Utility.LogEvent(LogFile, Nothing, Nothing, "GetSubscriptionsOverUsed", Nothing, Nothing,
                        "Subscription " & id & " uses " & used & " of resource " & General.ToText(resource("ResourceName")) & " and has " & quota & ".", True)
                Next
            Next
        End Sub

#End Region

#Region "Sold add-ons"

        ''' <summary>
        ''' Carries out a queued change of a sold add-on (QueueId, an entry of the company): the entry is done
        ''' (with Failed, failed) now, with its Priority and the note Comments added, the add-on's history gets
        ''' the note (by EmployeeId) and, with VerifyQuota, the subscription it is sold on has its quota checked
        ''' again (HB_tblSubscriptions.VerifyQuota). CustomerId, when above 0, must be the add-on's customer;
        ''' PackageTypeId is the entry's type (15 for an add-on). Throws when there is no such entry.
        ''' </summary>
        Public Sub ProcessAddOnAccount(ByVal CompanyId As Integer, ByVal QueueId As Object, ByVal CustomerId As Integer, ByVal PackageTypeId As Integer,
                                       ByVal SoldAddOnId As Integer, ByVal Priority As String, ByVal EmployeeId As Integer, ByVal Failed As Boolean,
                                       ByVal Comments As String, ByVal VerifyQuota As Boolean)
            Dim accountId As Integer, soldTo As Integer
            Using reader As SqlDataReader = AddOns.GetSoldAddOn(SoldAddOnId)
                If Not reader.Read() OrElse (CustomerId > 0 AndAlso CInt(reader("CustomerId")) <> CustomerId) Then
                    Throw New DataException("No record found: sold add-on " & SoldAddOnId & " of customer " & CustomerId & ".")
                End If
                accountId = CInt(reader("AccountId"))
                soldTo = General.ToInt(reader("SoldToPackageTypeId"))
            End Using
            Dim note As String = If(String.IsNullOrWhiteSpace(Comments), "Add-on " & SoldAddOnId & " processed.", Comments.Trim())
            Dim changed As Integer = General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblServiceQueue SET Status = @Status, Priority = @Priority, ProcessedDate = GETDATE(), " &
                "Comments = CASE WHEN Comments = N'' THEN @Note ELSE Comments + N' ' + @Note END " &
                "WHERE QueueId = @QueueId AND CompanyId = @CompanyId AND PackageTypeId = @PackageTypeId",
                General.Param("@Status", If(Failed, 2, 1)), General.Param("@Priority", General.ToInt(Priority, 1)), General.Param("@Note", note),
                General.Param("@QueueId", General.ToInt(QueueId)), General.Param("@CompanyId", CompanyId), General.Param("@PackageTypeId", PackageTypeId))
            If changed = 0 Then Throw New DataException("No record found: queue entry " & General.ToText(QueueId) & ".")
            General.InTransaction(
                Sub(cmd)
                    AddOns.InsertAddOnNotes(cmd, SoldAddOnId, note, EmployeeId)
                    If VerifyQuota Then Subscriptions.UpdateVerifyQuotaBit(cmd, soldTo, accountId, True)
                End Sub)
        End Sub

#End Region

    End Class

End Namespace
