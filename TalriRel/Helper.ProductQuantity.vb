' Handles a quantity change on a reseller-hosting misc product account, plus several page helpers.
' UpdateMiscProductQuantity reads company, account and current-invoice settings and prices the
' changed units for the remaining days. It gets tax from Avalara when the company has Avalara
' settings, or from the internal Taxation object otherwise. It then writes either a new invoice or
' a credit, along with the quantity update, inside one SQL transaction, and after that sends a
' notification email and writes an audit entry. The remaining helpers cache the product version in
' session, keep ListBoxes in step with a "×"-delimited selection field across postbacks, cut the
' application root from a URI, and fall back to a default theme stored in session and a cookie.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore.TaxCalculators
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.Utility.Utility
Imports Utility = RendaVik.TalriRel.Utility.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Helper

#Region "Resellers"

#Region "Misc. Billing Operations"

    ''' <summary>
    ''' Returns True only when the database transaction commits, and shows a success or error
    ''' message on MasterPage. The CompanyId and CustomerId passed in are used for the Avalara and
    ''' company settings lookups, then replaced by the account's own values for all later steps.
    ''' </summary>
    Public Shared Function UpdateMiscProductQuantity(MasterPage As MasterPage,
                                             AccountId As Integer,
                                             OldQuantity As Integer,
                                             CurrentQuantity As Integer,
                                             CompanyId As Integer,
                                             CustomerId As Integer,
                                             CreditToAccount As Boolean,
                                             Comments As String,
                                             EmployeeId As String,
                                             SubName As String,
                                             AuditAccount As String) As Boolean

        ' An unchanged quantity shows the success message but returns False. It writes no invoice,
        ' email or audit entry.
        If OldQuantity = CurrentQuantity Then
            Utility.Msg_Success(MasterPage, Resources.Content.EGN0000011)
            Return False
        End If

        Dim exc = ""

        ' Zero or negative target quantities are rejected before any database read.
        If CurrentQuantity <= 0 Then
            Msg_Error(MasterPage, Resources.Content.SMI5075)
            Return False
        End If

        ''''''''''''''avalara'''''''''''''''''''''
        Dim buyerTax As Avalara_Avatax = Nothing
        Dim subamount As Double = 0
        Dim currencySymbol As String = String.Empty
        Dim qty As Integer = 1
        Dim lineItems As New JArray
        ' Whether Avalara settings exist decides the tax path below. buyerTax is only created when
        ' they do, so later buyerTax calls sit behind the same check.
        Dim avaInfo As JObject = Avalara_Avatax.GetCompanyAvalaraSettings(Nothing, CompanyId, CustomerId)

        If avaInfo IsNot Nothing Then
            buyerTax = New Avalara_Avatax(avaInfo)
        End If
        ''''''''''''''''''''''''''''''''''''''''''''
        Dim updated As Boolean = False
        Dim BillingCycleId As String = 0
        Dim InvoiceId As String = 0
        Dim InvoiceDetailPrice As Double = 0
        Dim cycleId As Integer = 4
        Dim creditAmount As Double = 0
        Dim TodayDate As Date = Date.Now.Date
        Dim ToDate As Date = Date.Now
        Dim TotalAmountOnResellerInvoice As Double = 0

        Dim billingEnabled As Boolean = True
        Dim isResellerAccount As Boolean = False
        Dim sendInvoiceEmail As Boolean = True
        Dim rdr As SqlDataReader = Nothing
        Dim billingOn As Boolean = False
        ' With billing off, crediting is forced off and an increase is later invoiced at zero
        ' amounts. billingOn holds the ShiftedVATEnabledForReseller column, not BillingOn, and
        ' stays False when billing is off.
        rdr = SystemSettings.GetCompanySettings(CompanyId)
        rdr.Read()
        If rdr("BillingOn") = False Then
            billingEnabled = False
            CreditToAccount = False
            updated = True
        Else
            billingOn = rdr("ShiftedVATEnabledForReseller")
        End If
        If rdr("BillingSendInvEmail") = False Then
            sendInvoiceEmail = False
        End If
        rdr.Close()

        'Inserting Data in ResellerComissionTrans if the Account is None Reseller if the Value false then Insert into ResellerComissionTrans
        rdr = SystemSettings.GetCompany(CompanyId)
        rdr.Read()
        ' isResellerAccount gates all commission writes below: commissions are recorded only when
        ' ResellerType is false.
        isResellerAccount = rdr("ResellerType")
        rdr.Close()

        ' From here CustomerId and CompanyId come from the account record and override the
        ' caller's values.
        rdr = ResellerHosting.GetResellerHostingGeneralInfo(AccountId)
        rdr.Read()
        CustomerId = rdr("CustomerId")
        CompanyId = rdr("CompanyId")
        Dim soldpackageid As String = rdr("SoldPackageId")
        Dim packageid As String = rdr("PackageId")
        Dim MasterResellerID As String = rdr("ResellerId")
        rdr.Close()

        ' Shifted VAT applies to a reseller's account (its customer stands for a reseller company).
        Dim shiftedvat_enabled As Boolean = MasterResellerID <> "0"

        'Find Balance to be debited from next invoice (if quantity increased)
        'or to be credited to the account (if quanity decreased)
        rdr = Billing.GetCurrentInvoiceDetail("2", AccountId)
        rdr.Read()
        ' TodayDate is clamped so it is never later than the invoiced-to date. This keeps the
        ' remaining-day count at zero or more.
        ToDate = rdr("InvoicedToDate")
        If TodayDate > ToDate Then
            TodayDate = ToDate.Date
        End If
        ' Net unit price after the percentage discount. For example, a price of 20 with a 10
        ' discount gives 20 - 2 = 18.
        InvoiceDetailPrice = RoundTo2(rdr("OInvoicedItemPrice") - ((rdr("OInvoicedItemPrice") * rdr("OInvoicedItemPercentageDiscount")) / 100))
        cycleId = rdr("CycleId")
        BillingCycleId = rdr("Id")
        InvoiceId = rdr("InvoiceId")
        rdr.Close()

        Dim pgid As Integer = 0
        rdr = Billing.GetInvoice(InvoiceId, CompanyId)
        rdr.Read()
        pgid = rdr("PGID")
        rdr.Close()

        ' Outside cycle 18, the unit price becomes the price for the remaining days. For example,
        ' a day price of 0.6 with 10 days left gives 6.00. Raising the quantity from 3 to 5 totals
        ' 12, and lowering it from 5 to 3 gives -12, which is made positive. The total is only set
        ' inside this block.
        If cycleId <> "18" Then
            Dim DayPrice As Double = GetPricePerDay(cycleId, InvoiceDetailPrice, TodayDate)
            Dim difference As Integer = ToDate.Date.Subtract(TodayDate).Days
            InvoiceDetailPrice = RoundTo2(difference * DayPrice)
            TotalAmountOnResellerInvoice = InvoiceDetailPrice * (CurrentQuantity - OldQuantity)
            If TotalAmountOnResellerInvoice < 0 Then
                TotalAmountOnResellerInvoice = TotalAmountOnResellerInvoice * (-1)
            End If
        End If

        ' The credit is the prorated unit price times the units removed, and only when crediting
        ' is allowed. For example, 6 × 2 = 12.
        If CurrentQuantity < OldQuantity Then
            If CreditToAccount Then
                creditAmount = InvoiceDetailPrice * (OldQuantity - CurrentQuantity)
            End If
        End If

        Dim existingMarkup As Double = 0

        Dim ExistingCommissionInPercentage As Double = 0
        Dim TotalComission As Double = 0

        'Getting Current Markup and Rate of the Package
        If Not isResellerAccount Then
            rdr = Products.GetProduct(packageid, CompanyId)
            rdr.Read()
            existingMarkup = rdr("Markup")
            ExistingCommissionInPercentage = rdr("ComissioninPercentage")
            rdr.Close()

            'Calculate Reseller comission
            Dim ResellerComission As Double = RoundTo2(TotalAmountOnResellerInvoice * existingMarkup / (100 + existingMarkup))
            Dim CustomerComission As Double = RoundTo2(((TotalAmountOnResellerInvoice - ResellerComission) * ExistingCommissionInPercentage / 100))
            TotalComission = ResellerComission + CustomerComission
        End If

        ' a7 supplies the tax types and rates stored on the invoice in both tax paths, and
        ' computes the tax itself when Avalara is not configured.
        Dim a7 As New RendaVik.TalriRel.DBCore.Taxation("0", CustomerId, CompanyId)

        Dim amount As Double = 0
        'add item 
        If avaInfo IsNot Nothing Then 'If avaInfo IsNot Nothing, As object transaction is pending
            subamount = InvoiceDetailPrice
            currencySymbol = "2-" & AccountId
            qty = Math.Abs(CurrentQuantity - OldQuantity)

            rdr = RendaVik.TalriRel.DBCore.Billing.GetPaymentGroupInfo(Nothing, pgid)
            rdr.Read()
            Dim paymentCurrency As String = rdr("CurrencySymbol")
            rdr.Close()

            lineItems.Add(buyerTax.CreateLineItemModel(subamount * qty, currencySymbol, qty, String.Empty))
            Dim result = buyerTax.GenerateTransaction(Nothing, CompanyId, CustomerId, ToDate.Date, Avalara_Avatax.DocumentType.SalesInvoice, lineItems, paymentCurrency)

            'JSON to JSON object
            Dim jsonResult As JObject = JsonConvert.DeserializeObject(Of JObject)(result)
            '  Save tax information in integration object
            amount = RoundTo2(Convert.ToDouble(jsonResult("totalTax").ToString()))
        Else
            ' The internal tax is computed on the absolute prorated total.
            amount = a7.CalculateTax(TotalAmountOnResellerInvoice)
        End If

        Dim IsDiscountOnShiftedVatAccount = False
        ' For shifted-VAT reseller accounts, tax is dropped and the invoice or credit is flagged
        ' accordingly.
        If shiftedvat_enabled And billingOn Then
            amount = 0
            IsDiscountOnShiftedVatAccount = True
        End If

        ' Tax is added to the total only when no credit is pending, that is on increases or on
        ' decreases without crediting.
        If creditAmount <= 0 Then
            TotalAmountOnResellerInvoice += amount
        End If

        Dim invoiceDetailId As String = "0"
        Dim conn As SqlConnection = Nothing
        Dim ts As SqlTransaction = Nothing
        ' Every write below shares one connection and transaction, so any exception rolls back the
        ' invoice, credit, commission and quantity writes together.
        Try
            conn = RendaVik.TalriRel.DBCore.General.GetConnection
            conn.Open()
            ts = conn.BeginTransaction(IsolationLevel.ReadCommitted)

            Dim cmd As New SqlCommand
            cmd.Connection = conn
            cmd.Transaction = ts

            ' An increase creates a new invoice for the added units only. A decrease never creates
            ' an invoice.
            If CurrentQuantity > OldQuantity Then
                Dim todyDate = Utility.GetDateTimeValueForSP(TodayDate)
                If billingEnabled Then
                    ' With billing on, the invoice carries the taxed total, and its detail is
                    ' dated from TodayDate to ToDate with the quantity difference as its quantity.
                    InvoiceId = Billing.InsertInvoice(cmd, CompanyId, CustomerId, "2", TotalAmountOnResellerInvoice, a7.Type, a7.Rate, Date.Now.Date, "0", sendInvoiceEmail, pgid, "", EmployeeId, True, a7.T2Type, a7.T2Rate, todyDate, IsDiscountOnShiftedVatAccount)
                    Billing.InsertInvoice_Log(cmd, InvoiceId, CompanyId, TotalAmountOnResellerInvoice, "0", EmployeeId, Comments)

                    invoiceDetailId = Billing.InsertInvoiceDetail(cmd, InvoiceId, CompanyId, AccountId, "2", soldpackageid, 0, InvoiceDetailPrice, 0, InvoiceDetailPrice, InvoiceDetailPrice, TodayDate, ToDate, True, "18", False, 0, True, InvoiceDetailPrice, 0, InvoiceDetailPrice, InvoiceDetailPrice, CurrentQuantity - OldQuantity)
                    Billing.InsertInvoiceDetail_Log(cmd, invoiceDetailId, InvoiceDetailPrice, "", EmployeeId, False)
                    Billing.UpdateInvoiceDetailArchive(cmd, invoiceDetailId, CompanyId)
                    If Not isResellerAccount Then
                        ' The commission row is pending and references the new invoice. Its detail
                        ' base is the prorated unit price times the added units.
                        Dim commissionId As String = Billing.InsertResellerComission(cmd, InvoiceId, CompanyId, DBCore.Constants.CommissionStatus.Pending, TotalComission, Date.Now, "", pgid)
                        Billing.InsertResellerComissionDetail(cmd, commissionId, invoiceDetailId, (InvoiceDetailPrice * (CurrentQuantity - OldQuantity)), ExistingCommissionInPercentage, existingMarkup, TotalComission, "", "1")
                    End If
                Else
                    ' With billing off, the invoice and detail amounts are zero, but the detail
                    ' still records the prices and the added quantity.
                    InvoiceId = Billing.InsertInvoice(cmd, CompanyId, CustomerId, "2", 0, a7.Type, a7.Rate, Date.Now.Date, "0", sendInvoiceEmail, pgid, "", EmployeeId, True, a7.T2Type, a7.T2Rate, todyDate, billingOn)
                    Billing.InsertInvoice_Log(cmd, InvoiceId, CompanyId, TotalAmountOnResellerInvoice, "0", EmployeeId, Comments)

                    invoiceDetailId = Billing.InsertInvoiceDetail(cmd, InvoiceId, CompanyId, AccountId, "2", soldpackageid, 0, 0, 0, 0, 0, TodayDate, ToDate, True, "18", False, 0, True, InvoiceDetailPrice, 0, InvoiceDetailPrice, InvoiceDetailPrice, CurrentQuantity - OldQuantity)
                    Billing.InsertInvoiceDetail_Log(cmd, invoiceDetailId, 0, "", EmployeeId, False)
                    Billing.UpdateInvoiceDetailArchive(cmd, invoiceDetailId, CompanyId)
                End If
            Else
                ' A decrease writes a credit only when crediting is allowed. Otherwise only the
                ' quantity update below happens. The last flag is False for shifted-VAT accounts.
                If CreditToAccount Then
                    Billing.InsertCreditAdjustment(cmd, InvoiceId, CompanyId, CustomerId, Utility.GetRandomPassword(), creditAmount, Date.Now, Comments, EmployeeId, Not IsDiscountOnShiftedVatAccount)
                    If Not isResellerAccount Then
                        'Adding enteries in reseller comission trans for Credit
                        ResellerHosting.SaveResellerComissionTrans(cmd, CompanyId, pgid, EmployeeId, RoundTo2(creditAmount), DateTime.Now, InvoiceId + "_Cre", "Credit issued on misc product quantity cancel, InvoiceId " + InvoiceId, 1)
                    End If
                End If
            End If

            ' Balances are applied and the sold package quantity is set to the new value on both
            ' increases and decreases, inside the same transaction.
            Billing.ApplyBalanceOnInvoicesOfCustomer(cmd, CustomerId, EmployeeId, CompanyId)
            Products.UpdateSoldPackageQuantity(cmd, AccountId, CurrentQuantity, "2")

            ' Reseller commission processing runs only when billing is on and the company is not a
            ' reseller, so pending commission rows written above are handled in this transaction.
            If billingEnabled And Not isResellerAccount Then
                'Process the reseller comission if Top tab is reseller enabled.
                Billing.ProcessResellerCommmission(cmd)
            End If

            ResellerHosting.AddRHComment(cmd, AccountId, Comments, EmployeeId)

            If avaInfo IsNot Nothing Then
                ' InvoiceId here is the new invoice on an increase and the existing current
                ' invoice on a decrease.
                Avalara_Avatax.ProcessTransactionFromInvoiceDetail(cmd, InvoiceId, CompanyId, CustomerId, ToDate.Date)
            End If

            ' The success message and the True result are set only after the commit succeeds.
            ts.Commit()

            Utility.Msg_Success(MasterPage, Resources.Content.EGN0000011)

            updated = True
        Catch dbex As DBConcurrencyException
            updated = False
            exc = dbex.Message
            If ts IsNot Nothing Then ts.Rollback()
            Msg_Error(MasterPage, Resources.Content.EGN0000001 + " " + dbex.Message)
        Catch ex As Exception
            updated = False
            exc = ex.Message
            If ts IsNot Nothing Then ts.Rollback()
            Msg_Error(MasterPage, Resources.Content.EGN0000001 + " " + ex.Message)
        Finally
            ' The connection is closed on success and failure alike.
            RendaVik.TalriRel.DBCore.General.CloseConnection(conn)
        End Try

        If updated Then
            If OldQuantity <> CurrentQuantity Then
                ' Email failures are swallowed, so a sent or unsent email never changes the
                ' returned result.
                Try
                    Dim sbEmailer As New SubscriptionEmails(CompanyId, CustomerId)
                    sbEmailer.ResellerHostingQuantityUpdatedEmail(AccountId, SubName, CurrentQuantity, OldQuantity)
                Catch ex As Exception
                End Try
            End If

            Try
                ' The success audit entry records the account, company, employee, subscription
                ' name and comments. A failure to save it is ignored.
                Dim stSubscriptionName As String = "Misc. Product quantity has been updated successfully. Parameters: SubscriptionName=" + SubName + ", Comments=" + Comments
                Dim stData As String = "Misc. Product quantity has been updated successfully. Parameters: AccountID=" & AccountId & ", PackageTypeID=2" &
                                       ", CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Reseller, EventItem.SubscriptionModification, stSubscriptionName, stData, ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception 'will do nothing, unable to save in audit log. do nothing
            End Try
        Else
            Try
                ' The failure audit entry adds the caught exception message to the same
                ' parameters.
                Dim stSubscriptionName As String = "Error while updating Misc. Product quantity. ExceptionDetails: " + exc + " Parameters: SubscriptionName=" + SubName + ", Comments=" + Comments
                Dim stData As String = "Error while updating Misc. Product quantity. ExceptionDetails: " & exc & " Parameters: AccountID=" & AccountId & ", PackageTypeID=2" &
                                       ", CompanyID=" & CompanyId & ", EmployeeId=" & EmployeeId & ", SubscriptionName=" & SubName & ", Comments=" & Comments
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Reseller, EventItem.SubscriptionModification, stSubscriptionName, stData, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception 'will do nothing, unable to save in audit log. do nothing
            End Try
        End If
        Return updated

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Builds the core version with dots and spaces removed, followed by the HF version. It is
    ''' cached in session when one exists and recomputed on every call when there is none.
    ''' </summary>
    Public Shared Function GetProductVersion() As String
        If HttpContext.Current.Session Is Nothing Then
            Return Utility.CoreVersion().Replace(".", "").Replace(" ", "") + Utility.HFVersion()
        Else
            If HttpContext.Current.Session("ProductVersion") Is Nothing Then
                HttpContext.Current.Session("ProductVersion") = Utility.CoreVersion().Replace(".", "").Replace(" ", "") + Utility.HFVersion()
            End If

            Return HttpContext.Current.Session("ProductVersion")
        End If
    End Function

    ''' <summary>
    ''' Moves items between the two ListBoxes so that LBX_Selected holds exactly the values listed
    ''' in HF_Selected. It then rewrites HF_Selected from the result and sorts.
    ''' </summary>
    Public Shared Sub HandleMultiSelectedValueOnPostBack(ByRef LBX_Selectable As ListBox, ByRef LBX_Selected As ListBox, ByRef HF_Selected As TextBox, SortByValue As Boolean, KeepOrder As Boolean)
        ' Wraps the list in delimiters so each Contains check matches a whole value. For example,
        ' "a×b" becomes "×a×b×", which contains "×b×" but not "×ab×". Repeated delimiters at
        ' either end are trimmed first.
        HF_Selected.Text = "×" & HF_Selected.Text.TrimStart("×").TrimEnd("×") & "×"
        Dim strSelectedMembers As String = HF_Selected.Text

        Dim lsSelectable As New List(Of ListItem)
        Dim lsSelected As New List(Of ListItem)

        ' Items from both boxes are copied with only their Text and Value. Attributes and the
        ' Selected state are not carried over.
        For Each li As ListItem In LBX_Selectable.Items
            If strSelectedMembers.Contains("×" & li.Value & "×") Then
                lsSelected.Add(New ListItem With {.Text = li.Text, .Value = li.Value})
            Else
                lsSelectable.Add(New ListItem With {.Text = li.Text, .Value = li.Value})
            End If
        Next
        For Each li As ListItem In LBX_Selected.Items
            If strSelectedMembers.Contains("×" & li.Value & "×") Then
                lsSelected.Add(New ListItem With {.Text = li.Text, .Value = li.Value})
            Else
                lsSelectable.Add(New ListItem With {.Text = li.Text, .Value = li.Value})
            End If
        Next
        LBX_Selectable.Items.Clear()
        LBX_Selected.Items.Clear()

        LBX_Selectable.Items.AddRange(lsSelectable.ToArray)
        LBX_Selected.Items.AddRange(lsSelected.ToArray)
        If KeepOrder Then
            Dim lst As New List(Of ListItem)
            ' KeepOrder rebuilds the selected box in the order values appear in HF_Selected.
            ' Values with no matching item are skipped.
            For Each lstr As String In strSelectedMembers.Split("×".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                Dim litm As ListItem = LBX_Selected.Items.FindByValue(lstr)
                If litm IsNot Nothing Then
                    lst.Add(litm)
                End If
            Next
            LBX_Selected.Items.Clear()
            LBX_Selected.Items.AddRange(lst.ToArray)
        End If
        ' The field is rebuilt with only trailing delimiters, for example "a×b×". The next
        ' postback normalises it again.
        HF_Selected.Text = ""
        For Each li As ListItem In LBX_Selected.Items
            HF_Selected.Text += li.Value + "×"
        Next

        ' Sorting by value also reorders the selected box, even when KeepOrder is set. Text
        ' sorting leaves it alone when KeepOrder is set.
        If SortByValue Then
            Utility.SortListBoxItems(LBX_Selectable)
            Utility.SortListBoxItems(LBX_Selected)
        Else
            Utility.SortListBoxItemsByText(LBX_Selectable)
            If Not KeepOrder Then
                Utility.SortListBoxItemsByText(LBX_Selected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks as selected every option of a single ListBox whose value appears in the "×"-delimited
    ''' HF_Selected. Matching ignores case. The normalised list is copied into
    ''' HTxBx_SelectedMembers.
    ''' </summary>
    Public Shared Sub HandleSearchableOptionListOnPostBack(ByRef LBX_Selectable As ListBox, ByRef HF_Selected As HiddenField, ByRef HTxBx_SelectedMembers As TextBox, SortByValue As Boolean)
        HF_Selected.Value = "×" & HF_Selected.Value.TrimStart("×").TrimEnd("×") & "×"
        ' An empty field becomes "××" after wrapping, and this replace turns it back into "", so
        ' no option gets selected.
        HF_Selected.Value = HF_Selected.Value.Replace("××", "")

        ' All options are cleared first, so only values still in the field stay selected.
        For Each li As ListItem In LBX_Selectable.Items
            li.Selected = False
        Next

        Dim SelectedMembers As String() = HF_Selected.Value.Split("×")

        For Each member As String In SelectedMembers
            If Not member = "" Then
                For Each li As ListItem In LBX_Selectable.Items
                    If li.Value.ToLower = member.ToLower Then
                        li.Selected = True
                        ' The selected attribute is set alongside Selected so that the rendered
                        ' option carries it.
                        li.Attributes("selected") = "selected"
                    End If
                Next
            End If
        Next
        HTxBx_SelectedMembers.Text = HF_Selected.Value
        If SortByValue Then
            Utility.SortListBoxItems(LBX_Selectable)
        End If
    End Sub

    ''' <summary>
    ''' Returns the lower-cased URI up to where AbsolutePath starts after the scheme separator,
    ''' without a trailing slash. If the path does not occur, IndexOf returns -1 and Substring
    ''' throws.
    ''' </summary>
    Public Shared Function GetAppUrl(AbsoluteUri As String, AbsolutePath As String) As String
        Dim stAbsoluteUri As String = AbsoluteUri.ToLower
        stAbsoluteUri = stAbsoluteUri.Substring(0, stAbsoluteUri.IndexOf(AbsolutePath.ToLower, stAbsoluteUri.IndexOf("://") + 3))
        Return stAbsoluteUri.TrimEnd("/")
    End Function

    ''' <summary>
    ''' Keeps the session theme only if an active theme row has that id. Otherwise it stores the
    ''' active default theme, or "1" when none is found, in session and in a cookie.
    ''' </summary>
    Public Shared Sub MakeSureThemeIsAvailable(ByVal Pag As Page)
        Dim isFound As Boolean = False
        Dim DefaultTheme As String = "1"
        Dim ds As New DataSet()
        ds = RendaVik.TalriRel.DBCore.SystemSettings.LoadThemes(ds)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                ' An active default row is checked first, so when the session theme is itself the
                ' default it is never marked found. The session and cookie are then rewritten with
                ' the same value.
                If Convert.ToBoolean(row("IsDefaultTheme")) And row("Status") = True Then
                    DefaultTheme = row("ThemeId")
                ElseIf row("Status") = True And HttpContext.Current.Session("MachTheme") = row("ThemeId") Then
                    'If the theme found, nothing to do
                    isFound = True
                    Exit For
                End If
            Next
        End If

        'If the theme found, nothing to do
        'Else use default theme
        If Not isFound Then
            ' The fallback is written to session and to a cookie that expires 12 months from now.
            HttpContext.Current.Session("MachTheme") = DefaultTheme

            Dim MachThemeCookie As New HttpCookie("MachTheme")
            MachThemeCookie("MachTheme") = HttpContext.Current.Session("MachTheme")
            MachThemeCookie.Expires = Date.Now.AddMonths(12)
            HttpContext.Current.Response.Cookies.Add(MachThemeCookie)

        End If
    End Sub

End Class
