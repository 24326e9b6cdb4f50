Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Billing of changes to subscriptions and sold add-ons: cancelling the invoice line that bills an
    ''' account, and the service queue (HB_tblServiceQueue) through which the provisioning service carries
    ''' out cancellations, suspensions and package switches.
    ''' </summary>
    Partial Public Class Billing

        ''' <summary>
        ''' The package type of sold add-ons in invoice lines and the service queue.
        ''' </summary>
        Friend Const AddOnPackageTypeId As Integer = 15

#Region "Invoice lines"

        ''' <summary>
        ''' Cancels the invoice line that bills an account (HB_tblInvoiceDetails.IsCancelled): the line no
        ''' longer counts as the account's current billing, its history records the cancellation, and with
        ''' Credit the customer is credited the amount (HB_tblCredits, tax included) against the invoice,
        ''' for ApplyBalanceOnInvoicesOfCustomer to apply. A line that is not the invoice's, or an invoice
        ''' not of the company, throws.
        ''' </summary>
        ''' <param name="InvoiceDetailId">The line (HB_tblInvoiceDetails.Id).</param>
        ''' <param name="Amount">What the cancelled line is worth to the customer.</param>
        Public Shared Sub CancelInvoiceItem(ByVal Cmd As SqlCommand, ByVal InvoiceId As Object, ByVal CompanyId As Object, ByVal InvoiceDetailId As Object,
                                            ByVal Comments As String, ByVal EmployeeId As Object, ByVal CustomerId As Object, ByVal Amount As Object,
                                            ByVal Credit As Boolean)
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblInvoiceDetails SET IsCancelled = 1 WHERE Id = @Id AND InvoiceId = @InvoiceId AND CompanyId = @CompanyId",
                General.Param("@Id", General.ToInt(InvoiceDetailId)),
                General.Param("@InvoiceId", General.ToInt(InvoiceId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If changed = 0 Then
                Throw New DataException("No record found: invoice line " & General.ToText(InvoiceDetailId) & " of invoice " & General.ToText(InvoiceId) & ".")
            End If
            Dim value As Double = Math.Round(ToDouble(Amount), 2)
            InsertInvoiceDetail_Log(Cmd, InvoiceDetailId, value, Comments, EmployeeId, True)
            Dim status As Object = General.ExecuteScalar(Cmd, "SELECT Status FROM HB_tblInvoices WHERE InvoiceId = @InvoiceId",
                General.Param("@InvoiceId", General.ToInt(InvoiceId)))
            InsertInvoice_Log(Cmd, InvoiceId, CompanyId, value, status, EmployeeId, "Line " & General.ToText(InvoiceDetailId) & " cancelled. " & If(Comments, String.Empty))
            If Credit Then
                InsertCreditAdjustment(Cmd, InvoiceId, CompanyId, CustomerId, "Cancel_" & General.ToText(InvoiceDetailId), value, Date.Now, Comments, EmployeeId, True)
            End If
        End Sub

#End Region

#Region "Service queue"

        ''' <summary>
        ''' Queues an action on an account (a subscription, or with PackageTypeId 15 a sold add-on) for the
        ''' provisioning service (HB_tblServiceQueue) and returns the entry's id as a String. The action is
        ''' stored by its name (BusinessObjects.Hosting.Constants.ServiceActions: "Cancel", "Suspend"…). An
        ''' unknown account throws.
        ''' </summary>
        ''' <param name="Status">The entry's state: 0 waiting (1 done and 2 failed are the provisioning service's).</param>
        ''' <param name="Priority">The order the provisioning service takes waiting entries in: lower first.</param>
        ''' <param name="ActionId">The ServiceActions value.</param>
        ''' <param name="SkipIfQueued">When an entry of the same action for the account is still waiting, keep it and write none.</param>
        Public Shared Function InsertInServiceQueue(ByVal Cmd As SqlCommand, ByVal Status As Object, ByVal CompanyId As Object, ByVal PackageTypeId As Object,
                                                    ByVal AccountId As Object, ByVal Priority As Object, ByVal EmployeeId As Object, ByVal Comments As String,
                                                    ByVal ActionId As Object, ByVal SkipIfQueued As Boolean) As String
            Dim packageType As Integer = General.ToInt(PackageTypeId)
            Dim account As Integer = General.ToInt(AccountId)
            Dim action As String = [Enum].GetName(GetType(BusinessObjects.Hosting.Constants.ServiceActions), General.ToInt(ActionId))
            If action Is Nothing Then Throw New ArgumentOutOfRangeException(NameOf(ActionId), ActionId, "Not a service action.")
            Dim customer As Object = General.ExecuteScalar(Cmd,
                If(packageType = AddOnPackageTypeId,
                   "SELECT CustomerId FROM HB_tblSoldAddOns WHERE SoldAddOnId = @AccountId",
                   "SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @AccountId AND PackageTypeId = @PackageTypeId"),
                General.Param("@AccountId", account),
                General.Param("@PackageTypeId", packageType))
            If customer Is Nothing Then
                Throw New DataException("No record found: account " & account & " of package type " & packageType & ".")
            End If
            If SkipIfQueued Then
                Dim queued As Integer = ServiceHosting.GetWaitingServiceJob(Cmd, account, packageType, action)
                If queued > 0 Then Return queued.ToString()
            End If
            Return ServiceHosting.InsertServiceJob(Cmd, General.ToInt(CompanyId), CInt(customer), account, packageType, action, 0, 0,
                                                   General.ToInt(EmployeeId), Comments, String.Empty, General.ToInt(Priority, 1)).ToString()
        End Function

#End Region

    End Class

End Namespace
