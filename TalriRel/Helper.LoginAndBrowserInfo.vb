Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports System.IO
Imports System.Web.Security
Imports RendaVik.TalriRel.Utility.Exceptions
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.DBCore
Imports System.Web.UI.HtmlControls

Partial Public Class Helper
    ''' <summary>
    ''' Lets a signed-in non-customer open a customer's control panel by signing in with that
    ''' customer's stored credentials. The customer's company must match the caller's company unless
    ''' the caller's company is 1. For a customer with an owner who is still a customer, the owner's
    ''' default employee is used instead. Before transferring, it blocks inactive accounts and
    ''' disabled linked AD users, writes an audit entry, records a session marker that LogOff uses
    ''' to switch back, closes the current session record and signs out.
    ''' </summary>
    Public Shared Sub LoginToCP(ByVal pg As Page, ByVal CustomerId As String)
        If IsLoggedInAsCustomer Then
            Throw New Exception(Resources.Content.AccessDenied)
        End If

        Dim success As Boolean = False
        Dim CLogin, CPassword As String

        Dim OwnerId As String = "0"
        Dim rdr As SqlDataReader = Nothing
        Dim custid As Integer = 0
        Dim CustomerCompanyId As Integer = 0
        Dim ADUserId As Integer = 0
        Dim StillCustomer As Boolean = False
        Try
            rdr = DBCore.Clients.GetCustomerByCustomerId(CustomerId)
            rdr.Read()
            CLogin = rdr("PassportLogin")
            CPassword = rdr("PassportPassword")
            OwnerId = rdr("OwnerId")
            custid = CustomerId
            StillCustomer = CBool(rdr("StillCustomer"))
            ADUserId = rdr("LinkedADUserId")
            CustomerCompanyId = rdr("CompanyId")
            rdr.Close()
            ' The AccessDenied exception here is caught below like any lookup error. It is audited
            ' and shown on the master page, and success stays False, so no transfer happens.
            If HttpContext.Current.Session("CompanyId") <> 1 AndAlso HttpContext.Current.Session("CompanyId") <> CustomerCompanyId Then
                Throw New Exception(Resources.Content.AccessDenied)
            End If
            ' For the owner case, the credentials, account id, AD link and active flag are all
            ' replaced by the default employee's values, so the later checks apply to that
            ' employee.
            If OwnerId <> "0" And StillCustomer = True Then 'in case of reseller customer, switch to customer's default employee account
                rdr = DBCore.SystemSettings.GetDefaultEmployee(OwnerId)
                rdr.Read()
                CLogin = rdr("PassportLogin")
                CPassword = rdr("PassportPassword")
                custid = rdr("EmployeeId")
                ADUserId = rdr("LinkedADUserId")
                StillCustomer = rdr("IsStillEmployee")
                rdr.Close()
            End If
            success = True
        Catch Ex As Exception
            Try
                Dim Message As String = "Error while Provider is LogIn as Customer to Client's CP. ExceptionDetails: " + Ex.Message + " Parameters: CustomerID=" + CustomerId + ", Login=" + CLogin
                Dim HiddenMessage As String = "Error while Provider is LogIn as Customer to Client's CP. ExceptionDetails: " + Ex.Message + " Parameters: EmployeeId=" & HttpContext.Current.Session("EmployeeId") & ", CompanyID=" & HttpContext.Current.Session("CompanyId") & ", CustomerID=" & CustomerId & ", Login=" & CLogin & ", OwnerID=" & OwnerId
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.Login, Utility.Constants.EventItem.Customer, Message, HiddenMessage, Utility.Constants.ResponseType.Error, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch ExAudit As Exception

            End Try
            Msg_Error(pg.Master, Resources.Content.EGN0000001 + " " + Ex.Message)

        Finally
            ' Closes the reader when an exception struck before one of the explicit Close calls.
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then
                rdr.Close()
            End If
        End Try

        If success Then
            If StillCustomer = False Then
                Msg_Error(pg.Master, Resources.Content.FAM00243)
                Exit Sub
            End If
            ' A linked AD user must report "enabled" as True. If the property lookup fails, its
            ' error is swallowed and the table stays Nothing, which blocks the login just like a
            ' disabled account.
            If ADUserId <> 0 Then
                Dim UserLDAPURL, ADDomainId As String
                Dim ADUserPropertiesHashTable As Hashtable = Nothing
                Using ADrdr = DBCore.ActiveDirectory.GetADUser(ADUserId)
                    ADrdr.Read()
                    UserLDAPURL = ADrdr("UserLDAPURL")
                    ADDomainId = ADrdr("ADDomainId")
                    ADrdr.Close()
                End Using
                Try

                    ADUserPropertiesHashTable = DBCore.ActiveDirectory.GetADUserProperties(ADDomainId, UserLDAPURL)
                Catch ex As Exception

                End Try
                If ADUserPropertiesHashTable IsNot Nothing Then
                    If Not (ADUserPropertiesHashTable.ContainsKey("enabled") AndAlso ADUserPropertiesHashTable.Item("enabled") = True) Then
                        Msg_Error(pg.Master, Resources.Content.strAuthViaADAccount & " " & Resources.Content.FAM00243)
                        Exit Sub
                    End If
                Else
                    Msg_Error(pg.Master, Resources.Content.strAuthViaADAccount & " " & Resources.Content.FAM00243)
                    Exit Sub
                End If
            End If

            Try
                Dim Message As String = "Provider has been Login as Customer to client's CP successfully. Parameters: CustomerID=" + CustomerId + ", Login=" + CLogin
                Dim HiddenMessage As String = "Provider has been Login as Customer to client's CP successfully. Parameters: EmployeeId=" & HttpContext.Current.Session("EmployeeId") & ", CompanyID=" & HttpContext.Current.Session("CompanyId") & ", CustomerID=" & CustomerId & ", Login=" & CLogin & ", OwnerID=" & OwnerId
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.Login, Utility.Constants.EventItem.Customer, Message, HiddenMessage, Utility.Constants.ResponseType.Information, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch ExAudit As Exception

            End Try
            Dim Locale As String
            Dim DefaultLocale As String
            'Store previous Employee ID
            Dim PrevEmpoyeeID As String = HttpContext.Current.Session("EmployeeId")
            'set new session variable

            Locale = HttpContext.Current.Session("Locale")
            DefaultLocale = HttpContext.Current.Session("DefaultLocale")
            ' The marker key depends on whether the customer has an owner. Both keys store the
            ' caller's previous EmployeeId and the original CustomerId, even when the login
            ' switched to the owner's default employee.
            If OwnerId <> "0" Then
                HttpContext.Current.Session("EmployeeToClient") = PrevEmpoyeeID & "|" & CustomerId
            Else
                HttpContext.Current.Session("REmployeeToClient") = PrevEmpoyeeID & "|" & CustomerId
            End If

            ' The Login cookie must exist; without it this line throws after the success audit has
            ' already been written.
            Dim LoginID As String = HttpContext.Current.Request.Cookies("Login").Value
            BusinessObjects.CommonEF.UpdateSessionEndTime(LoginID)

            ' The session is kept rather than abandoned, so the marker set above survives into the
            ' login page reached by the transfer.
            HttpContext.Current.Session("EmployeeId") = "-1"
            FormsAuthentication.SignOut()


            ' Server.Transfer runs the login page within this same request. Auto=2, with the
            ' URL-encoded login and password, drives the automatic sign-in.
            pg.Server.Transfer("~/Auth/Login.aspx?Auto=2&UID=" + pg.Server.UrlEncode(CLogin) + "&PWD=" + pg.Server.UrlEncode(CPassword))
        End If
    End Sub

    ''' <summary>
    ''' Signs the caller in as another employee with that employee's stored credentials. It has no
    ''' company or active-status check. IsProviderAdminEmployee and IsDefault are read only when the
    ''' reader has those columns, and default to False otherwise. On success, only the previous
    ''' EmployeeId is kept in "PreviousEmployee", so LogOff returns without a ReturnUrl.
    ''' </summary>
    Public Shared Sub LoginToCPForEmployees(ByVal pg As Page, ByVal EmployeeId As String)
        Dim success As Boolean = False
        Dim CLogin, CPassword As String

        Dim rdr As SqlDataReader
        Dim custid As Integer = 0
        Dim IsProviderAdminEmployee As Boolean = False
        Dim IsDefault As Boolean = False
        Try
            rdr = DBCore.SystemSettings.GetEmployeeById(EmployeeId)
            rdr.Read()
            CLogin = rdr("PassportLogin")
            CPassword = rdr("PassportPassword")
            custid = EmployeeId
            If rdr.HasColumn("IsProviderAdminEmployee") Then
                IsProviderAdminEmployee = rdr("IsProviderAdminEmployee")
            End If
            If rdr.HasColumn("IsDefault") Then
                IsDefault = rdr("IsDefault")
            End If
            rdr.Close()
            success = True
            ' "DefaultEmployee" is set only after a successful read, so a failed lookup leaves any
            ' earlier value in place.
            HttpContext.Current.Session("DefaultEmployee") = IsDefault
        Catch Ex As Exception
            Try
                Dim Message As String = "Error while Provider is LogIn as Employee into CP. ExceptionDetails: " & Ex.Message & " Parameters: EmployeeId=" + EmployeeId + ", Login=" + CLogin
                Dim HiddenMessage As String = "Error while Provider is LogIn as EmployeeId into CP. ExceptionDetails: " & Ex.Message & " Parameters: EmployeeId=" + EmployeeId + ", CompanyID=" & HttpContext.Current.Session("CompanyId") & ", Login=" & CLogin
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.EmployeeLogin, Utility.Constants.EventItem.Customer, Message, HiddenMessage, Utility.Constants.ResponseType.Error, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch ExAudit As Exception

            End Try
            Msg_Error(pg.Master, Resources.Content.EGN0000001 + " " + Ex.Message)

        End Try

        If success Then
            Try
                Dim Message As String = "Provider has been Login as Employee into CP successfully. Parameters: EmployeeID=" & EmployeeId + ", Login=" + CLogin
                Dim HiddenMessage As String = "Provider has been Login as Employee into CP successfully. Parameters: EmployeeId=" + EmployeeId + ", CompanyID=" & HttpContext.Current.Session("CompanyId") & ", Login=" & CLogin
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.EmployeeLogin, Utility.Constants.EventItem.Customer, Message, HiddenMessage, Utility.Constants.ResponseType.Information, HttpContext.Current.Session("AuditAccount"), Nothing)
            Catch ExAudit As Exception

            End Try

            Dim Locale As String
            Dim DefaultLocale As String
            'Store previous Employee ID
            Dim PrevEmpoyeeID As String = HttpContext.Current.Session("EmployeeId")
            'set new session variable

            Locale = HttpContext.Current.Session("Locale")
            DefaultLocale = HttpContext.Current.Session("DefaultLocale")

            Dim LoginID As String = HttpContext.Current.Request.Cookies("Login").Value
            BusinessObjects.CommonEF.UpdateSessionEndTime(LoginID)

            ' LogOff reads this value to sign the original employee back in. It must be set before
            ' SignOut and the transfer, while the old EmployeeId is still in the session.
            HttpContext.Current.Session("PreviousEmployee") = PrevEmpoyeeID
            HttpContext.Current.Session("EmployeeId") = "-1"
            FormsAuthentication.SignOut()
            pg.Server.Transfer("~/Auth/Login.aspx?Auto=2&UID=" + pg.Server.UrlEncode(CLogin) + "&PWD=" + pg.Server.UrlEncode(CPassword))
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest SkinId among the skins for "1" as a string, so 3, 7 and 5 give "7". With
    ''' no rows, or on any error, which is swallowed, it returns "0".
    ''' </summary>
    Public Shared Function GetSkinId() As String
        Dim returnValue As Integer = 0
        Dim dtrReader As SqlDataReader = Nothing
        Try
            dtrReader = DBCore.SystemSettings.GetSkins("1")

            While dtrReader.Read()
                If (CType(dtrReader("SkinId"), Integer) > returnValue) Then
                    returnValue = CType(dtrReader("SkinId"), Integer)
                End If
            End While
            dtrReader.Close()
        Catch ex As Exception

        End Try

        Return returnValue.ToString()

    End Function
    ''' <summary>
    ''' Makes sure the custom theme stylesheet exists, creating an empty one if needed, and then
    ''' calls CreateTheme for each skin of company 1 whose PreConfigured value is "0". Any error
    ''' stops the loop and is written to Logs\CustomThemes.log instead of being thrown.
    ''' </summary>
    Public Sub CreateCustomThemes()
        Try
            ' TrimEnd drops any trailing backslashes from the base path, so exactly one separator
            ' comes before "css".
            Dim strcssFilePath As String = Utility.GetBaseFolderPath().TrimEnd("\") & "\css\themes\custom-themes.css"
            If Not (System.IO.File.Exists(strcssFilePath)) Then
                Dim fs As System.IO.FileStream = System.IO.File.Create(strcssFilePath)
                fs.Dispose()
            End If
            Dim dtSkins As System.Data.DataTable = DBCore.SystemSettings.GetCompanySkins(CStr(1))
            For Each drSkin As System.Data.DataRow In dtSkins.Rows
                If drSkin("PreConfigured") = "0" Then
                    DBCore.Common.CreateTheme(drSkin("SkinTheme"), drSkin("SkinColor"),
                                                drSkin("FontColor"), drSkin("SidebarAndBreadcrumbBackgroundColor"),
                                                drSkin("WizardActiveLinkColor"), drSkin("ButtonBackgroundColor"),
                                                drSkin("NavPillsBackgroundColor"), drSkin("BreadCrumbCustomSpanColor"),
                                                drSkin("BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio"),
                                                drSkin("BorderRightAndBorderBottomColorOfLabelBeforeCheckbox"),
                                                drSkin("AnchorColorOfContentNotDisabled"), drSkin("BackgroundColorOfTableStripedStoreHeader"),
                                                drSkin("BorderBottomColorOfExpandableItem"), drSkin("BackgroundCodorOfLabelCount"))
                End If
            Next
        Catch ex As Exception
            Utility.LogEvent(Utility.GetBaseFolderPath() + "Logs\CustomThemes.log", Nothing, Nothing, "Create Custon Theme", Nothing, Nothing, ex.Message, True)
        End Try
    End Sub
    ''' <summary>
    ''' Saves an uploaded file under Cache\Temp and returns its full path. On failure it returns ""
    ''' and sets ErrorMessage. With no posted file it returns "" and leaves ErrorMessage unchanged,
    ''' so callers must check the path rather than the message.
    ''' </summary>
    Public Shared Function ImportCSVFile(ByVal FileUploadControl As FileUpload, ByRef ErrorMessage As String) As String
        Dim fileName As String = ""
        If (FileUploadControl.PostedFile IsNot Nothing) Then
            Try
                Dim strMessage As String = Utility.CSVCommonChecks(FileUploadControl.PostedFile.FileName)
                If Not (String.IsNullOrEmpty(strMessage)) Then
                    ErrorMessage = strMessage
                    fileName = ""
                Else
                    Dim strDirectory As String = Utility.GetBaseFolderPath() & "Cache\Temp\"
                    fileName = Path.GetFileName(FileUploadControl.PostedFile.FileName)
                    ' The value from GetRandomPassword is put before the original name to vary the
                    ' stored file name. The extension is taken from the end of the name and is
                    ' unaffected.
                    fileName = strDirectory & Utility.GetRandomPassword() & fileName
                    Dim ext As String = System.IO.Path.GetExtension(fileName)
                    Try
                        If DBCore.SystemSettings.IsFileUploadAllowed(FileUploadControl.FileContent, FileUploadControl.FileName, fileName, HttpContext.Current.Session("AuditAccount")) Then
                            If ext.ToLower() = ".csv" Then
                                Dim csvText As String = String.Empty
                                ' CSV text is decoded as Windows-1252 unless a byte order mark
                                ' says otherwise, then written back through a StreamWriter, which
                                ' uses UTF-8 by default. Files with other extensions are saved
                                ' byte for byte.
                                Using reader As New StreamReader(FileUploadControl.FileContent, System.Text.Encoding.GetEncoding(1252), True)
                                    csvText = reader.ReadToEnd()
                                    reader.Close()
                                End Using
                                Using fs As New FileStream(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                                    Using sw As New StreamWriter(fs)
                                        sw.Write(csvText)
                                        sw.Flush()
                                        sw.Close()
                                    End Using
                                End Using
                            Else
                                FileUploadControl.PostedFile.SaveAs(fileName)
                            End If
                        Else
                            ErrorMessage = Resources.Content.InvalidFile
                            fileName = ""
                        End If
                    Catch ex As Exception
                        ErrorMessage = Resources.Content.SMI00859 & " " & Resources.Content.DGN1110431 & ": " & ex.Message
                        fileName = ""
                    End Try
                End If
            Catch ex As Exception
                fileName = ""
                ErrorMessage = Resources.Content.SMI00859 & " " & Resources.Content.DGN1110431 & ": " & ex.Message
            End Try
        End If
        Return fileName
    End Function

    ''' <summary>
    ''' Builds a small JSON string of browser facts with short keys: name, type, major and minor
    ''' version, platform, mobile flag, and the OS text from getOperatinSystemDetails.
    ''' </summary>
    Public Shared Function GetBrowserInfo() As String
        Dim browser As System.Web.HttpBrowserCapabilities = HttpContext.Current.Request.Browser

        Dim rJson As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject()

        rJson("n") = browser.Browser

        rJson("t") = browser.Type


        rJson("mV") = browser.MajorVersion

        rJson("miV") = browser.MinorVersion

        rJson("p") = browser.Platform



        rJson("IsMD") = browser.IsMobileDevice
        rJson("OS") = getOperatinSystemDetails(HttpContext.Current.Request.UserAgent)
        Return rJson.ToString()
    End Function
    ''' <summary>
    ''' Reads the three characters after "Windows NT " (10 characters plus a space, hence +11) and
    ''' maps known version numbers to a Windows name. For example, "Windows NT 6.1; Win64" gives
    ''' "6.1" and so "Windows 7". An unmatched version returns the 14 characters starting at
    ''' "Windows NT".
    ''' </summary>
    Public Shared Function getOperatinSystemDetails(ByVal browserDetails As String) As String

        Dim OSDetail As String
        Try
            Dim osversion As String = browserDetails.Substring(browserDetails.LastIndexOf("Windows NT") + 11, 3).Trim()
            Select Case osversion
                Case "10.0"
                    OSDetail = "Windows 10"
                Case "6.2"
                    OSDetail = "Windows 8"
                Case "6.1"
                    OSDetail = "Windows 7"
                Case "6.0"
                    OSDetail = "Windows Vista"
                Case "5.2"
                    OSDetail = "Windows XP 64-Bit Edition"
                Case "5.1"
                    OSDetail = "Windows XP"
                Case "5.0"
                    OSDetail = "Windows 2000"
                Case Else
                    OSDetail = browserDetails.Substring(browserDetails.LastIndexOf("Windows NT"), 14)
            End Select
        Catch
            If browserDetails IsNot Nothing AndAlso browserDetails.Length > 149 Then
                OSDetail = browserDetails.Substring(0, 149)
            Else
                OSDetail = browserDetails
            End If
        End Try
        Return OSDetail

    End Function
    ''' <summary>
    ''' Chooses the browser title by role. Customers and customer contacts get the customer's
    ''' CCCPortalTitle when that column exists, then the company's, then a resource text plus the
    ''' resource named by session "PName". Providers and resellers get the company PortalTitle, then
    ''' a role-specific resource text with "VName" and "HFName". Any other role gets an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetPageTitle() As String
        Dim PortalTitle As String = String.Empty
        If IsLoggedInAsCustomer OrElse IsLoggedInAsCustomerContact Then
            Using rdr = DBCore.Clients.GetCustomer(HttpContext.Current.Session("CustomerId"), HttpContext.Current.Session("CompanyId"))
                rdr.Read()
                If rdr.HasColumn("CCCPortalTitle") Then
                    PortalTitle = rdr("CCCPortalTitle")
                End If
                rdr.Close()
            End Using
            If String.IsNullOrEmpty(PortalTitle) Then
                Using rdr = DBCore.SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
                    rdr.Read()
                    PortalTitle = rdr("CCCPortalTitle")
                    rdr.Close()
                End Using
            End If

            If String.IsNullOrEmpty(PortalTitle) Then
                PortalTitle = Resources.Content.SPT002977 & " " & Resources.Content.ResourceManager.GetString(HttpContext.Current.Session("PName"))
            End If
        ElseIf IsLoggedInAsProvider OrElse IsLoggedInAsReseller Then
            Using rdr = DBCore.SystemSettings.GetCompany(HttpContext.Current.Session("CompanyId"))
                rdr.Read()
                PortalTitle = rdr("PortalTitle")
                rdr.Close()
            End Using
            If String.IsNullOrEmpty(PortalTitle) Then
                If (IsLoggedInAsProvider) Then
                    PortalTitle = Resources.Content.SPT002567 & " " & HttpContext.Current.Session("VName") & " " & HttpContext.Current.Session("HFName")
                Else
                    PortalTitle = Resources.Content.SMI0502 & " " & HttpContext.Current.Session("VName") & " " & HttpContext.Current.Session("HFName")
                End If
            End If
        End If


        Return PortalTitle
    End Function

    ''' <summary>
    ''' Reads three header and footer flags from the order form. The method returns the first flag,
    ''' and the other two come back through the ByRef parameters. Errors are swallowed: each output
    ''' keeps whatever value it had when the failure happened, so if no row can be read, the result
    ''' is False and the ByRef flags keep their incoming values.
    ''' </summary>
    Public Shared Function CheckForStoreType(ByVal OrderFormId As String, ByRef IsUnified365Store As Boolean, Optional ByRef IsINETStore As Boolean = False) As Boolean
        Dim returnValue As Boolean = False
        Try
            Using rdr = DBCore.Order.GetOrderForm(OrderFormId)
                rdr.Read()
                returnValue = rdr("ShowMCHeaderFooter")
                IsINETStore = rdr("ShowINETHeaderFooter")
                IsUnified365Store = rdr("ShowUnified365HeaderFooter")
                rdr.Close()
            End Using
        Catch ex As Exception

        End Try
        Return returnValue
    End Function


End Class
