' Exposes SOAP web methods that authenticate an API caller, check whether a customer login exists
' and create customers, plus two private validators that turn package and hosted-user lookups into
' ResponseArguments results instead of exceptions. Each public method first needs the MPHeader
' SOAP header and a passing Validate call, and reads the company, employee and API user name from
' that header. Results are written to the audit log through SystemSettings.InsertAuditLog. Each
' audit call sits in its own empty Try block, so a logging failure never changes what the caller
' receives. CreateCustomer also reads a session value, BCL, as a cap on the number of clients.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.RemoteServer
Imports System.Data.SqlClient
Imports System.Web
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventGroup = RendaVik.TalriRel.Utility.Constants.EventGroup
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports ResponseType = RendaVik.TalriRel.Utility.Constants.ResponseType

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Finds the customer company of a hosted user and hands the check to ValidateCustomerCompany.
    ''' Any exception inside the Try, including a lookup that returns no row, becomes
    ''' ErrorInReadingData rather than reaching the caller.
    ''' </summary>
    Private Function ValidateADUserCompany(ByVal HostedUserId As Integer) As ResponseArguments
        Dim ParameterName As String = "Validating hosted user id"

        ' Zero and negative ids are rejected with RequiredField before any database call.
        If HostedUserId.IsNull OrElse HostedUserId < 1 Then
            Return New ResponseArguments(ParameterName, ResponseCodes.RequiredField, "Hosted user Id is missing", False)
        End If

        Dim oCompanyId As Integer = 0

        Try
            Using ADUser As SqlDataReader = ActiveDirectory.GetADUser(HostedUserId)
                ' The result of Read is not checked; with no row, reading CustomerID throws and
                ' the Catch below handles it.
                ADUser.Read()
                ' The column value is converted implicitly to Integer, so a DBNull CustomerID
                ' throws an InvalidCastException and ends up as ErrorInReadingData.
                oCompanyId = ADUser("CustomerID")
                ADUser.Close()
            End Using

            Return ValidateCustomerCompany(oCompanyId)
        Catch ex As Exception
            Return New ResponseArguments(ParameterName, ResponseCodes.ErrorInReadingData, "Error in validating Hosted user Id", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns Success only when the product lookup for the header's company returns rows and
    ''' IsSoldByCompany also agrees. MPHeader must be set: with no header, reading CompanyId throws
    ''' and the result is ErrorInReadingData.
    ''' </summary>
    Private Function ValidatePackageCompany(ByVal PackageId As Integer) As ResponseArguments
        Dim ParameterName As String = "Validate package company"

        Try
            Dim ResponseMessage As ResponseArguments = Nothing

            ' A package the caller's company does not sell (its own or its parent company's) is
            ' refused like one that does not exist.
            Using oReader As SqlDataReader = Products.GetProduct(PackageId.ToString(), MPHeader.CompanyId.ToString())
                ' OrElse means IsSoldByCompany is only queried when the lookup found rows.
                If Not oReader.HasRows OrElse Not Products.IsSoldByCompany(PackageId, MPHeader.CompanyId) Then
                    ResponseMessage = New ResponseArguments(ParameterName, ResponseCodes.InvalidPackage, "Invalid package, record does not belong to current company.", False)
                Else
                    ResponseMessage = New ResponseArguments(ParameterName, ResponseCodes.Success, "package validated successfully", True)
                End If

                oReader.Close()
            End Using

            Return ResponseMessage
        Catch ex As Exception
            ' Matching is case-insensitive, so an exception whose message contains "No Records
            ' Found" is reported as InvalidPackage, the same as a package of another company. Any
            ' other exception is reported as ErrorInReadingData.
            If ex.Message.ToLower().Contains("no records found") Then
                Return New ResponseArguments(ParameterName, ResponseCodes.InvalidPackage, "Invalid package, record does not belong to current company.", False)
            Else
                Return New ResponseArguments(ParameterName, ResponseCodes.ErrorInReadingData, "Error in validating packageid", False)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The checks run in a fixed order: missing header, empty user name or password, then Validate.
    ''' The first one that fails returns APIAuthenticate with a False status, and each failure is
    ''' audited with its own reason. AuthMessage starts empty, is passed to Validate, and becomes
    ''' the message of the Success response.
    ''' </summary>
    <WebMethod(Description:="Public function to authenticate service request and generate a random token")> _
    <SoapHeader("MPHeader")> _
    Public Function Authenticate() As ResponseArguments
        Dim AuthMessage As String = String.Empty

        If MPHeader Is Nothing Then
            Try
                Dim _logMessage As String = "Authenticate: Error in Authentication, Failed: Authentication Header is missing."
                ' Header fields cannot be logged here because the header is absent, so only the
                ' fixed reason is written.
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.API, EventItem.API_Authenticate, _logMessage, _logMessage, ResponseType.Failed, AuditAccount)
            Catch ex As Exception

            End Try

            Return New ResponseArguments("Authentication", ResponseCodes.APIAuthenticate, "Failed: Authentication Header is missing", False)
        ElseIf String.IsNullOrEmpty(MPHeader.UserName) OrElse String.IsNullOrEmpty(MPHeader.UserPassword) Then
            Try
                Dim _logMessage As String = "Authenticate: Error in Authentication, Failed: User Credentials are missing."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.API, EventItem.API_Authenticate, _logMessage, _logMessage, ResponseType.Failed, AuditAccount)
            Catch ex As Exception

            End Try

            Return New ResponseArguments("Authentication", ResponseCodes.APIAuthenticate, "Failed: User Credentials are missing", False)
        ElseIf Not Validate(AuthMessage) Then
            Try
                Dim _logMessage As String = "Authenticate: Error in Authentication, Failed: Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.API, EventItem.API_Authenticate, _logMessage, _logMessage, ResponseType.Failed, AuditAccount)
            Catch ex As Exception

            End Try

            Return New ResponseArguments("Authentication", ResponseCodes.APIAuthenticate, "Failed: Invalid API credentials or client IP or API status is disabled.", False)
        Else
            Try
                Dim _logMessage As String = "Authenticate: Authentication successful."
                ' Only the success entry carries company, employee and API user name in its detail
                ' text.
                Dim _logDetailsMessage As String = String.Concat("Authenticate: Authentication successful. Parameters: CompanyId=", MPHeader.CompanyId, ", EmployeeId=", MPHeader.EmployeeId, ", APIUserName=", Me.MPHeader.UserName)
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.API, EventItem.API_Authenticate, _logMessage, _logDetailsMessage, ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try

            Return New ResponseArguments("Authentication", ResponseCodes.Success, AuthMessage, True)
        End If
    End Function

    ''' <summary>
    ''' A login counts as existing when CheckCustomer returns without throwing. False therefore
    ''' covers three cases: a failed header or Validate check, a login that is not found, and a
    ''' database error. Callers cannot tell these apart from the result.
    ''' </summary>
    <WebMethod(Description:="Web Method to check whether an account with given login already exists or not")> _
    <SoapHeader("MPHeader")> _
    Public Function LoginExists(login As String) As Boolean
        ' The sanitized login is the value used both for the lookup and for the audit text.
        login = Utility.Sanitize(login)
        Dim RESP As ResponseArguments = Nothing

        If MPHeader IsNot Nothing AndAlso Validate() Then
            Try
                Clients.CheckCustomer(login)

                Try
                    Dim _logMessage As String = String.Concat("LoginExists: Login exist into TalriRel. Parameters: Login=", login)
                    Dim _logDetailsMessage As String = String.Concat("LoginExists: Login exist into TalriRel. Parameters: Login=", login, ", CompanyId=", Me.MPHeader.CompanyId, ", EmployeeId=", Me.MPHeader.EmployeeId, ", APIUserName=", Me.MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.LoginExists, _logMessage, _logDetailsMessage, ResponseType.Success, AuditAccount)
                Catch ex As Exception

                End Try

                Return True
            Catch ex As Exception
                Try
                    ' Exception details are appended only when the message is not the not-found
                    ' text. A plain miss therefore logs just the login, while real errors carry
                    ' the exception message. Both are still logged with ResponseType.Success.
                    Dim _logMessage As String = String.Concat("LoginExists: Login does not exist into TalriRel or error in reading data from database. Parameters: Login=", login, IIf(ex.Message.ToLower().Contains("no records found"), "", " ExceptionDetails=" & ex.Message))
                    Dim _logDetailsMessage As String = String.Concat("LoginExists: Login does not exist into TalriRel or error in reading data from database. Parameters: Login=", login, ", CompanyId=", Me.MPHeader.CompanyId, ", EmployeeId=", Me.MPHeader.EmployeeId, ", APIUserName=", Me.MPHeader.UserName, IIf(ex.Message.ToLower().Contains("no records found"), "", " ExceptionDetails=" & ex.Message))
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.LoginExists, _logMessage, _logDetailsMessage, ResponseType.Success, AuditAccount)
                Catch ex1 As Exception

                End Try

                Return False
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Session is enabled because the client cap is read from Session("BCL"). After the header and
    ''' Validate pass and the cap allows it, the sanitized customer is created under the header's
    ''' company. The result of that creation is returned unchanged and audited as either success or
    ''' failure.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public web method to create Customer in TalriRel")> _
    <SoapHeader("MPHeader")> _
    Public Function CreateCustomer(ByVal C As Customer) As ResponseArguments
        C = Utility.SanitizeObj(C)
        Dim RESP As ResponseArguments = Nothing

        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' A BCL of zero, which is also what CInt gives when the session has no value, means no
            ' cap, and NClients is then never called. Example: with BCL 50 and 50 clients, 50 - 50
            ' = 0 so CALError is returned; with 49 clients the difference is 1 and creation goes
            ' ahead.
            If CInt(Session("BCL")) <> 0 AndAlso CInt(Session("BCL")) - Clients.NClients() <= 0 Then
                Try
                    Dim _logMessage As String = String.Concat("CreateCustomer: Error in customer creation. Parameters: Reason=", ResponseCodes.CALError.ToString(), " ", Resources.Content.CALError)
                    Dim _logDetailsMessage As String = String.Concat("CreateCustomer: Error in customer creation. Parameters: Reason=", ResponseCodes.CALError.ToString(), " ", Resources.Content.CALError, ", CompanyId=", Me.MPHeader.CompanyId, ", EmployeeId=", Me.MPHeader.EmployeeId, ", APIUserName=", Me.MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.AddCustomer, _logMessage, _logDetailsMessage, ResponseType.Failed, AuditAccount)
                Catch ex As Exception

                End Try
                Return New ResponseArguments("Create Customer Event", ResponseCodes.CALError, Resources.Content.CALError, False)
            End If
            ' A null or empty VAT number is stored as "0" before creation.
            C.VATNumber = If(String.IsNullOrEmpty(C.VATNumber), "0", C.VATNumber)
            RESP = C.CreateCustomer(Me.MPHeader.CompanyId, False)

            If RESP.ResponseStatus Then
                Try
                    ' RESP.AssociatedKey is logged as the CustomerId of the record just created.
                    Dim _logMessage As String = String.Concat("CreateCustomer: Customer created successfully via API. Parameters: CustomerId=", RESP.AssociatedKey)
                    Dim _logDetailsMessage As String = String.Concat("CreateCustomer: Customer created successfully. Parameters: CustomerId=", RESP.AssociatedKey, ", CompanyId=", Me.MPHeader.CompanyId, ", EmployeeId=", Me.MPHeader.EmployeeId, ", APIUserName=", Me.MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.AddCustomer, _logMessage, _logDetailsMessage, ResponseType.Success, AuditAccount)
                Catch ex As Exception

                End Try
            Else
                Try
                    ' The failure reason comes from the ResponseMessage that the creation call
                    ' returned.
                    Dim _logMessage As String = String.Concat("CreateCustomer: Error in customer creation via API. Parameters: Reason=", RESP.ResponseMessage)
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.AddCustomer, _logMessage, _logMessage, ResponseType.Failed, AuditAccount)
                Catch ex As Exception

                End Try
            End If
        Else
            Try
                Dim _logMessage As String = String.Concat("CreateCustomer: Error in customer creation via API. Parameters: Reason=", ResponseCodes.APIAuthenticate.ToString(), " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                Dim _logDetailsMessage As String = String.Concat("CreateCustomer: Error in customer creation via API. Parameters: Reason=", ResponseCodes.APIAuthenticate.ToString(), " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Clients, EventItem.AddCustomer, _logMessage, _logDetailsMessage, ResponseType.Failed, AuditAccount)
            Catch ex As Exception

            End Try
            ' An authentication failure builds its own APIAuthenticate response, since no creation
            ' was attempted.
            RESP = New ResponseArguments("Create Customer Event", ResponseCodes.APIAuthenticate, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If

        ' On the success and creation-failure paths, RESP is the object returned by
        ' C.CreateCustomer.
        Return RESP
    End Function

End Class
