' Changes the quantity of a sold add-on subscription and bills or credits the prorated difference
' for the rest of the current invoiced period. The method first validates the request. It then
' reads company, add-on and current-invoice data and computes a prorated unit price, the reseller
' markup and commission, and the tax, using Avalara when the company has settings for it. Inside
' one SQL transaction it writes an invoice for an increase or a credit for a decrease, applies
' balances and stores the new quantity. Afterwards it sends an email and writes an audit log, and
' failures in either are ignored.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Xml
Imports System.Web.UI.WebControls
Imports DBCore = RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DBCore.Billing
Imports RendaVik.TalriRel.DBCore.ems
Imports RendaVik.TalriRel.DBCore.Systems
Imports RendaVik.TalriRel.DBCore.Subscriptions
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.Utility.Utility

Partial Public Class Helper

    ''' <summary>
    ''' AddonSoldQuantity is the quantity held before the change and CurrentQuantity is the
    ''' requested new quantity. Returns True only when the transaction commits. Database reads
    ''' before the Try block are outside its handlers, so an error there propagates to the caller
    ''' with no rollback message or audit entry.
    ''' </summary>
    Public Shared Function UpdateAddonQuantity(ByVal MasterPage As System.Web.UI.MasterPage, ByVal SoldAddonId As Integer, ByVal AddonSoldQuantity As Integer, ByVal CurrentQuantity As Integer, ByVal SoldToPackageTypeId As Integer, ByVal SoldToAccountId As Integer, ByVal CompanyId As Integer, ByVal CustomerId As Integer, ByVal CreditToAccount As Boolean, ByVal Comments As String, ByVal EmployeeId As String, ByVal SubName As String, ByVal AuditAccount As String, ByVal IsPlanAddon As Boolean, ByVal AddonTypeId As String) As Boolean
        ' An unchanged quantity shows the success message but still returns False, so a caller
        ' cannot treat False alone as an error.
        If AddonSoldQuantity = CurrentQuantity Then
            Utility.Msg_Success(MasterPage, Resources.Content.EGN0000011) 'Changes updated successfully.
            Return False
        End If
        Dim Exe As String = ""


        ' Zero or negative targets are rejected before any data is read, so removing the add-on
        ' entirely is not done here.
        If CurrentQuantity <= 0 Then
            Msg_Error(MasterPage, Resources.Content.SMI5075) 'The quantity has to be greater than zero/
            Return False
        End If
        If SoldToPackageTypeId = 18 And IsPlanAddon = True Then
            'per minimum lync server there is min user required atleast one lync user shoudl be linked. 
            Dim LyncRequired As Integer = 0
            ' For package type 18 plan add-ons, each unit supplies LyncRequired users, so the new
            ' quantity must still cover the users already linked.
            LyncRequired = AddOns.GetSoldAddOnResourceInfo(SoldAddonId, "801", CompanyId)
            Dim LyncUsersLinked As Integer = 0
            ' If fetching linked users throws, the count stays 0 and the check passes.
            Try
                LyncUsersLinked = OCS.GetLyncUsersBySoldAddonId(SoldAddonId).Rows.Count
            Catch ex As Exception
            End Try
            ' Example: 2 units × 5 users each = 10, so 11 linked users blocks the change.
            If (CurrentQuantity * LyncRequired) < LyncUsersLinked Then
                Msg_Error(MasterPage, Resources.Content.DEV1242) 'The current quantity is less then the lync users linked so please make the appropriate changes.
                Return False
            End If
        End If


        Dim AvalaraObj As DBCore.TaxCalculators.Avalara_Avatax = Nothing
        Dim AddonBaseAmountForAvalara As Double = 0
        Dim AddonDescriptionForAvalara As String = String.Empty
        Dim AvalaraItemsQuantity As Integer = 1
        Dim jArray As New Newtonsoft.Json.Linq.JArray

        ' When this returns Nothing, tax falls back to the customer's Taxation setup, and no
        ' Avalara transaction is processed after commit.
        Dim Avatax As Newtonsoft.Json.Linq.JObject = DBCore.TaxCalculators.Avalara_Avatax.GetCompanyAvalaraSettings(Nothing, CompanyId, CustomerId)
        If Avatax IsNot Nothing Then
            AvalaraObj = New DBCore.TaxCalculators.Avalara_Avatax(Avatax)
        End If


        Dim Success As Boolean = False
        Dim invTransId As String = 0
        Dim InvoiceId As String = 0
        Dim RefundAmount As Double = 0.0
        ' CycleId is overwritten from the current invoice detail below, so 4 is never used.
        Dim CycleId As Integer = 4
        Dim CreditAmount As Double = 0.0
        Dim BaseInvoiceDate As Date = Date.Now.Date
        Dim BaseSubscriptionEndDate As Date = Date.Now
        Dim AmountToBeInvoiced As Double = 0.0
        Dim BillingOn As Boolean = True
        Dim ResellerType As Boolean = False
        Dim SendInvEmail As Boolean = True
        Dim sdr As SqlDataReader = Nothing
        Dim ShiftedVATEnabledForReseller As Boolean = False

        ' Each reader assumes Read returns a row; a missing row makes the column access throw
        ' outside the Try.
        sdr = DBCore.SystemSettings.GetCompanySettings(CompanyId)
        sdr.Read()
        ' With billing off, CreditToAccount is forced False, so a decrease creates no credit.
        ' ShiftedVATEnabledForReseller is only read when billing is on and stays False otherwise.
        If sdr("BillingOn") = False Then
            BillingOn = False
            CreditToAccount = False
            Success = True
        Else
            ShiftedVATEnabledForReseller = sdr("ShiftedVATEnabledForReseller")
        End If

        If sdr("BillingSendInvEmail") = False Then
            SendInvEmail = False
        End If
        sdr.Close()

        sdr = DBCore.SystemSettings.GetCompany(CompanyId)
        sdr.Read()
        ResellerType = sdr("ResellerType")
        sdr.Close()

        Dim AddOnId As String = "0"
        ' AddOnId is needed later as the item id on the new invoice detail.
        sdr = DBCore.AddOns.GetSoldAddOn(SoldAddonId)
        sdr.Read()
        AddOnId = sdr("AddOnId")
        sdr.Close()
        ' A reseller subscription combined with shifted VAT later zeroes the tax.
        Dim IsResSub As Boolean = AddOns.GetAddonSubscriptionIsResellerSubscription(Nothing, SoldAddonId)


        ' Reads the current invoice detail for item type "15" (add-ons) of this sold add-on. It
        ' gives the period end date, price, discount, cycle and owning invoice.
        sdr = DBCore.Billing.GetCurrentInvoiceDetail("15", SoldAddonId)
        sdr.Read()

        ' The proration runs from BaseInvoiceDate to this date.
        BaseSubscriptionEndDate = sdr("InvoicedToDate")

        'If subscription end date is passed then take this pass date as base
        If BaseInvoiceDate > BaseSubscriptionEndDate Then
            BaseInvoiceDate = BaseSubscriptionEndDate.Date
        End If


        ' The discounted unit price. Example: price 100 with 10% discount gives 90.
        AmountToBeInvoiced = RoundTo2(sdr("OInvoicedItemPrice") - ((sdr("OInvoicedItemPrice") * sdr("OInvoicedItemPercentageDiscount")) / 100))


        CycleId = sdr("CycleId")
        invTransId = sdr("Id")
        InvoiceId = sdr("InvoiceId")
        sdr.Close()
        Dim QBCustomerAccountId As Integer = 0
        ' PGID of the current invoice becomes the payment-group account used for the new invoice,
        ' the commission and the Avalara currency.
        sdr = DBCore.Billing.GetInvoice(InvoiceId, CompanyId)
        sdr.Read()
        QBCustomerAccountId = sdr("PGID")
        sdr.Close()

        ' CycleId is an Integer compared with a string literal, so VB converts the string. For
        ' cycle 18 the full discounted price remains the unit amount and RefundAmount stays 0, so
        ' no prorated charge or Taxation tax arises.
        If CycleId <> "18" Then
            Dim PricePerDay As Double = Utility.GetPricePerDay(CycleId, AmountToBeInvoiced, BaseInvoiceDate)
            Dim tempdays As Integer = BaseSubscriptionEndDate.Date.Subtract(BaseInvoiceDate).Days
            ' AmountToBeInvoiced becomes the per-unit price for the remaining days. Example: 3.00
            ' per day × 10 days = 30.00.
            AmountToBeInvoiced = RoundTo2((tempdays * PricePerDay))

            'In this case all the quantity of base subscription would be taken into account, either we are decreasing the quantity or increasing. bug 13621
            RefundAmount = AmountToBeInvoiced * (CurrentQuantity - AddonSoldQuantity)
            ' RefundAmount covers only the units added or removed. Example: going from 5 to 8
            ' units at 30.00 gives 90.00.
            If RefundAmount < 0 Then RefundAmount = RefundAmount * (-1)

        End If

        'if Current Quantity is less than AddonSoldQuantity then calculate the credit if CreditToAccount is true
        If CurrentQuantity < AddonSoldQuantity Then
            ' A credit only arises on a decrease. Example: going from 8 to 5 units at 30.00 gives
            ' 90.00.
            If CreditToAccount Then
                CreditAmount = AmountToBeInvoiced * (AddonSoldQuantity - CurrentQuantity)
            End If
        End If

        Dim addOnTypeMarkup As Double = 0d 'Markup Percentage 
        Dim addonTypeCommissionPercentage As Double = 0d 'Commission Percentage
        Dim addOnTypeCommession As Double = 0d 'Commission absolute value
        Dim addOnMarkupPlusCommission As Double = 0d 'Commission + markup absolute value
        ' Markup and commission are only computed when the company is not a reseller type, and
        ' they are based on the pre-tax RefundAmount.
        If Not ResellerType Then
            sdr = DBCore.AddOns.GetAddonType(AddonTypeId, CompanyId)
            sdr.Read()
            addOnTypeMarkup = sdr("Markup")
            addonTypeCommissionPercentage = sdr("ComissioninPercentage")
            sdr.Close()

            ' Extracts the markup portion from a marked-up total. Example: 110 with 10% markup
            ' gives 110×10/110 = 10.
            Dim addonMarkupAbsolute As Double = RoundTo2((RefundAmount * addOnTypeMarkup) / (100 + addOnTypeMarkup))
            ' Commission applies to the amount without markup. Example: (110−10)×5/100 = 5, so
            ' addOnMarkupPlusCommission = 15.
            Dim addonCommissionAbsolute As Double = RoundTo2(((RefundAmount - addonMarkupAbsolute) * addonTypeCommissionPercentage) / 100)
            addOnMarkupPlusCommission = addonMarkupAbsolute + addonCommissionAbsolute
        End If


        Dim CustomerTax As New Taxation(0, CustomerId, CompanyId)
        Dim ActualTaxRate As Double = 0.0
        If Avatax IsNot Nothing Then
            'calculate tax for avalara
            AddonBaseAmountForAvalara = AmountToBeInvoiced
            AddonDescriptionForAvalara = "15-" & SoldToPackageTypeId & " - " & SoldToAccountId
            ' The quantity is the absolute unit difference, so decreases are also sent as a
            ' positive sales-invoice line.
            AvalaraItemsQuantity = Math.Abs(CurrentQuantity - AddonSoldQuantity)

            ' The payment group's currency symbol is passed to the Avalara transaction.
            sdr = DBCore.Billing.GetPaymentGroupInfo(Nothing, QBCustomerAccountId)
            sdr.Read()
            Dim pgCurrencySymbol As String = sdr("CurrencySymbol")
            sdr.Close()
            ' The Avalara line is priced at the prorated unit price times the units added or
            ' removed, as the other tax path below taxes RefundAmount.
            jArray.Add(AvalaraObj.CreateLineItemModel((AddonBaseAmountForAvalara * AvalaraItemsQuantity), AddonDescriptionForAvalara, AvalaraItemsQuantity, String.Empty))
            ' The document is dated at the period end rather than today.
            Dim TransactionString As String = AvalaraObj.GenerateTransaction(Nothing, CompanyId, CustomerId, BaseSubscriptionEndDate.Date, DBCore.TaxCalculators.Avalara_Avatax.DocumentType.SalesInvoice, jArray, pgCurrencySymbol)
            Dim TransactionObject As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(TransactionString)
            ' Despite its name, ActualTaxRate holds the tax amount returned as totalTax, rounded
            ' to 2 decimals.
            ActualTaxRate = RoundTo2(Convert.ToDouble(TransactionObject.Item("totalTax").ToString))
        Else
            ' The Taxation path computes tax on RefundAmount.
            ActualTaxRate = CustomerTax.CalculateTax(RefundAmount)
        End If
        Dim IsTaxCharged As Boolean = False
        ' Shifted VAT on a reseller subscription zeroes the tax. IsTaxCharged is then passed to
        ' the invoice and, inverted, to the credit.
        If IsResSub = True And ShiftedVATEnabledForReseller = True Then
            ActualTaxRate = 0.0
            IsTaxCharged = True
        End If

        ' When a credit is issued, RefundAmount stays pre-tax. It is not used on the credit path
        ' except in the invoice log of the increase path.
        If CreditAmount <= 0 Then 'no credit is given, so the tax is added to the refund amount as well.
            'this is just for record, bug # 13621
            RefundAmount = RefundAmount + ActualTaxRate
        End If

        Dim NewQuantitytext As String = "0"
        ' The transaction is created after the connection opens. The catch blocks roll it back
        ' only if it exists, so a failure while opening leaves nothing to undo.
        Dim trans As SqlTransaction = Nothing

        Dim cn As SqlConnection = Nothing
        Try

            cn = DBCore.General.GetConnection()

            cn.Open()
            ' All writes below share this transaction through cmd, so an invoice, credit or
            ' quantity change is never committed on its own.
            trans = cn.BeginTransaction(IsolationLevel.ReadCommitted)

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = cn
            cmd.Transaction = trans
            'if will only generate invoice and credit entry if we are decreasing the quantity
            If CurrentQuantity > AddonSoldQuantity Then 'then invoice should be created.
                ' Reached only for an increase. The period start is sent to the stored procedure
                ' as the subscription invoice date.
                Dim SubscriptionInvoiceDate As String = Utility.GetDateTimeValueForSP(BaseInvoiceDate)
                'there is no need to create credit entry
                'we will create the invoice for Base number minus refundable number of licence/account  
                If BillingOn = True Then

                    ' The invoice total is RefundAmount, which includes tax here. InvoiceId now
                    ' refers to this new invoice, which later Avalara processing uses.
                    InvoiceId = DBCore.Billing.InsertInvoice(cmd, CompanyId, CustomerId, "2", RefundAmount, CustomerTax.Type, CustomerTax.Rate, Date.Now.Date, "0", SendInvEmail, QBCustomerAccountId, "", EmployeeId, True, CustomerTax.T2Type, CustomerTax.T2Rate, SubscriptionInvoiceDate, IsTaxCharged)

                    DBCore.Billing.InsertInvoice_Log(cmd, InvoiceId, CompanyId, RefundAmount, "0", EmployeeId, Comments)
                    ' The detail carries the prorated unit price and the number of units added. It
                    ' returns the new detail id used by the log, archive and commission rows.
                    NewQuantitytext = DBCore.Billing.InsertInvoiceDetail(cmd, InvoiceId, CompanyId, SoldAddonId, "15", AddOnId, 0, AmountToBeInvoiced, 0, AmountToBeInvoiced, AmountToBeInvoiced, BaseInvoiceDate, BaseSubscriptionEndDate, True, "18", False, 0, True, AmountToBeInvoiced, 0, AmountToBeInvoiced, AmountToBeInvoiced, CurrentQuantity - AddonSoldQuantity)

                    DBCore.Billing.InsertInvoiceDetail_Log(cmd, NewQuantitytext, AmountToBeInvoiced, "", EmployeeId, False)
                    'update invoice details archive for Offline Payment functionality
                    DBCore.Billing.UpdateInvoiceDetailArchive(cmd, NewQuantitytext, CompanyId)

                    If ResellerType = False Then
                        Dim resellerCommissionId As String = DBCore.Billing.InsertResellerComission(cmd, InvoiceId, CompanyId, Constants.CommissionStatus.Active, addOnMarkupPlusCommission, DateTime.Now, "", QBCustomerAccountId)
                        ' The commission base is the pre-tax prorated total, unit price × units
                        ' added.
                        DBCore.Billing.InsertResellerComissionDetail(cmd, resellerCommissionId, NewQuantitytext, AmountToBeInvoiced * (CurrentQuantity - AddonSoldQuantity), addonTypeCommissionPercentage, addOnTypeMarkup, addOnMarkupPlusCommission, "", "1")
                    End If
                Else
                    ' With billing off, an invoice with a zero total is still written so the
                    ' quantity change is recorded. The detail below keeps the unit prices only in
                    ' its later arguments.
                    InvoiceId = DBCore.Billing.InsertInvoice(cmd, CompanyId, CustomerId, "2", 0, CustomerTax.Type, CustomerTax.Rate, Date.Now.Date, "0", SendInvEmail, QBCustomerAccountId, "", EmployeeId, True, CustomerTax.T2Type, CustomerTax.T2Rate, SubscriptionInvoiceDate, ShiftedVATEnabledForReseller)

                    DBCore.Billing.InsertInvoice_Log(cmd, InvoiceId, CompanyId, RefundAmount, "0", EmployeeId, Comments)
                    NewQuantitytext = DBCore.Billing.InsertInvoiceDetail(cmd, InvoiceId, CompanyId, SoldAddonId, "15", AddOnId, 0, 0, 0, 0, 0, BaseInvoiceDate, BaseSubscriptionEndDate, True, "18", False, 0, True, AmountToBeInvoiced, 0, AmountToBeInvoiced, AmountToBeInvoiced, CurrentQuantity - AddonSoldQuantity)

                    DBCore.Billing.InsertInvoiceDetail_Log(cmd, NewQuantitytext, 0, "", EmployeeId, False)

                    'update invoice details archive for Offline Payment functionality
                    DBCore.Billing.UpdateInvoiceDetailArchive(cmd, NewQuantitytext, CompanyId)
                End If
            Else
                'Insert credit entry only if Current Quantity is less then AddonSoldQuantity
                If CreditToAccount Then
                    'Create credit entry
                    'system will automatically adjust the credit if they are other due invoices in system.


                    DBCore.Billing.InsertCreditAdjustment(cmd, InvoiceId, CompanyId, CustomerId, Utility.GetRandomPassword(), CreditAmount, DateTime.Now, Comments, EmployeeId, Not IsTaxCharged)
                    ' Reached on a decrease with CreditToAccount. InvoiceId is still the
                    ' subscription's current invoice here, and the credit above is tied to it.
                    If ResellerType = False Then
                        ' A commission transaction of the rounded credit amount is recorded with a
                        ' "_Cre" reference built from the invoice id.
                        DBCore.ResellerHosting.SaveResellerComissionTrans(cmd, CompanyId, QBCustomerAccountId, EmployeeId, Utility.RoundTo2(CreditAmount), DateTime.Now(), InvoiceId & "_Cre", "Credit issued on addons quantity cancel, InvoiceId " & InvoiceId, 1)

                    End If
                End If

            End If
            'end quantity check
            If SoldToPackageTypeId <> "2" And SoldToPackageTypeId <> "5" And SoldToPackageTypeId <> "8" And SoldToPackageTypeId <> "10" And SoldToPackageTypeId <> "15" Then
                ' The quota-verification flag is set for every package type except 2, 5, 8, 10 and
                ' 15.
                DBCore.Subscriptions.UpdateVerifyQuotaBit(cmd, SoldToPackageTypeId, SoldToAccountId, True)
            End If

            'now we did either deduct or we are adding back in case subscription is not cancelled. using applying balance function
            DBCore.Billing.ApplyBalanceOnInvoicesOfCustomer(cmd, CustomerId, EmployeeId, CompanyId)
            'update the quantity after invoice and credit is created so that quantity based messages are created accurate. bug #18339
            DBCore.Subscriptions.UpdateSoldAddonQuantity(cmd, SoldAddonId, CurrentQuantity)
            ' Commission processing runs only when billing is on for a non-reseller company, which
            ' matches the company state in which the commission rows above are written.
            If BillingOn = True And ResellerType = False Then
                DBCore.Billing.ProcessResellerCommmission(cmd)
            End If
            ' The comments are also stored as an add-on note inside the same transaction.
            DBCore.AddOns.InsertAddOnNotes(cmd, SoldAddonId, Comments, EmployeeId)

            If Avatax IsNot Nothing Then
                ' On a decrease, this uses the current invoice, because InvoiceId was only
                ' replaced on the increase path.
                DBCore.TaxCalculators.Avalara_Avatax.ProcessTransactionFromInvoiceDetail(cmd, InvoiceId, CompanyId, CustomerId, BaseSubscriptionEndDate.Date)
            End If


            ' The success message and Success = True are set only after commit. Any earlier
            ' exception skips both.
            trans.Commit()

            Utility.Msg_Success(MasterPage, Resources.Content.EGN0000011)
            Success = True

        Catch err As DBConcurrencyException
            Success = False
            Exe = err.Message
            ' Exe keeps the message for the failure audit log written after the Try.
            If trans IsNot Nothing Then trans.Rollback()

            Msg_Error(MasterPage, Resources.Content.EGN0000001 & " " & err.Message)
        Catch err As Exception
            Success = False
            Exe = err.Message
            If trans IsNot Nothing Then trans.Rollback()

            Msg_Error(MasterPage, Resources.Content.EGN0000001 & " " & err.Message)
        Finally
            ' Runs on both success and failure, after commit or rollback.
            DBCore.General.CloseConnection(cn)
        End Try


        If Success = True Then
            ' After the early return this always holds. Email failures are swallowed so a sent
            ' change is not reported as failed.
            If AddonSoldQuantity <> CurrentQuantity Then
                Try
                    Dim myEmail As New DBCore.SubscriptionEmails(CompanyId, CustomerId)
                    myEmail.AddOnQuantityUpdatedEmail(SoldAddonId, Comments, False, CurrentQuantity, AddonSoldQuantity)

                Catch ex As Exception
                End Try
            End If
            ' Audit logging runs outside the transaction, and its errors are ignored. The xml
            ' variant adds ids, and PackageTypeID is fixed at 15.
            Try
                'Add audit log
                Dim AuditLog_txt_Details As String = "Add-On Subscription quantity has been updated successfully. Parameters: SubscriptionName=" & SubName & ", Comments=" & Comments
                Dim AuditLog_xml_Details As String = "Add-On Subscription quantity has been updated successfully. Parameters: AccountID=" & SoldAddonId & ", PackageTypeID=15, CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.AddOnSubscriptions, Constants.EventItem.General, AuditLog_txt_Details, AuditLog_xml_Details, Constants.ResponseType.Completed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
        Else
            ' The failure entry records the exception message captured in Exe.
            Try
                'Add audit log
                Dim AuditLog_txt_Details As String = "Error while updating Add-On Subscription quantity. ExceptionDetails: " & Exe & " Parameters: SubscriptionName=" & SubName & ", Comments=" & Comments
                Dim AuditLog_xml_Details As String = "Error while updating Add-On Subscription quantity. ExceptionDetails: " & Exe & " Parameters: AccountID=" & SoldAddonId & ", PackageTypeID=15, CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.AddOnSubscriptions, Constants.EventItem.General, AuditLog_txt_Details, AuditLog_xml_Details, Constants.ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
        End If
        ' False here means validation failed, the quantity was unchanged, or the transaction
        ' rolled back.
        Return Success

    End Function



End Class
