Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' What every hosted service (subscription) shares. Here: moving a subscription to another package of its
    ''' service, which the service queue carries out.
    ''' </summary>
    Partial Public Class ServiceHostingBase

#Region "Package switch"

        ''' <summary>
        ''' Queues the move of a subscription of the company to another package of the same service and returns
        ''' the id of the service-queue task. CycleId is the new package's price the subscription will be billed
        ''' by (the value the cycle pickers hold, HB_tblPackagePrices.PackagePriceId), in the payment group the
        ''' subscription is billed in. Refused: a subscription of another company or service, a cancelled one, its
        ''' own package, a package the company does not sell or that is not active (ArgumentException), a price of
        ''' another package or payment group (ArgumentOutOfRangeException), a switch queued already
        ''' (InvalidOperationException).
        ''' </summary>
        Public Shared Function SwitchPackage(ByVal HostingId As Integer, ByVal CompanyId As Object, ByVal ServiceType As Constants.ServiceTypes, ByVal EmployeeId As Object,
                                             ByVal NewPackageId As Integer, ByVal CycleId As Integer, ByVal Comments As String) As String
            Dim company As Integer = DBCore.General.ToInt(CompanyId)
            Dim soldPackageId As Integer
            Using subscription As SqlDataReader = DBCore.Subscriptions.GetStatusReader(Nothing, HostingId)
                If Not subscription.Read() OrElse CInt(subscription("CompanyId")) <> company Then
                    Throw New ArgumentException("Subscription " & HostingId & " is not a subscription of company " & company & ".", "HostingId")
                End If
                If CInt(subscription("PackageTypeId")) <> CInt(ServiceType) Then
                    Throw New ArgumentException("Subscription " & HostingId & " is not a " & ServiceType.ToString() & " subscription.", "HostingId")
                End If
                If CBool(subscription("IsCancelled")) Then Throw New ArgumentException("Subscription " & HostingId & " is cancelled.", "HostingId")
                soldPackageId = CInt(subscription("SoldPackageId"))
            End Using

            Dim currentPackageId As Integer
            Dim paymentGroupId As Integer
            Using soldPackage As SqlDataReader = DBCore.General.ExecuteRequiredReader(Nothing, "sold package of subscription " & HostingId,
                    "SELECT PackageId, PGID FROM HB_tblSoldPackages WHERE SoldPackageId = @SoldPackageId", DBCore.General.Param("@SoldPackageId", soldPackageId))
                soldPackage.Read()
                currentPackageId = CInt(soldPackage("PackageId"))
                paymentGroupId = CInt(soldPackage("PGID"))
            End Using
            If NewPackageId = currentPackageId Then Throw New ArgumentException("Subscription " & HostingId & " is on package " & NewPackageId & " already.", "NewPackageId")

            Using package As SqlDataReader = DBCore.Products.GetProduct(NewPackageId, company)
                If Not package.Read() OrElse CInt(package("PackageTypeId")) <> CInt(ServiceType) OrElse Not CBool(package("IsActive")) Then
                    Throw New ArgumentException("Package " & NewPackageId & " is not an active " & ServiceType.ToString() & " package.", "NewPackageId")
                End If
            End Using

            Dim billingCycle As Integer
            Using price As SqlDataReader = DBCore.Billing.GetPackagePrice(CycleId, company)
                If Not price.Read() OrElse CInt(price("PackageId")) <> NewPackageId Then
                    Throw New ArgumentOutOfRangeException("CycleId", "Price " & CycleId & " is not a price of package " & NewPackageId & " that company " & company & " sells.")
                End If
                If CInt(price("PGID")) <> paymentGroupId Then
                    Throw New ArgumentOutOfRangeException("CycleId", "Price " & CycleId & " is not in the payment group subscription " & HostingId & " is billed in.")
                End If
                billingCycle = CInt(price("CycleId"))
            End Using

            Dim queued As Integer = DBCore.Queue.GetQueuedTaskId(HostingId, DBCore.Queue.SwitchPackageTask)
            If queued <> 0 Then Throw New InvalidOperationException("A package switch of subscription " & HostingId & " is queued already (task " & queued & ").")
            Return DBCore.Queue.AddSwitchPackageTask(HostingId, CInt(ServiceType), NewPackageId, CycleId, billingCycle, EmployeeId, Comments).ToString()
        End Function

#End Region

    End Class

End Namespace
