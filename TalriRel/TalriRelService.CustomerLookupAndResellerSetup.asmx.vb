' Exposes SOAP web methods on the partial TalriRelService class that read customer records, check
' customer or reseller credentials, and create or update reseller customers. Each method first
' requires the MPHeader SOAP header to be present and Validate() to pass, then hands the real work
' to Customer, ResellerCustomer or Clients. Each outcome is written to the audit log through
' SystemSettings.InsertAuditLog, usually with a short Desc and a CDesc that adds the header's
' company, employee and API user. Every audit call sits in an empty Try/Catch, so a logging
' failure never changes what the caller receives. Reseller creation and update run only when the
' header's CompanyId is 1. The two lookup methods throw AuthenticationException on a rejected
' header, while the others return a ResponseArguments with status False.
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web
Imports System.Web.Security
Imports System.Web.Script.Serialization
Imports System.Math
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Security.Cryptography
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.RemoteServer
Imports GoogleAuth = Google.Authenticator
Imports Microsoft.Ajax.Utilities
Imports RendaVik.TalriRel.DBCore.Clients
Imports System.Web.Optimization


Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the customers of the caller's company, chosen by MPHeader.CompanyId passed as a
    ''' string. The SoapHeader attribute binds the incoming header to MPHeader before the body runs,
    ''' and EnableSession makes session state available to the call.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get all customers of current company")>
    <System.Web.Services.Protocols.SoapHeader("MPHeader")>
    Public Function GetAllCustomers() As Customer()
        ' AndAlso short-circuits, so Validate() is never called when no header was sent, and a
        ' missing header takes the same credential-failure branch as a header that fails
        ' validation.
        If MPHeader IsNot Nothing AndAlso Validate() = True Then
            ' The list comes back from Customer.GetAllCustomers and is only converted to an array
            ' at the return, to match the declared Customer() result.
            Dim custList = Customer.GetAllCustomers(MPHeader.CompanyId.ToString())
            'audit log
            Try
                Dim Desc As String = "GetAllCustomers: All customers of current company fetched successfully."
                ' CDesc repeats Desc and appends the company, employee and API user taken from the
                ' header, which is safe to read here because the header check has already passed.
                Dim CDesc As String = "GetAllCustomers: All customers of current company fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' An exception from the audit insert is swallowed by the empty Catch, so the
                ' customer list is still returned even if logging fails.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.GetAllCustomers, Desc, CDesc, Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return custList.ToArray()
        Else
            'audit log
            Try
                ' No header fields are read on this path because MPHeader may be Nothing, so Desc
                ' and CDesc carry the same text.
                Dim Desc As String = "GetAllCustomers: Error in getting all customers of current company. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim CDesc As String = "GetAllCustomers: Error in getting all customers of current company. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.GetAllCustomers, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' A rejected request raises a SOAP fault whose message begins with the
            ' InvalidAPICredentials code name, rather than returning an empty array.
            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAPICredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    <WebMethod(EnableSession:=True, Description:="Web Method to get customer by its Credentials")>
    <System.Web.Services.Protocols.SoapHeader("MPHeader")>
    Public Function GetCustomerByCredentials(ByVal Login As String, ByVal Password As String) As Customer
        ' Login goes through Utility.Sanitize and Password through Utility.SanitizeHtml before the
        ' header check, so the sanitized values are the ones looked up and written to the audit
        ' log.
        Login = Utility.Sanitize(Login)
        Password = Utility.SanitizeHtml(Password)
        If MPHeader IsNot Nothing AndAlso Validate() = True Then
            ' The lookup is scoped to MPHeader.CompanyId, so a login and password pair is resolved
            ' only within the caller's company. Whatever Customer.GetCustomerByCredentials returns
            ' is passed straight back, with no check for a missing match here.
            Dim cust = Customer.GetCustomerByCredentials(Login, Password, MPHeader.CompanyId)
            'audit log
            Try
                ' Only Login is placed in the audit text; the password never appears in Desc or
                ' CDesc.
                Dim Desc As String = "GetCustomerByCredentials: Customer fetched successfully. Parameters: Login=" & Login
                Dim CDesc As String = "GetCustomerByCredentials: Customer fetched successfully. Parameters: Login=" & Login & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.GetAllCustomers, Desc, CDesc, Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return cust
        Else
            'audit log
            Try
                Dim Desc As String = "GetCustomerByCredentials: Error in getting customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim CDesc As String = "GetCustomerByCredentials: Error in getting customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.GetAllCustomers, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' As in GetAllCustomers, a rejected header produces an AuthenticationException fault
            ' instead of a Customer result.
            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAPICredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    <WebMethod(EnableSession:=True, Description:="Web Method to Only Authenticate customer or reseller using its credentials")>
    <System.Web.Services.Protocols.SoapHeader("MPHeader")>
    Public Function AuthenticateCustomer(ByVal Login As String, ByVal Password As String, ByVal IsReseller As Boolean) As ResponseArguments
        ' The inputs are sanitized the same way as in GetCustomerByCredentials, with SanitizeHtml
        ' used for the password.
        Login = Utility.Sanitize(Login)
        Password = Utility.SanitizeHtml(Password)
        Dim status As Boolean = False
        If MPHeader IsNot Nothing AndAlso Validate() = True Then
            ' Unlike the credential lookup, no company id is passed. IsReseller is forwarded so
            ' Customer.AuthenticateCustomer can decide which kind of account to check. Its
            ' ResponseArguments is returned unchanged.
            Dim CResponseObject = Customer.AuthenticateCustomer(Login, Password, IsReseller)
            'audit log
            Try
                Dim Desc As String = "AuthenticateCustomer: Customer authenticated successfully. Parameters: Login=" & Login & ", IsReseller=" & IsReseller.ToString()
                Dim CDesc As String = "AuthenticateCustomer: Customer authenticated successfully. Parameters: Login=" & Login & ", IsReseller=" & IsReseller.ToString() & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' The entry is filed under the ClientSupport event group with the
                ' AuthenticateCustomer event item, not under the Customer group used by the other
                ' methods.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.ClientSupport, Constants.EventItem.AuthenticateCustomer, Desc, CDesc, Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return CResponseObject
        Else
            'audit log
            Try
                Dim Desc As String = "AuthenticateCustomer: Error in authenticating customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim CDesc As String = "AuthenticateCustomer: Error in authenticating customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.ClientSupport, Constants.EventItem.AuthenticateCustomer, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' This method reports a failed header check as a ResponseArguments with status False,
            ' so callers must inspect ResponseStatus rather than catch a SOAP fault.
            Return New ResponseArguments("Request Token Authentication", Constants.ResponseCodes.InvalidAPICredentials, "Request Authentication Failed, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''' <summary>
    ''' Creates a reseller customer for the provider account. The CompanyId must be 1, an optional
    ''' limit held in Session("BCL") is checked against NClients(), and the work is then handed to
    ''' RC.CreateReseller. Every branch ends in a ResponseArguments.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public web method to create Reseller Customer in TalriRel")>
    <System.Web.Services.Protocols.SoapHeader("MPHeader")>
    Public Function CreateReseller(ByVal RC As ResellerCustomer) As ResponseArguments
        ' RA starts as Nothing. Every branch except the early limit return assigns it before the
        ' single Return at the end.
        Dim RA As ResponseArguments = Nothing
        If (MPHeader IsNot Nothing AndAlso Validate()) Then
            ' Only company 1 may create resellers. Any other company gets GeneralFailure, and
            ' RC.CreateReseller is never called.
            If (MPHeader.CompanyId = 1) Then
                ' CInt turns a missing session value into 0, and a value of 0 skips the limit test
                ' entirely. Otherwise creation is refused unless BCL minus NClients() is positive:
                ' with BCL=10 and NClients()=10 the difference is 0 and the request is refused,
                ' while NClients()=9 gives 1 and creation proceeds.
                If CInt(Session("BCL")) <> 0 AndAlso Not (CInt(Session("BCL")) - NClients() > 0) Then
                    'audit log
                    Try
                        ' The reason text comes from the CALError string in My.Resources.Content,
                        ' the same text returned to the caller below.
                        Dim Desc As String = "CreateReseller: Error in reseller customer creation. Parameters: Reason=" & Constants.ResponseCodes.CALError.ToString() & " " & My.Resources.Content.CALError
                        Dim CDesc As String = "CreateReseller: Error in reseller customer creation. Parameters: Reason=" & Constants.ResponseCodes.CALError.ToString() & " " & My.Resources.Content.CALError & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.None, Desc, CDesc, Constants.ResponseType.Success, AuditAccount)
                    Catch ex As Exception

                    End Try
                    ' Returning here skips RC.CreateReseller, so no record is created when the
                    ' limit is reached.
                    Return New ResponseArguments("Create Reseller Customer Event", Constants.ResponseCodes.CALError, My.Resources.Content.CALError, False)
                End If
                ' RC.CreateReseller receives the caller's company id, and its ResponseArguments
                ' becomes this method's result. On success, AssociatedKey carries the new customer
                ' id that is written into the audit text.
                RA = RC.CreateReseller(MPHeader.CompanyId)
                'audit log
                If RA.ResponseStatus Then
                    Try
                        Dim Desc As String = "CreateReseller: Reseller customer created successfully. Parameters: CustomerId=" & RA.AssociatedKey
                        Dim CDesc As String = "CreateReseller: Reseller customer created successfully. Parameters: CustomerId=" & RA.AssociatedKey & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.None, Desc, CDesc, Constants.ResponseType.Success, AuditAccount)
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        'audit log
                        Dim Desc As String = String.Concat("CreateReseller: Validation failed. Reason: ", RA.ResponseMessage)
                        ' On a validation failure the audit entry uses RA.ResponseMessage as the
                        ' reason, and CDesc is just a copy of Desc with no header details
                        ' appended.
                        Dim CDesc As String = Desc
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.None, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
                    Catch ex As Exception

                    End Try
                End If
            Else
                'audit log
                Try
                    Dim Desc As String = "CreateReseller: Error in reseller customer creation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " CreateReseller functionality is not supported for reseller account, only provider can create reseller(s)."
                    Dim CDesc As String = "CreateReseller: Error in reseller customer creation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " CreateReseller functionality is not supported for reseller account, only provider can create reseller(s)" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.None, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
                Catch ex As Exception

                End Try
                ' A non-provider company gets this GeneralFailure response, and ResellerCustomer
                ' is not touched.
                RA = New ResponseArguments("Create Reseller Customer Event", Constants.ResponseCodes.GeneralFailure, "CreateReseller functionality is not supported for reseller account, only provider can create reseller(s).", False)
            End If
        Else
            'audit log
            Try
                Dim Desc As String = "CreateReseller: Error in creating reseller customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim CDesc As String = "CreateReseller: Error in creating reseller customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.None, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' A failed header check returns InvalidAPICredentials with status False instead of
            ' throwing.
            RA = New ResponseArguments("Create Reseller Customer Event", Constants.ResponseCodes.InvalidAPICredentials, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
        Return RA
    End Function

    ''' <summary>
    ''' Updates an existing reseller customer. It settles the target CustomerId from the parameter,
    ''' or else from RC.WHMCS_UserId through Clients. It then confirms the id belongs to the
    ''' caller's company through ValidateCustomerCompany and requires a positive RC.ResellerId
    ''' before calling RC.UpdateReseller.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public web method to update Reseller Customer in TalriRel")>
    <System.Web.Services.Protocols.SoapHeader("MPHeader")>
    Public Function UpdateReseller(ByVal RC As ResellerCustomer, ByVal CustomerId As String) As ResponseArguments
        ' RC is replaced by the result of Utility.SanitizeObj before any of its fields are read.
        RC = Utility.SanitizeObj(RC)
        ' The outer Try turns any exception not handled further in, such as one from
        ' RC.UpdateReseller or ValidateCustomerCompany, into an Exception-coded response instead
        ' of a SOAP fault.
        Try
            Dim RA As ResponseArguments = Nothing
            If (MPHeader IsNot Nothing AndAlso Validate()) Then
                If (MPHeader.CompanyId = 1) Then
                    ' Desc is used as the event name of the early-return responses below; the
                    ' audit entries build their own Desc1 text.
                    Dim Desc As String = "update reseller customer"
                    ' A null or empty CustomerId becomes "0", so it passes the numeric check and
                    ' then drops into the lookup by RC.WHMCS_UserId. For example, "" becomes "0",
                    ' is numeric, and "0" < 1 holds.
                    CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
                    ' Non-numeric text such as "abc" is rejected with PayLoad before any database
                    ' call is made.
                    If (Not CustomerId.IsNumeric) Then
                        'audit log
                        Try
                            'audit log
                            Dim Desc1 As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.PayLoad.ToString() & " Incorrect customerid was provided."
                            Dim CDesc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.PayLoad.ToString() & " Incorrect customerid was provided" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc1, CDesc, Constants.ResponseType.Error, AuditAccount)
                        Catch ex As Exception

                        End Try
                        Return New ResponseArguments(Desc, Constants.ResponseCodes.PayLoad, "Incorrect customerid was provided", False)
                    End If
                    ' CustomerId is still a string, so comparing it with 1 relies on Visual Basic
                    ' converting it to a number. The numeric check above ensures that conversion
                    ' succeeds.
                    If (CustomerId.IsNull OrElse CustomerId < 1 OrElse String.IsNullOrEmpty(CustomerId)) Then
                        ' The fallback runs only when RC.WHMCS_UserId is set and positive. With
                        ' neither a usable CustomerId nor a user id, the request ends with
                        ' MissingParam.
                        If (Not RC.WHMCS_UserId.IsNull AndAlso RC.WHMCS_UserId > 0) Then
                            Dim reader As SqlDataReader = Nothing
                            Try
                                Dim userid = RC.WHMCS_UserId
                                ' The lookup is limited to the caller's company. The first row
                                ' read supplies both the customer id and the owner id.
                                reader = Clients.GetCustomerByWHMCSUserId(userid, MPHeader.CompanyId)
                                ' If no row comes back, reading a column from the reader throws.
                                ' The Catch below turns that, and any other failure here, into a
                                ' "CustomerId is missing" response.
                                reader.Read()
                                CustomerId = reader("CustomerId")
                                ' RC.ResellerId is set from OwnerId, so a positive owner makes the
                                ' check further down proceed to the update.
                                RC.ResellerId = reader("OwnerId")
                                reader.Close()
                            Catch excep As Exception
                                'audit log
                                Try
                                    'audit log
                                    Dim Desc1 As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParam.ToString() & " CustomerId is missing."
                                    Dim CDesc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParam.ToString() & " CustomerId is missing" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc1, CDesc, Constants.ResponseType.Error, AuditAccount)
                                Catch ex As Exception

                                End Try
                                ' This Return inside Catch still runs the Finally block, so the
                                ' reader is closed on this path too.
                                Return New ResponseArguments(Desc, Constants.ResponseCodes.MissingParam, "CustomerId is missing", False)
                            Finally
                                ' The reader is closed only if it was opened and is still open,
                                ' covering exits from both the Try and the Catch.
                                If (reader IsNot Nothing AndAlso Not reader.IsClosed) Then reader.Close()
                                reader = Nothing
                            End Try
                        Else
                            'audit log
                            Try
                                'audit log
                                Dim Desc1 As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParam.ToString() & " CustomerId is required for updating existing customer record."
                                Dim CDesc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParam.ToString() & " CustomerId is required for updating existing customer record" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc1, CDesc, Constants.ResponseType.Error, AuditAccount)
                            Catch ex As Exception

                            End Try
                            ' Without a CustomerId or a positive RC.WHMCS_UserId there is nothing
                            ' to identify the record, so the request stops here with MissingParam.
                            Return New ResponseArguments(Desc, Constants.ResponseCodes.MissingParam, "CustomerId is required for updating existing customer record", False)
                        End If
                    Else
                        ' When an explicit id was given, RC.ResellerId becomes a flag: 1 if
                        ' Customer.IsResellerCustomer returns true for this id and the incoming
                        ' ResellerId, otherwise 0. Any value the caller sent is overwritten.
                        RC.ResellerId = If(Customer.IsResellerCustomer(CustomerId, RC.ResellerId), 1, 0)
                    End If
                    ' The ownership check runs for both ways of finding the id. A failing response
                    ' is returned as is, with no audit entry written here.
                    RA = ValidateCustomerCompany(CustomerId)
                    If (Not RA.ResponseStatus) Then
                        Return RA
                    End If
                    ' Only a positive ResellerId, either from OwnerId or from the flag set above,
                    ' leads to an update. Zero means the account is treated as an ordinary
                    ' customer.
                    If (RC.ResellerId > 0) Then
                        RA = RC.UpdateReseller(MPHeader.CompanyId, CustomerId)
                        'audit log
                        Try
                            ' One audit entry covers both outcomes. The message text and the
                            ' response type both follow RA.ResponseStatus, and the failure text
                            ' includes RA.ResponseMessage.
                            Dim Desc1 As String = "UpdateReseller: " & If(RA.ResponseStatus, "Reseller customer updated successfully.", "Error in reseller customer updation. Reason: " & RA.ResponseMessage) & " Parameters: CustomerId=" & CustomerId
                            Dim CDesc As String = Desc1 & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc1, CDesc, If(RA.ResponseStatus, Constants.ResponseType.Success, Constants.ResponseType.Error), AuditAccount)
                        Catch ex As Exception

                        End Try
                    Else
                        'audit log
                        Try
                            'audit log
                            Dim Desc1 As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " Customer is not a reseller account, please use 'UpdateCustomer' function to update the customer account."
                            Dim CDesc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " Customer is not a reseller account, please use 'UpdateCustomer' function to update the customer account" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc1, CDesc, Constants.ResponseType.Error, AuditAccount)
                        Catch ex As Exception

                        End Try
                        ' Accounts that are not resellers are sent back with GeneralFailure and
                        ' pointed to UpdateCustomer. No update call is made.
                        RA = New ResponseArguments("Update Reseller Customer Event", Constants.ResponseCodes.GeneralFailure, "Customer is not a reseller account, please use 'UpdateCustomer' function to update the customer account", False)
                    End If
                Else
                    'audit log
                    Try
                        Dim Desc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " UpdateReseller functionality is not supported for reseller account, only provider can update reseller(s)."
                        Dim CDesc As String = "UpdateReseller: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.GeneralFailure.ToString() & " UpdateReseller functionality is not supported for reseller account, only provider can update reseller(s)." & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
                    Catch ex As Exception

                    End Try
                    ' Companies other than 1 cannot update resellers, matching the rule in
                    ' CreateReseller.
                    RA = New ResponseArguments("Update Reseller Customer Event", Constants.ResponseCodes.GeneralFailure, "UpdateReseller functionality is not supported for reseller account, only provider can update reseller(s).", False)
                End If
            Else
                'audit log
                Try
                    Dim Desc As String = "UpdateReseller: Error in updating reseller customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim CDesc As String = "UpdateReseller: Error in updating reseller customer. Parameters: Reason=" & Constants.ResponseCodes.InvalidAPICredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.UpdateCustomer, Desc, CDesc, Constants.ResponseType.Error, AuditAccount)
                Catch ex As Exception

                End Try
                ' A failed header check returns InvalidAPICredentials with status False, like
                ' CreateReseller.
                RA = New ResponseArguments("Update Reseller Customer", Constants.ResponseCodes.InvalidAPICredentials, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            End If
            Return RA
        Catch ex As Exception
            ' Any exception that escapes the inner branches is returned with the Exception code
            ' and its message, so the caller always gets a ResponseArguments.
            Return New ResponseArguments("Update Reseller", Constants.ResponseCodes.Exception, "Error in updating reseller. Details: " & ex.Message, False)
        End Try
    End Function


End Class
