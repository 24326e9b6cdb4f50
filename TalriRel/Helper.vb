' Cancels a sold add-on outright or lowers its quantity. It checks the requested change, then for
' package type 18 checks that conferencing allocation still covers assigned users. It then reads
' the company billing flag and the current invoice line. One transaction then either lowers the
' quantity, optionally crediting the customer, or cancels the invoice item and queues the add-on
' for cancellation. After that it sends a quantity email and writes an audit entry; each failure
' shows an error on the master page and returns False.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.Utility
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports System.Data.SqlClient
Imports System.Net.Mail

Partial Public Class Helper

	Public Shared Function CancelAddon(ByVal MasterPage As System.Web.UI.MasterPage, ByVal SoldAddonId As Integer, ByVal AddonSoldQuantity As Integer, ByVal CurrentQuantity As Integer, ByVal SoldToPackageTypeId As Integer, ByVal SoldToAccountId As Integer, ByVal CompanyId As Integer, ByVal CustomerId As Integer, ByVal CreditToAccount As Boolean, ByVal Comments As String, ByVal EmployeeId As String, ByVal SubName As String, ByVal AuditAccount As String) As Boolean
		Dim ErrorMessage As String = ""
		' Equal quantities mean full cancellation; unequal means a partial reduction, which passes
		' only when CurrentQuantity is from 1 to AddonSoldQuantity minus 1. For example, sold 5
		' with current 3 passes and removes 2, while current 6 or 0 is rejected.
		If AddonSoldQuantity <> CurrentQuantity Then
			Try
				If AddonSoldQuantity < CurrentQuantity Then Msg_Error(MasterPage, Resources.Content.SMI5075) : Return False
				If CurrentQuantity <= 0 Then Msg_Error(MasterPage, Resources.Content.SMI5075) : Return False
			Catch ex As Exception
				Msg_Error(MasterPage, Resources.Content.SMI5075)
				Return False
			End Try

		End If

		If SoldToPackageTypeId = 18 Then
			Dim AllocatedLineConferencingCount As Integer = 0
			Try
				' A failed lookup leaves the per-unit allocation at 0, so the check below then
				' passes unless users are assigned and the result is negative.
				AllocatedLineConferencingCount = AddOns.GetSoldAddOnResourceInfo(SoldAddonId, "801", CompanyId)
			Catch ex As Exception
			End Try
			Dim AssignedLineConferencingCount As Integer = 0

			Try
				AssignedLineConferencingCount = OCS.GetLyncUsersBySoldAddonId(SoldAddonId).Rows.Count()
			Catch ex As Exception
			End Try

			' The expression equals (AddonSoldQuantity - CurrentQuantity) times the per-unit
			' allocation. For example, sold 5, current 3 and allocation 10 give 20, so 25 assigned
			' users block the change. On full cancellation it is 0, so any assigned user blocks
			' it.
			If AddonSoldQuantity * AllocatedLineConferencingCount - CurrentQuantity * AllocatedLineConferencingCount < AssignedLineConferencingCount Then Msg_Error(MasterPage, Resources.Content.DEV1242) : Return False
		End If

		Dim Result As Boolean = False
		Dim CurrentInvoiceId As String = 0
		Dim InvoiceId As String = 0
		Dim CurrentTotal As Double = 0
		Dim InvoiceApplicable As Boolean = True

		Dim FromDate As Date = Date.Now
		Dim ToDate As Date = Date.Now
		Dim CycleQuantity As Integer = 1
		Dim dr As SqlDataReader
		Try
			dr = SystemSettings.GetCompanySettings(CompanyId)
			dr.Read()
			' With billing off, no credit is issued later, but cancellation still goes ahead.
			If dr("BillingOn") = False Then
				InvoiceApplicable = False	'For marketplace resellers, when charged on our LAR panel we do not bill them this is set to false from UI
				Result = True
			End If
			dr.Close()

			' If no invoice row exists, the column reads throw and the method returns False before
			' anything is written.
			dr = Billing.GetCurrentInvoiceDetail("15", SoldAddonId)
			dr.Read()
			CurrentInvoiceId = dr("Id")
			CurrentTotal = Utility.RoundTo2(dr("CurrentTotal"))
			InvoiceId = dr("InvoiceId")
			CycleQuantity = Utility.RoundTo2(dr("CycleQuantity"))
			FromDate = dr("InvoicedFromDate")
			ToDate = dr("InvoicedToDate")
			dr.Close()
			Result = True
		Catch ex As Exception
			If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
			Msg_Error(MasterPage, Resources.Content.EGN0000001 + " " + ex.Message)
			Return False
		End Try

		Dim con As SqlConnection
		Dim tran As SqlTransaction
		If Result Then
			Try
				con = General.GetConnection()
				con.Open()
				' Every write below goes through com and this transaction, so it is committed or
				' rolled back as a whole.
				tran = con.BeginTransaction(IsolationLevel.ReadCommitted)
				Dim com As New SqlClient.SqlCommand
				com.Connection = con
				com.Transaction = tran

				Dim Credit As Boolean = CreditToAccount
				If Not InvoiceApplicable Then
					Credit = False
				End If

				If SoldToPackageTypeId <> "2" And SoldToPackageTypeId <> "5" And SoldToPackageTypeId <> "8" And SoldToPackageTypeId <> "10" And SoldToPackageTypeId <> "15" Then
					Subscriptions.UpdateVerifyQuotaBit(com, SoldToPackageTypeId, SoldToAccountId, True) 'HB-1122
				End If
				If AddonSoldQuantity <> CurrentQuantity Then
					' Only the removed units are passed, for example 5 - 3 = 2.
					Subscriptions.UpdateSoldAddonQuantity(com, SoldAddonId, AddonSoldQuantity - CurrentQuantity)

					' For package type 24, no credit is given once the invoiced period has already
					' ended.
					If SoldToPackageTypeId = "24" And ToDate < Date.Now And Credit = True Then
						Credit = False
					End If

					' A credit adjustment is posted only when billing is on and a credit was
					' requested.
					If InvoiceApplicable = True And Credit = True Then '9975:If user is reseller Using MP and "Document Credit back to Account" selected to true [Only applies to reseller customers on their own panel]
						Billing.InsertCreditAdjustment(com, InvoiceId, CompanyId, CustomerId, Utility.GetRandomPassword(), Utility.RoundTo2(CurrentQuantity * CurrentTotal * CycleQuantity), Date.Now, Comments, EmployeeId, True)
						Dim CompanyDr As SqlDataReader
						Dim IsPartner As Boolean = False
						CompanyDr = SystemSettings.GetCompany(com, CompanyId)
						CompanyDr.Read()
						IsPartner = CompanyDr("ResellerType")
						CompanyDr.Close()
						' For non-partner companies, a commission transaction is also recorded
						' against the invoice's PGID, with the reference InvoiceId plus "_Cre".
						If Not IsPartner Then
							Dim PGId As String = ""
							CompanyDr = Billing.GetInvoice(com, InvoiceId, CompanyId)
							CompanyDr.Read()
							PGId = CompanyDr("PGID")
							CompanyDr.Close()
							ResellerHosting.SaveResellerComissionTrans(com, CompanyId, PGId, EmployeeId, Utility.RoundTo2(CurrentQuantity * CurrentTotal * CycleQuantity), Date.Now, InvoiceId + "_Cre", "Credit issued on addons quantity cancel, InvoiceId " & InvoiceId, 1)
						End If

						' This re-applies the customer's balance so that the new credit settles
						' open invoices.
						Billing.ApplyBalanceOnInvoicesOfCustomer(com, CustomerId, EmployeeId, CompanyId)
					End If
				Else
					If SoldToPackageTypeId = "24" And ToDate < Date.Now And Credit = True Then
						Credit = False
					End If

					' On full cancellation, the whole invoice item for AddonSoldQuantity units is
					' cancelled, with Credit deciding whether its value goes back. The add-on is
					' then queued for cancellation service.
					Billing.CancelInvoiceItem(com, InvoiceId, CompanyId, CurrentInvoiceId, Comments, EmployeeId, CustomerId, Utility.RoundTo2(AddonSoldQuantity * CurrentTotal * CycleQuantity), Credit)
					Billing.ApplyBalanceOnInvoicesOfCustomer(com, CustomerId, EmployeeId, CompanyId)
					Billing.InsertInServiceQueue(com, "0", CompanyId, "15", SoldAddonId, "1", EmployeeId, Comments, "3", True)
				End If

				AddOns.InsertAddOnNotes(com, SoldAddonId, Comments, EmployeeId)
				tran.Commit()
				Utility.Msg_Success(MasterPage, Resources.Content.EGN0000011)
				Result = True

			Catch ex As DBConcurrencyException
				Result = False
				ErrorMessage = ex.Message
				If tran IsNot Nothing Then tran.Rollback()
				Msg_Error(MasterPage, Resources.Content.EGN0000001 + " " + ex.Message)
			Catch ex As Exception
				Result = False
				ErrorMessage = ex.Message
				If tran IsNot Nothing Then tran.Rollback()
				Msg_Error(MasterPage, Resources.Content.EGN0000001 + " " + ex.Message)
			Finally
				' The connection is closed whether the commit succeeded or not.
				General.CloseConnection(con)
			End Try

		End If


		If Result Then
			If AddonSoldQuantity <> CurrentQuantity Then
				' An email failure is swallowed and does not change the returned result.
				Try
					Dim QuantityUpdated As Integer = AddonSoldQuantity - CurrentQuantity
					Dim SubEmailObj As New SubscriptionEmails(CompanyId, CustomerId)
					SubEmailObj.AddOnQuantityUpdatedEmail(SoldAddonId, Comments, False, QuantityUpdated, AddonSoldQuantity)
				Catch ex As Exception
				End Try
			End If

			Try
				' The English message leaves out the IDs, which appear only in the second message.
				Dim AUDITENGLISHMESSAGE As String = "Add-On Subscription has been moved to queue for cancellation successfully. Parameters: SubscriptionName=" & SubName & ", Comments=" & Comments
				Dim AUDITURDUMESSAGE As String = "Add-On Subscription has been moved to queue for cancellation successfully. Parameters: AccountID=" & SoldAddonId & ", PackageTypeID=15, CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
				SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Subscriptions, Constants.EventItem.CancelAddOn, AUDITENGLISHMESSAGE, AUDITURDUMESSAGE, Constants.ResponseType.Success, AuditAccount, Nothing)
			Catch ex As Exception
			End Try

		Else
			' Only transaction failures reach this branch, because earlier checks return before
			' any audit entry is written.
			Try
				Dim AUDITENGLISHMESSAGE As String = "Error while cancelling Add-On Subscription. ExceptionDetails: " & ErrorMessage & " Parameters: SubscriptionName=" & SubName & ", Comments=" & Comments
				Dim AUDITURDUMESSAGE As String = "Error while cancelling Add-On Subscription. ExceptionDetails: " & ErrorMessage & " Parameters: AccountID=" & SoldAddonId & ", PackageTypeID=15, CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
				SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Subscriptions, Constants.EventItem.CancelAddOn, AUDITENGLISHMESSAGE, AUDITURDUMESSAGE, Constants.ResponseType.Success, AuditAccount, Nothing)
			Catch ex As Exception
			End Try
		End If
		' True means the transaction committed, even if the email or audit steps failed
		' afterwards.
		Return Result
	End Function

End Class
