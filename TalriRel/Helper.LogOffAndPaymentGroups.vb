Imports System.Web
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Collections.Generic
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Linq
Imports Newtonsoft.Json.Linq

Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore.SEPA
Imports RendaVik.TalriRel.BusinessObjects

Partial Public Class Helper

#Region "Menu and breadcrumb"
    ''' <summary>
    ''' Walks the menu tree depth first and adds one dropdown entry for each visible item whose URL
    ''' looks like a page, so a parent is listed before its children. Each entry's value is the item
    ''' URL. Items with a parent show "Parent Child" as text.
    ''' </summary>
    Private Shared Sub FillSearchMenuSubItemList(ByVal parentItem As MenuItem, ByVal Ddl_SearchMenu As DropDownList)
        For Each item As MenuItem In parentItem.ChildItems
            ' This check comes before the recursive call at the bottom, so a hidden item's whole
            ' subtree is left out, not just the item itself.
            If Not item.IsVisible Then Continue For
            Dim itemUrl As String = item.ItemUrl
            ' The match is a plain substring test anywhere in the URL, so
            ' "~/Billing/Invoices.aspx?x=1" qualifies. A grouping item with an empty or "#" URL is
            ' not added, but its children are still visited.
            If (itemUrl.Contains(".aspx") OrElse itemUrl.Contains(".htm") OrElse itemUrl.Contains(".asp") OrElse itemUrl.Contains(".ashx") OrElse
                itemUrl.Contains(".php")) OrElse
                itemUrl.Contains(".jsp") Then
                Dim liItem As ListItem
                If item.ItemParent IsNot Nothing Then
                    ' Joining the parent and item text keeps two same-named items under different
                    ' parents apart. The data-content attribute carries a markup version of the
                    ' same label, with a chevron icon between the two parts.
                    liItem = New ListItem(String.Format("{0} {1}", item.ItemParent.ItemText, item.ItemText), item.ItemUrl)
                    liItem.Attributes("data-content") = String.Format("<span>{0}&nbsp;<i class='glyphicon glyphicon-chevron-right'></i>&nbsp;{1}</span>", item.ItemParent.ItemText, item.ItemText)
                Else
                    liItem = New ListItem(item.ItemText, item.ItemUrl)
                End If

                Ddl_SearchMenu.Items.Add(liItem)
            End If
            ' Recursion runs whether or not the item was added, so page links nested under
            ' non-page items still reach the dropdown.
            FillSearchMenuSubItemList(item, Ddl_SearchMenu)
        Next
    End Sub

    ''' <summary>
    ''' Returns one error line for each payment group that is currently linked to the package, is
    ''' missing from NewPaymentGroups, and still has a subscription for the company. The current
    ''' links are read from a source chosen by package type. An empty string means every removal is
    ''' allowed. Package types not listed below yield no current groups, so they always return
    ''' empty.
    ''' </summary>
    Public Shared Function DontAllowUsedPGToRemoveFromProducts(ByVal PackageTypeId As String, ByVal PackageId As String, ByVal CompanyId As String, ByVal NewPaymentGroups As ListItemCollection) As String
        Dim SelectedPaymentGroupsFromDb As ListItemCollection = New ListItemCollection
        Dim SelectedPGIdList As New List(Of String)
        Dim DeleteNotAllowedPGList As New List(Of String)
        Dim ErrorText As New StringBuilder

        ' PackageTypeId is a String compared with numbers, so VB converts it implicitly: "21"
        ' matches, and a non-numeric value throws InvalidCastException here.
        If PackageTypeId = 21 Then
            Dim dsPackage As New DataSet
            dsPackage = BusinessObjects.O365.CSP.CSPOperations.GetO365PackageDetailByPackageID(PackageId)
            ' Table index 2 of the package detail set holds the components. ToTable(True,
            ' {"PGId"}) keeps distinct PGId values, so each group is checked only once even when
            ' several components share it.
            Dim dvSaaSComponents As New DataView(dsPackage.Tables(2))
            Dim dtComponent = dvSaaSComponents.ToTable(True, {"PGId"})
            For Each dr As DataRow In dtComponent.Rows
                SelectedPGIdList.Add(dr("PGId"))
            Next
        End If

        If PackageTypeId = 22 Then

            Dim rdsHostingDAL As New Hosting.SaaSHosting.RDSHosting()
            Dim dtRDSComponents As DataTable = rdsHostingDAL.GETRDSPackagePrice(PackageId)
            ' The price table can repeat a PGId across rows, so the distinct projection again
            ' yields one row per group, and column 0 is that PGId.
            Dim dtComponent = dtRDSComponents.DefaultView.ToTable(True, {"PGId"})

            For Each dr As DataRow In dtComponent.Rows
                SelectedPGIdList.Add(dr(0).ToString())
            Next

        End If
        ' The three type blocks are separate Ifs, but their values do not overlap, so at most one
        ' source fills SelectedPGIdList.
        If PackageTypeId = 16 Or PackageTypeId = 17 Or PackageTypeId = 14 Or
        PackageTypeId = 18 Or PackageTypeId = 23 Or PackageTypeId = 1 Or PackageTypeId = 19 Then
            Dim SelectedPaymentGroupsFromDbRDR As SqlClient.SqlDataReader = Products.GetPackagePaymentGroups(PackageId)

            While SelectedPaymentGroupsFromDbRDR.Read
                SelectedPGIdList.Add(SelectedPaymentGroupsFromDbRDR("PGID"))
            End While
            ' The reader is closed explicitly because it is not in a Using block. An exception
            ' during Read would leave it open.
            SelectedPaymentGroupsFromDbRDR.Close()
        End If


        ' FindByValue compares ListItem.Value exactly. If the database has 3, 5 and 7 and the new
        ' selection holds 3 and 7, only "5" is queued for the subscription check.
        For Each PG As String In SelectedPGIdList
            Dim PGItem As ListItem = NewPaymentGroups.FindByValue(PG)
            If PGItem Is Nothing Then
                DeleteNotAllowedPGList.Add(PG)
            End If
        Next

        For Each PGItem As String In DeleteNotAllowedPGList
            Dim dtcheck As New DataTable
            ' Any returned row means the group is in use. Only the first row's PGName is shown,
            ' with %pg% in the resource text replaced by "[name]", and each message ends with a
            ' line break tag.
            dtcheck = Subscriptions.GetProductSubscriptionAgainstPGId(PackageTypeId, PackageId, CompanyId, PGItem)
            If dtcheck.Rows.Count > 0 Then
                ErrorText.Append(Resources.Content.PGRemoveErrorText.Replace("%pg%", "[" + dtcheck.Rows(0)("PGName") + "]") & " </br>")
            End If
        Next
        Return ErrorText.ToString()
    End Function

    ''' <summary>
    ''' Same rule as the product version, but for an add-on: current groups come only from the
    ''' add-on's payment group list. Each removed group with a subscription for the company adds one
    ''' error line, and an empty result means the change may be saved.
    ''' </summary>
    Public Shared Function DontAllowUsedPGToRemoveFromAddons(ByVal AddonId As String, ByVal CompanyId As String, ByVal NewSelectedPGs As ListItemCollection) As String
        Dim SelectedPaymentGroupsFromDb As ListItemCollection = New ListItemCollection
        Dim SelectedPGIdList As New List(Of String)
        Dim DeleteNotAllowedPGList As New List(Of String)
        Dim ErrorText As New StringBuilder


        ' Every group linked to the add-on in the database is read, and the reader is closed after
        ' the loop.
        Dim SelectedPaymentGroupsFromDbRDR As SqlClient.SqlDataReader = AddOns.GetAddonPaymentGroups(AddonId)

        While SelectedPaymentGroupsFromDbRDR.Read
            SelectedPGIdList.Add(SelectedPaymentGroupsFromDbRDR("PGID"))
        End While
        SelectedPaymentGroupsFromDbRDR.Close()

        For Each PG As String In SelectedPGIdList
            Dim PGItem As ListItem = NewSelectedPGs.FindByValue(PG)
            If PGItem Is Nothing Then
                DeleteNotAllowedPGList.Add(PG)
            End If
        Next

        For Each PGItem As String In DeleteNotAllowedPGList
            Dim dtcheck As New DataTable
            ' The check is scoped to the add-on and company, so the same group can be removable
            ' for one company and blocked for another.
            dtcheck = Subscriptions.GetAddonSubscriptionAgainstPGId(AddonId, CompanyId, PGItem)
            If dtcheck.Rows.Count > 0 Then
                ErrorText.Append(Resources.Content.PGRemoveErrorText.Replace("%pg%", "[" + dtcheck.Rows(0)("PGName") + "]") & " </br>")
            End If
        Next
        Return ErrorText.ToString()
    End Function


#End Region

#Region "SEPA 2019 link"
    ''' <summary>
    ''' Reads the "×"-separated parameter string from session "SEPAParams", asks SEPACore2019 for
    ''' the mandate status, and saves the mandate through Billing.SaveSEPAMandates. Field 0 is the
    ''' key for SEPACore2019, fields 9 and 10 identify the mandate for the status call, and fields 2
    ''' and 14 may be overwritten from the acceptance report before saving. The string must hold at
    ''' least 21 fields, because index 20 is read. The Split runs before any check, so a missing
    ''' session value throws a NullReferenceException at once.
    ''' </summary>
    Public Shared Sub ParseSEPAResponse(ByVal status As String, ByVal trxid As String, ByRef LoadPageAgain As Boolean)

        Dim strArr() As String = HttpContext.Current.Session("SEPAParams").ToString().Split(New Char() {"×"c})
        ' Both callback values must be present to query the status. Otherwise the else branch
        ' clears the session value and throws a message carrying the encrypted parameter string as
        ' a token.
        If Not String.IsNullOrEmpty(status) AndAlso Not String.IsNullOrEmpty(trxid) Then
            Try

                Dim PublicKey = strArr(0)
                'set data using settings
                Dim dal As New SEPACore2019(PublicKey)
                Dim status_p As String = dal.GetMandateStatus(strArr(9), strArr(10))
                Dim obj As JObject = JObject.Parse(status_p)
                Dim SEPAAcceptObj As JObject = Nothing
                ' If "acceptanceReport" is present but is not a JSON object, for example an array
                ' or a string, DirectCast throws here and the report is treated as absent instead
                ' of failing the whole call.
                Try
                    If obj("acceptanceReport") IsNot Nothing AndAlso obj("acceptanceReport").HasValues Then
                        SEPAAcceptObj = DirectCast(obj("acceptanceReport"), JObject)
                    End If
                Catch ex As Exception
                    SEPAAcceptObj = Nothing
                End Try

                ' With a report, the mandate is saved with the report's debtor and creditor
                ' details, flag "1", the raw status JSON and False. Without one, it is saved with
                ' empty details, flag "0" and True, and the method then throws.
                If SEPAAcceptObj IsNot Nothing Then
                    If Not String.IsNullOrEmpty(SEPAAcceptObj("DebtorIban").ToNullSafeString()) Then
                        strArr(14) = SEPAAcceptObj("DebtorIban").ToNullSafeString()
                    End If
                    ' MaxAmount replaces field 2 only when it is non-empty and differs. The same
                    ' value then goes into the save call and into the session-independent local
                    ' array.
                    If Not String.IsNullOrEmpty(SEPAAcceptObj("MaxAmount").ToNullSafeString()) AndAlso SEPAAcceptObj("MaxAmount").ToNullSafeString() <> strArr(2) Then
                        strArr(2) = SEPAAcceptObj("MaxAmount").ToNullSafeString()
                    End If

                    Dim messageId As String = SEPAAcceptObj("messageId").ToNullSafeString()
                    Dim messageNameId As String = SEPAAcceptObj("messageNameId").ToNullSafeString()
                    Dim originalMandateId As String = SEPAAcceptObj("originalMandateId").ToNullSafeString()
                    Dim originalMessageId As String = SEPAAcceptObj("originalMessageId").ToNullSafeString()

                    Billing.SaveSEPAMandates(Nothing, strArr(11), strArr(0), strArr(5), strArr(9), SEPAAcceptObj("debtorReference").ToNullSafeString(), SEPAAcceptObj("debtorAccountName").ToNullSafeString(), strArr(14), SEPAAcceptObj("debtorSignerName").ToNullSafeString(), "1",
                                      Utility.ConvertIntegerToBool(strArr(13)), strArr(3), strArr(4), "Rcur", status_p, strArr(2), status, strArr(10), False, strArr(8), strArr(12), SEPAAcceptObj("dateTime").ToNullSafeString(), strArr(15), SEPAAcceptObj("creditorId").ToNullSafeString(),
                                      SEPAAcceptObj("creditorName").ToNullSafeString(), SEPAAcceptObj("creditorCountry").ToNullSafeString(), SEPAAcceptObj("eMandateReason").ToNullSafeString(), SEPAAcceptObj("mandateRequestId").ToNullSafeString(),
                                      SEPAAcceptObj("validationReference").ToNullSafeString(), Utility.ConvertIntegerToBool(strArr(16)), strArr(17), strArr(18), strArr(19), strArr(20), messageId, messageNameId, originalMandateId, originalMessageId)
                Else
                    Billing.SaveSEPAMandates(Nothing, strArr(11), strArr(0), strArr(5), strArr(9), "", "", strArr(14), "", "0", Utility.ConvertIntegerToBool(strArr(13)), strArr(3), strArr(4), "Rcur", "", strArr(2), status, strArr(10), True, strArr(8), strArr(12), "", strArr(15), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, Utility.ConvertIntegerToBool(strArr(16)), strArr(17), strArr(18), strArr(19), strArr(20), String.Empty, String.Empty, String.Empty, String.Empty)
                    ' Throwing here skips the line that clears the session, so "SEPAParams"
                    ' survives and the encrypted token in the message can still be used to retry.
                    Throw New Exception(Resources.Content.SEPAMandateStatus.Replace("%token%", Utility.Encrypt(CType(HttpContext.Current.Session("SEPAParams"), String))))
                End If
                ' The session value is cleared only after a mandate with an acceptance report has
                ' been saved.
                HttpContext.Current.Session("SEPAParams") = Nothing

                ' The ByRef flag is set only on the successful path, so the caller sees False on
                ' every thrown path.
                LoadPageAgain = True
            Catch ex As Exception
                ' Every failure in the Try, including the deliberate throw above, is re-raised
                ' with field 8 appended as the retry URL. Only the message text is kept, and the
                ' original exception is not attached.
                Throw New Exception(ex.Message + " " & vbCrLf & ". To retry navigate to following IssuerAuthenticationUrl=" + strArr(8))
            End Try
        Else
            ' The token is built before the session value is cleared, because Encrypt reads that
            ' same session value.
            Dim msg As String = Resources.Content.SEPAMandateStatus.Replace("%token%", Utility.Encrypt(CType(HttpContext.Current.Session("SEPAParams"), String)))
            HttpContext.Current.Session("SEPAParams") = Nothing
            Throw New Exception(msg)
        End If

    End Sub
#End Region

#Region "LogOff Sub Here"
    ''' <summary>
    ''' LogOff Method
    ''' </summary>
    Public Shared Sub LogOff()
        ' Only these session keys are cleared up front. The full session is abandoned later, and
        ' only on paths that go to a login page.
        HttpContext.Current.Session("AccessTemplates") = Nothing
        HttpContext.Current.Session("installURL") = Nothing
        ' The decrypted AuditAccount is "|"-separated, and field 1 identifies the account, while
        ' the "Login" cookie identifies the login record. A missing session value or cookie throws
        ' here, before the sign-out runs.
        UpdateSessionLogoutEndTime(Utility.Decrypt(CType(HttpContext.Current.Session("AuditAccount"), String)).Split("|")(1), HttpContext.Current.Request.Cookies("Login").Value)
        FormsAuthentication.SignOut()

        ' When the user is logged in through KeyCloak and KeyCLoakLogOff returns True, the method
        ' returns here. The impersonation markers below are then left in session and the session
        ' is not abandoned.
        If RendaVik.TalriRel.DBCore.KeyCloak.LoggedInKeyCloak() Then
            Dim objKeyCloak As New KeyCloak
            If objKeyCloak.KeyCLoakLogOff() Then Return
        End If

        Dim logout As Boolean = False
        Dim login As String
        Dim password As String
        Dim CustomerId As String
        Dim baseURL As String
        Dim RemoteAccount As Boolean = False
        Dim RemoteUserAccountID As String

        ' This company id feeds GetBaseURL. It is replaced by the returning employee's company
        ' when one of the markers below resolves.
        CustomerId = CType(HttpContext.Current.Session("CompanyId"), String)

        ' The three markers are checked in this order and only the first one present is used.
        ' LoginToCP sets "REmployeeToClient" or "EmployeeToClient" as
        ' "previousEmployeeId|customerId", and LoginToCPForEmployees sets "PreviousEmployee" to
        ' the previous employee id alone.
        If HttpContext.Current.Session("REmployeeToClient") IsNot Nothing Then
            Dim strArr() As String = HttpContext.Current.Session("REmployeeToClient").ToString().Split(New Char() {"|"c})
            RemoteUserAccountID = strArr(1)
            Dim rdrEmp As SqlClient.SqlDataReader = Nothing
            Try
                rdrEmp = SystemSettings.GetEmployeeById(strArr(0))
                ' The result of Read is not checked. With no row, the field access throws, logout
                ' stays False, and the user falls through to the normal login page.
                rdrEmp.Read()
                login = Utility.Decrypt(rdrEmp("PassportLogin"))
                password = rdrEmp("PassportPassword")
                CustomerId = rdrEmp("CompanyId")
                rdrEmp.Close()
                logout = True 'redirect to client
            Catch ex As Exception
                logout = False 'redirect to vm login
            Finally
                If rdrEmp IsNot Nothing Then rdrEmp.Close()
            End Try
            ' The marker is cleared whether or not the lookup worked, so a later logoff does not
            ' try to switch back again.
            HttpContext.Current.Session("REmployeeToClient") = Nothing
        ElseIf HttpContext.Current.Session("EmployeeToClient") IsNot Nothing Then
            Dim strArr() As String = HttpContext.Current.Session("EmployeeToClient").ToString().Split(New Char() {"|"c})
            RemoteUserAccountID = strArr(1)

            Dim rdrEmp As SqlClient.SqlDataReader = Nothing
            Try
                rdrEmp = SystemSettings.GetEmployeeById(strArr(0))
                rdrEmp.Read()
                login = Utility.Decrypt(rdrEmp("PassportLogin"))
                password = rdrEmp("PassportPassword")
                CustomerId = rdrEmp("CompanyId")
                rdrEmp.Close()
                logout = True 'redirect to client
            Catch ex As Exception
                logout = False 'redirect to vm login
            Finally
                If rdrEmp IsNot Nothing Then rdrEmp.Close()
            End Try
            HttpContext.Current.Session("EmployeeToClient") = Nothing
        ElseIf HttpContext.Current.Session("PreviousEmployee") IsNot Nothing Then ' login as previous employee account
            Dim strArr() As String = HttpContext.Current.Session("PreviousEmployee").ToString().Split(New Char() {"|"c})
            ' RemoteAccount makes the transfer below omit the ReturnUrl. Field 0 serves as both
            ' the employee to load and the id passed on.
            RemoteAccount = True
            RemoteUserAccountID = strArr(0)
            Dim rdrEmp As SqlClient.SqlDataReader = Nothing
            Try
                rdrEmp = SystemSettings.GetEmployeeById(strArr(0))
                rdrEmp.Read()
                login = Utility.Decrypt(rdrEmp("PassportLogin"))
                password = rdrEmp("PassportPassword")
                CustomerId = rdrEmp("CompanyId")
                rdrEmp.Close()
                logout = True 'redirect to same employee account
            Catch ex As Exception
                logout = False 'redirect to Login page
            Finally
                If rdrEmp IsNot Nothing Then rdrEmp.Close()
            End Try
            HttpContext.Current.Session("PreviousEmployee") = Nothing
        End If

        ' The base URL is only used to build the ReturnUrl for returning to a client detail page.
        baseURL = Common.GetBaseURL(CustomerId)
        HttpContext.Current.Session("HideLicenseOverReach") = Nothing ' bad way to handle session value doing it due to quick fix

        ' When the earlier employee's credentials were loaded, the request is transferred to the
        ' login page with Auto=2 and those credentials, which signs that employee back in. The
        ' session is not abandoned on this path, so other session values carry over.
        If logout Then
            Try
                Dim AuditAccount As String = Utility.Decrypt(CType(HttpContext.Current.Session("AuditAccount"), String))
                ' The decrypted AuditAccount supplies login type, email and customer id as fields
                ' 0, 1 and 2. Logging errors are swallowed so they never block the logoff.
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Login, Constants.EventItem.AccountLogin, "Account is logged off.", "Account is logged off. Details: LoginType=" + AuditAccount.Split("|")(0) + ", Email=" + AuditAccount.Split("|")(1) + ", CustomerID=" + AuditAccount.Split("|")(2), Constants.ResponseType.Info, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch exp As Exception

            End Try

            If Not RemoteAccount Then
                ' ReturnUrl is appended without encoding. With a customer id of 42 it reads
                ' baseURL followed by "RCC/Clients/ClientDetail.aspx?CID=42", taking the employee
                ' back to the client they left.
                HttpContext.Current.Server.Transfer("~/Auth/Login.aspx?Auto=2&UID=" + HttpContext.Current.Server.UrlEncode(login) + "&PWD=" + HttpContext.Current.Server.UrlEncode(password) + "&ReturnUrl=" + baseURL + "RCC/Clients/ClientDetail.aspx?CID=" + RemoteUserAccountID)
            Else
                HttpContext.Current.Server.Transfer("~/Auth/Login.aspx?Auto=2&UID=" + HttpContext.Current.Server.UrlEncode(login) + "&PWD=" + HttpContext.Current.Server.UrlEncode(password))
            End If
        Else
            Try
                Dim AuditAccount As String = Utility.Decrypt(CType(HttpContext.Current.Session("AuditAccount"), String))
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Login, Constants.EventItem.AccountLogin, "Account is logged off.", "Account is logged off. Details: LoginType=" + AuditAccount.Split("|")(0) + ", Email=" + AuditAccount.Split("|")(1) + ", CustomerID=" + AuditAccount.Split("|")(2), Constants.ResponseType.Info, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch exp As Exception

            End Try
            ' Federated sign-out happens only when both session flags allow it. CBool of a missing
            ' "SignoutOnPanelLogout" value gives False, which leads to the local login page.
            If HttpContext.Current.Session("adfslogin") IsNot Nothing AndAlso CBool(HttpContext.Current.Session("SignoutOnPanelLogout")) Then
                ' The app URL is read before Abandon and Clear, because it is gone from the
                ' session afterwards.
                Dim AppUrl As String = HttpContext.Current.Session("ADFSLoginAppUrl")
                HttpContext.Current.Session.Abandon()
                HttpContext.Current.Session.Clear()
                ' Response.Redirect ends the response by default, so nothing after it in this
                ' request runs.
                HttpContext.Current.Response.Redirect(AppUrl & "/Default.aspx?Signout=1")
            Else
                HttpContext.Current.Session.Abandon()
                HttpContext.Current.Session.Clear()

                HttpContext.Current.Response.Redirect("~/Auth/Login.aspx")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stamps the login record's session end with the current UTC time. Any failure is written to
    ''' the audit log as an error, with the exception text placed after "LoginType=", and is not
    ''' rethrown, so logoff continues.
    ''' </summary>
    Public Shared Sub UpdateSessionLogoutEndTime(ByVal LoginAccount As String, ByVal LoginId As String)

        Try
            BusinessObjects.CommonEF.UpdateSessionEndTime(LoginAccount, LoginId, Date.UtcNow)
        Catch ex As Exception
            Dim AuditAccount As String = Utility.Decrypt(CType(HttpContext.Current.Session("AuditAccount"), String))
            SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Login, Constants.EventItem.AccountLogin, "Error in Session log off time Update.", "Error in Session log off time Update. Details: LoginType=" + ex.Message + ". " + AuditAccount.Split("|")(0) + ", Email=" + AuditAccount.Split("|")(1) + ", CustomerID=" + AuditAccount.Split("|")(2), Constants.ResponseType.Error, HttpContext.Current.Session("AuditAccount"), Nothing)
        End Try

    End Sub

#End Region

End Class
