Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The service queue (HB_tblServiceQueue): changes of subscriptions the provisioning service carries
    ''' out in turn.
    ''' </summary>
    Partial Public Class Queue

#Region "Service queue"

        ''' <summary>
        ''' The task type of a move to another package.
        ''' </summary>
        Public Const SwitchPackageTask As String = "SwitchPackage"

        ''' <summary>
        ''' The queued (not yet started) task of a type for a subscription, or 0 when there is none.
        ''' </summary>
        Public Shared Function GetQueuedTaskId(ByVal SubscriptionId As Object, ByVal TaskType As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT TOP 1 QueueId FROM HB_tblServiceQueue WHERE SubscriptionId = @SubscriptionId AND TaskType = @TaskType AND Status = @Status ORDER BY QueueId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@TaskType", TaskType),
                General.Param("@Status", 1)))
        End Function

        ''' <summary>
        ''' Queues a move of a subscription to another package, billed by one of its prices (PackagePriceId, in the
        ''' billing cycle CycleId), and returns the task's id.
        ''' </summary>
        Public Shared Function AddSwitchPackageTask(ByVal SubscriptionId As Object, ByVal PackageTypeId As Integer, ByVal NewPackageId As Integer,
                                                    ByVal PackagePriceId As Integer, ByVal CycleId As Integer, ByVal EmployeeId As Object,
                                                    ByVal Comments As String) As Integer
            Return General.ExecuteInsert(Nothing,
                "INSERT INTO HB_tblServiceQueue (SubscriptionId, PackageTypeId, TaskType, NewPackageId, PackagePriceId, CycleId, EmployeeId, Comments, Status, CreatedDate, UpdatedDate) " &
                "VALUES (@SubscriptionId, @PackageTypeId, @TaskType, @NewPackageId, @PackagePriceId, @CycleId, @EmployeeId, @Comments, @Status, GETDATE(), GETDATE())",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@PackageTypeId", PackageTypeId),
                General.Param("@TaskType", SwitchPackageTask),
                General.Param("@NewPackageId", NewPackageId),
                General.Param("@PackagePriceId", PackagePriceId),
                General.Param("@CycleId", CycleId),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@Status", 1))
        End Function

#End Region

    End Class

End Namespace
