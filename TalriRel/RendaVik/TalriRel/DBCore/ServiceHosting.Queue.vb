Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The service queue (HB_tblServiceQueue): the work on subscriptions and sold add-ons the provisioning
    ''' service carries out on the servers (provisioning a new service, suspending, cancelling…).
    ''' </summary>
    Partial Public Class ServiceHosting

        ''' <summary>
        ''' Queues work on an account (Status 0 waiting) and returns the entry's QueueId.
        ''' </summary>
        ''' <param name="Action">What to do: a ServiceActions name, "Provision", "SwitchPackage"…</param>
        ''' <param name="PackageId">The package the work concerns (0: none).</param>
        ''' <param name="CycleId">The billing cycle the work concerns (0: none).</param>
        ''' <param name="Parameters">What the provisioning service needs besides the account: the order as placed (XML), or empty.</param>
        ''' <param name="Priority">The order waiting entries are taken in, lower first.</param>
        Public Shared Function InsertServiceJob(ByVal Cmd As SqlCommand, ByVal CompanyId As Integer, ByVal CustomerId As Integer, ByVal AccountId As Integer,
                                                ByVal PackageTypeId As Integer, ByVal Action As String, ByVal PackageId As Integer, ByVal CycleId As Integer,
                                                ByVal EmployeeId As Integer, ByVal Comments As String, ByVal Parameters As String, ByVal Priority As Integer) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblServiceQueue (CompanyId, CustomerId, AccountId, PackageTypeId, Action, PackageId, CycleId, EmployeeId, Comments, " &
                "Parameters, Status, Priority, CreatedDate) " &
                "VALUES (@CompanyId, @CustomerId, @AccountId, @PackageTypeId, @Action, @PackageId, @CycleId, @EmployeeId, @Comments, " &
                "@Parameters, 0, @Priority, GETDATE())",
                General.Param("@CompanyId", CompanyId),
                General.Param("@CustomerId", CustomerId),
                General.Param("@AccountId", AccountId),
                General.Param("@PackageTypeId", PackageTypeId),
                General.Param("@Action", If(Action, String.Empty)),
                General.Param("@PackageId", PackageId),
                General.Param("@CycleId", CycleId),
                General.Param("@EmployeeId", EmployeeId),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@Parameters", If(Parameters, String.Empty)),
                General.Param("@Priority", Priority))
        End Function

        ''' <summary>
        ''' The waiting entry of an action for an account, or 0.
        ''' </summary>
        Public Shared Function GetWaitingServiceJob(ByVal Cmd As SqlCommand, ByVal AccountId As Integer, ByVal PackageTypeId As Integer, ByVal Action As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT TOP 1 QueueId FROM HB_tblServiceQueue WHERE AccountId = @AccountId AND PackageTypeId = @PackageTypeId " &
                "AND Action = @Action AND Status = 0 ORDER BY QueueId",
                General.Param("@AccountId", AccountId),
                General.Param("@PackageTypeId", PackageTypeId),
                General.Param("@Action", If(Action, String.Empty))))
        End Function

    End Class

End Namespace
