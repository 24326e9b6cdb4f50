' Two SOAP web methods on the partial TalriRelService class change an existing customer record:
' UpdateCustomer saves the full profile, and UpdateCustomerTimeZone saves only the time zone. Both
' sanitize their input, require the MPHeader SOAP header to be present and Validate() to pass, and
' then call ValidateCustomerCompany with the customer id before touching data. UpdateCustomer can
' also resolve the id from a billing-system client id carried in C. It then sends reseller records
' either to ResellerCustomer.UpdateReseller or to a refusal, and plain customers to
' C.UpdateCustomer. Outcomes are audited through SystemSettings.InsertAuditLog inside empty Catch
' blocks, so a logging failure never changes the reply.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Web
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Linq
Imports System.Web.Script.Services
Imports Google.Authenticator
Imports RendaVik.TalriRel.Utility.Extensions
Imports Newtonsoft.Json
Imports FIDO2.Models
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DataModels

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService


#Region "Update Customer"
    ''' <summary>
    ''' Returns a ResponseArguments in every case rather than throwing. Early Returns cover bad or
    ''' missing ids, Response carries the branch results, and the outer Catch turns any other
    ''' exception into a GeneralException reply. The SoapHeader attribute binds the incoming header
    ''' to the MPHeader member, which the authentication check and every logger message read.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public web method to update Customer in TalriRel")>
    <SoapHeader("MPHeader")>
    Public Function UpdateCustomer(ByVal C As Customer, ByVal CustomerId As String) As ResponseArguments
        ' C is replaced with whatever SanitizeObj returns before authentication, so every later
        ' read of C uses the sanitized object, including the reseller field mapping and
        ' C.UpdateCustomer.
        C = Utility.SanitizeObj(C)
        Try
            Dim Response As ResponseArguments = Nothing

            ' Both conditions must hold. A missing header short-circuits before Validate() runs
            ' and leads to the AuthenticationFailed reply near the end of the method.
            If MPHeader IsNot Nothing = True AndAlso Validate() = True Then
                Dim NoOperation As String = "update customer"
                ' An empty or null id becomes "0". That value passes IsNumeric below and then
                ' takes the lookup-by-client-id path, so omitting CustomerId is allowed when C
                ' carries a client id.
                CustomerId = IIf(String.IsNullOrEmpty(CustomerId) = True, "0", CustomerId)

                ' Example: "abc" is rejected here with InvalidInput, "" (now "0") goes to the
                ' client-id lookup, and "12" skips the lookup and goes straight to the company
                ' check.
                If IsNumeric(CustomerId) = False Then
                    Try
                        ' Two texts are built for every audit call in this file. The audit text
                        ' carries only the reason and id, while the logger text adds the caller's
                        ' CompanyId, EmployeeId and APIUserName from MPHeader.
                        Dim eMessageAudit = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.InvalidInput.ToString() & " Incorrect customerid was provided" &
                       ", CustomerId=" & CustomerId
                        Dim eMessageLogger = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.InvalidInput.ToString() & " Incorrect customerid was provided" &
                           ", CustomerId=" & CustomerId &
                           ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                        ' Each InsertAuditLog call sits in its own Try with an empty Catch, so a
                        ' failed log write never stops the method or changes the reply it sends.
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                    Catch ex As Exception

                    End Try

                    Return New ResponseArguments(NoOperation, Constants.ResponseCodes.InvalidInput, "Incorrect customerid was provided", False)
                Else
                    ' Stays Nothing unless the client-id lookup finds a reseller record. The
                    ' branch chosen after the company check depends on whether it was filled.
                    Dim ResellerCustomer As ResellerCustomer = Nothing
                    ' An id of zero or less, including the "0" substituted for an empty id, means
                    ' no TalriRel id was given. The record is then found through the
                    ' billing-system client id carried in C.WHMCS_UserId, and only that path can
                    ' build a ResellerCustomer.
                    If IsNull(CustomerId) = True OrElse CustomerId < 1 OrElse String.IsNullOrEmpty(CustomerId) = True Then
                        'WHMCS_UserId in data-model of customer class is used to pass the WHMCS_ClientId otherwise the request is invalid
                        If IsNull(C.WHMCS_UserId) = False AndAlso C.WHMCS_UserId > 0 Then
                            ' Declared outside the Try so the Finally block can close the reader
                            ' even when Read or the column access throws.
                            Dim RDR As SqlDataReader = Nothing
                            Try
                                Dim WHMCS_UserId As Integer = 0

                                ' The caller's CompanyId is passed along with the client id, and
                                ' whatever id the lookup yields is still checked by
                                ' ValidateCustomerCompany afterwards.
                                RDR = Clients.GetCustomerByWHMCSUserId(C.WHMCS_UserId.ToString(), MPHeader.CompanyId)

                                ' Only the first row is used. If no row comes back, reading the
                                ' CustomerId column throws, and the Catch below turns that into
                                ' the MissingParameter "CustomerId is missing" reply.
                                RDR.Read()
                                ' CustomerId is replaced with the TalriRel id found by the
                                ' lookup. The company check and the update below both use this
                                ' resolved id.
                                CustomerId = RDR("CustomerId")
                                ' Closed as soon as the id is read. The Finally block closes only
                                ' a reader that is still open, so the two closes never clash.
                                RDR.Close()

                                ' ResellerCustomer is built only when the resolved record is a
                                ' reseller. For any other record it stays Nothing, and the plain
                                ' update path runs after the company check.
                                If Customer.IsResellerCustomer(CustomerId, WHMCS_UserId) = True Then
                                    ResellerCustomer = New ResellerCustomer
                                    ResellerCustomer.ResellerId = WHMCS_UserId

                                    ResellerCustomer.FirstName = C.FirstName
                                    ResellerCustomer.LastName = C.LastName
                                    ResellerCustomer.CompanyName = C.CompanyName
                                    ResellerCustomer.Address1 = C.Address1
                                    ResellerCustomer.Address2 = C.Address2
                                    ResellerCustomer.State = C.State
                                    ResellerCustomer.Zip = C.Zip
                                    ResellerCustomer.City = C.City
                                    ResellerCustomer.Country = C.Country
                                    ResellerCustomer.LocaleId = C.LocaleId
                                    ResellerCustomer.Phone = C.Phone
                                    ResellerCustomer.Mobile = C.Mobile
                                    ResellerCustomer.Fax = C.Fax
                                    ResellerCustomer.PrimaryEmail = C.PrimaryEmail
                                    ResellerCustomer.SecondaryEmail = C.SecondaryEmail
                                    ResellerCustomer.PassportLogin = C.PassportLogin
                                    ResellerCustomer.PassportPassword = C.PassportPassword
                                    ResellerCustomer.IsStillCustomer = C.IsStillCustomer
                                    ResellerCustomer.IsPendingForSetup = C.IsPendingForSetup
                                    ResellerCustomer.IsSuspend = C.IsSuspend
                                    ResellerCustomer.SuspendReason = C.SuspendReason
                                    ResellerCustomer.Province = C.Province
                                    ResellerCustomer.PhoneCountryCode = C.PhoneCountryCode
                                    ResellerCustomer.IsFraud = C.IsFraud
                                    ResellerCustomer.DateCreated = C.DateCreated
                                    ResellerCustomer.BillingDay = C.BillingDay
                                    ResellerCustomer.ResellerId = C.ResellerId
                                    ResellerCustomer.CustomerNumber = C.CustomerNumber
                                    ResellerCustomer.IsTaxable = C.IsTaxable

                                    'Reseller specific information
                                    ResellerCustomer.CompanyAddress1 = C.Address1
                                    ' The company address fields here and around this line copy
                                    ' C's personal address, city, country and fax, so after this
                                    ' update the personal and company sets hold the same values.
                                    ResellerCustomer.CompanyAddress2 = C.Address2
                                    ResellerCustomer.CompanyCity = C.City
                                    ResellerCustomer.CompanyCountry = C.Country

                                    ResellerCustomer.CompanyFax = C.Fax
                                    ' The caller's CompanyName was copied above, and when it is
                                    ' empty the full name is used instead. Example: CompanyName ""
                                    ' with FirstName "A" and LastName "B" gives "A B", while a
                                    ' non-empty CompanyName is kept.
                                    ResellerCustomer.CompanyName = IIf(String.IsNullOrEmpty(ResellerCustomer.CompanyName) = True, C.FirstName & " " & C.LastName, ResellerCustomer.CompanyName)

                                    ResellerCustomer.CompanyPhone = C.Phone
                                    ResellerCustomer.CompanyProvince = C.Province
                                    ResellerCustomer.CompanyState = C.State
                                    ResellerCustomer.CompanyZipCode = C.Zip

                                    ' The billing, sales and support contacts all take
                                    ' C.PassportLogin as their email and C.Phone as their phone,
                                    ' so the three contact sets always hold the same values.
                                    ResellerCustomer.BillingEmail = C.PassportLogin
                                    ResellerCustomer.BillingPhone = C.Phone
                                    ' Each signature is the localized department name from
                                    ' Resources.Content wrapped in "--" on both sides. It is
                                    ' rebuilt on every update rather than taken from C.
                                    ResellerCustomer.BillingSignature = "--" & Resources.Content.BillingDepartment & "--"

                                    ResellerCustomer.SalesEmail = C.PassportLogin
                                    ResellerCustomer.SalesPhone = C.Phone
                                    ResellerCustomer.SalesSignature = "--" & Resources.Content.SalesDepartment & "--"


                                    ResellerCustomer.SupportEmail = C.PassportLogin
                                    ResellerCustomer.SupportPhone = C.Phone
                                    ResellerCustomer.SupportSignature = "--" & Resources.Content.SupportDepartment & "--"
                                End If
                            Catch ex As Exception
                                ' Any exception raised by the lookup or the mapping above is
                                ' reported this way, with MissingParameter as the code. The audit
                                ' text records no client id.
                                Try
                                    Dim eMessageAudit = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParameter.ToString() & " CustomerId is missing"
                                    Dim eMessageLogger = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParameter.ToString() & " CustomerId is missing" &
                                         ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                                Catch ex1 As Exception

                                End Try
                                ' The Finally block still runs before this Return completes, so
                                ' the reader is closed on this path too.
                                Return New ResponseArguments(NoOperation, Constants.ResponseCodes.MissingParameter, "CustomerId is missing", False)
                            Finally
                                If RDR IsNot Nothing AndAlso RDR.IsClosed = False Then RDR.Close()
                                RDR = Nothing
                            End Try
                        Else
                            Try
                                ' Reached when the id is zero or less and C carries no positive
                                ' client id, leaving nothing to identify the record by.
                                Dim eMessageAudit = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParameter.ToString() & " CustomerId is required for updating existing customer record"
                                Dim eMessageLogger = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.MissingParameter.ToString() & " CustomerId is required for updating existing customer record" &
                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                            Catch ex As Exception

                            End Try

                            Return New ResponseArguments(NoOperation, Constants.ResponseCodes.MissingParameter, "CustomerId is required for updating existing customer record", False)
                        End If
                    End If

                    ' Runs both for a supplied id and for one resolved by the lookup. Its reply is
                    ' kept in Response and then replaced by whichever branch below runs.
                    Response = ValidateCustomerCompany(CustomerId)

                    ' A failed company check is returned as is, with no audit entry written by
                    ' this method.
                    If Response.ResponseStatus = False Then
                        'Customer not found and is associated with another company or not exist in the provider database
                        Return Response
                    End If

                    ' Checked again with the final id. A reseller with ResellerCustomer built goes
                    ' to the provider-only UpdateReseller, a reseller named by a direct id is
                    ' refused in both sub-branches, and any other record goes to C.UpdateCustomer.
                    Dim IsResellerCustomer As Boolean = Customer.IsResellerCustomer(CustomerId)
                    If IsResellerCustomer = True AndAlso ResellerCustomer IsNot Nothing Then
                        ' CompanyId 1 is the only caller allowed to change a reseller record, and
                        ' the messages call it the provider. Every other company gets
                        ' OperationNotAllowed.
                        If MPHeader.CompanyId = 1 Then
                            ' Only a successful reseller update is audited. A failed reply from
                            ' UpdateReseller goes back to the caller unchanged, without a log
                            ' entry.
                            Response = ResellerCustomer.UpdateReseller(MPHeader.CompanyId, CustomerId)
                            If Response.ResponseStatus = True Then
                            Try
                                Dim eMessageAudit = "UpdateCustomer: Reseller customer updated successfully. Parameters: CustomerId=" & CustomerId
                                Dim eMessageLogger = "UpdateCustomer: Reseller customer updated successfully. Parameters: CustomerId=" & CustomerId &
                                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Success, AuditAccount)

                            Catch ex As Exception

                            End Try
                            End If
                        Else

                            Try
                                Dim eMessageAudit = "Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " only provider can edit a reseller record"
                                Dim eMessageLogger = "Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " only provider can edit a reseller record" &
                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                            Catch ex As Exception

                            End Try

                            Response = New ResponseArguments(NoOperation, Constants.ResponseCodes.OperationNotAllowed, "Only provider can edit a reseller record", False)
                        End If

                    ElseIf IsResellerCustomer = True Then
                        ' The reseller was named by a TalriRel id, so no ResellerCustomer was
                        ' built. Even the provider is refused here and pointed to the
                        ' UpdateReseller method instead.
                        If MPHeader.CompanyId = 1 Then
                            Try
                                Dim eMessageAudit = "UpdateCustomer: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " Please use 'UpdateReseller' functionality of TalriRel API to update reseller"
                                Dim eMessageLogger = "UpdateCustomer: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " Please use 'UpdateReseller' functionality of TalriRel API to update reseller" &
                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                            Catch ex As Exception

                            End Try
                            Response = New ResponseArguments(NoOperation, Constants.ResponseCodes.OperationNotAllowed, "Please use 'UpdateReseller' functionality of TalriRel API to update reseller", False)
                        Else

                            Try
                                Dim eMessageAudit = "UpdateCustomer: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " Only provider can edit a reseller record"
                                Dim eMessageLogger = "UpdateCustomer: Error in reseller customer updation. Parameters: Reason=" & Constants.ResponseCodes.OperationNotAllowed.ToString() & " Only provider can edit a reseller record" &
                                   ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                            Catch ex As Exception

                            End Try

                            Response = New ResponseArguments(NoOperation, Constants.ResponseCodes.OperationNotAllowed, "Only provider can edit a reseller record", False)
                        End If
                    Else
                        ' Plain customers are saved by C itself, under the caller's CompanyId and
                        ' the id that passed the company check.
                        Response = C.UpdateCustomer(MPHeader.CompanyId, CustomerId)

                        If Response.ResponseStatus = True Then
                            Try
                                Dim eMessageAudit = "UpdateCustomer: Customer updated successfully. Parameters: CustomerId=" & CustomerId
                                Dim eMessageLogger = "UpdateCustomer: Customer updated successfully. Parameters: CustomerId=" & CustomerId &
                                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Success, AuditAccount)

                            Catch ex As Exception

                            End Try
                        Else
                            ' Failures are audited too, with the ResponseMessage from
                            ' UpdateCustomer embedded in both texts, and that same reply is
                            ' returned to the caller.
                            Try
                                Dim eMessageAudit = "UpdateCustomer: Error in updating customer. Details: " & Response.ResponseMessage & ". Parameters: CustomerId=" & CustomerId
                                Dim eMessageLogger = "UpdateCustomer: Error in updating customer. Details: " & Response.ResponseMessage & ". Parameters: CustomerId=" & CustomerId &
                                   ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                            Catch ex As Exception

                            End Try
                        End If
                    End If

                End If
            Else
                ' Neither text reads MPHeader, which may be Nothing on this path.
                Try
                    Dim eMessageAudit = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationFailed.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                    Dim eMessageLogger = "UpdateCustomer: Error in customer updation. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationFailed.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."

                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.Customer, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                Catch ex As Exception

                End Try

                ' The operation name is a literal because NoOperation is declared only inside the
                ' validated branch.
                Response = New ResponseArguments("Update Customer", Constants.ResponseCodes.AuthenticationFailed, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            End If

            ' Every branch that does not return early ends here, with Response set by the company
            ' check or by the update branch that ran.
            Return Response
        Catch ex As Exception
            ' If ValidateCustomerCompany, C.UpdateCustomer or another inner call throws and
            ' nothing inside catches it, the exception becomes a GeneralException reply carrying
            ' ex.Message. Callers therefore still get a ResponseArguments.
            Dim Response As ResponseArguments = New ResponseArguments("Update Customer", Constants.ResponseCodes.GeneralException, "Error in updating customer. Details: " & ex.Message, False)
            Return Response
        End Try
    End Function
#End Region

#Region "Update Customer Timezone"
    ''' <summary>
    ''' Uses the same authentication and company checks as UpdateCustomer but differs in two ways:
    ''' it has no outer Try, and an authentication failure throws AuthenticationException instead of
    ''' returning a reply.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to update customer time zone")>
    <SoapHeader("MPHeader")>
    Public Function UpdateCustomerTimeZone(ByVal CustomerId As Integer, ByVal TimeZone As String) As ResponseArguments
        ' Only the time zone string is sanitized, and it is passed on to
        ' Clients.UpdateCustomerTimeZone without any format check in this method.
        TimeZone = Utility.Sanitize(TimeZone)
        Dim Response As ResponseArguments = Nothing

        If MPHeader IsNot Nothing = True AndAlso Validate() = True Then
            Dim NoOperation As String = "Update customer timezone"
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId) = True, "0", CustomerId)

            If IsNumeric(CustomerId) = False Then
                Try
                    Dim eMessageAudit = "UpdateCustomerTimeZone: Error in customer timezone update. Parameters: Reason=" & Constants.ResponseCodes.InvalidInput.ToString() & " Incorrect customerid was provided. CustomerId=" & CustomerId
                    Dim eMessageLogger = "UpdateCustomerTimeZone: Error in customer timezone update. Parameters: Reason=" & Constants.ResponseCodes.InvalidInput.ToString() & " Incorrect customerid was provided. CustomerId=" & CustomerId &
                      ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.CustomerTimeZone, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

                Catch ex As Exception

                End Try

                Return New ResponseArguments(NoOperation, Constants.ResponseCodes.InvalidInput, "Incorrect customerid was provided", False)
            Else
                ' The customer must pass ValidateCustomerCompany before the time zone is written,
                ' and a failed check is returned as is.
                Response = ValidateCustomerCompany(CustomerId)

                If Response.ResponseStatus = False Then
                    'Customer not found and is associated with another company or not exist in the provider database
                    Return Response
                Else
                    Try
                        ' An exception from the write is caught and turned into a GeneralException
                        ' reply with ex.Message, so data-layer failures return normally instead of
                        ' propagating.
                        Clients.UpdateCustomerTimeZone(CustomerId, TimeZone)
                        Response = New ResponseArguments(NoOperation, Constants.ResponseCodes.Success, "Time zone updated successfully", True)
                    Catch ex As Exception
                        Response = New ResponseArguments(NoOperation, Constants.ResponseCodes.GeneralException, ex.Message, False)
                    End Try

                    ' Only success is audited on this path. A failed write returns its reply
                    ' without a log entry.
                    If Response.ResponseStatus = True Then
                    Try
                        Dim eMessageAudit = "UpdateCustomerTimeZone: Customer timezone updated successfully. Parameters: CustomerId=" & CustomerId
                        Dim eMessageLogger = "UpdateCustomerTimeZone: Customer timezone updated successfully. Parameters: CustomerId=" & CustomerId &
                        ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.CustomerTimeZone, eMessageAudit, eMessageLogger, Constants.ResponseType.Success, AuditAccount)

                    Catch ex As Exception

                    End Try
                    End If

                    Return Response
                End If
            End If
        Else
            Try
                Dim eMessageAudit = "UpdateCustomerTimeZone: Error in customer timezone update. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationFailed.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim eMessageLogger = "UpdateCustomerTimeZone: Error in customer timezone update. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationFailed.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customers, Constants.EventItem.CustomerTimeZone, eMessageAudit, eMessageLogger, Constants.ResponseType.Error, AuditAccount)

            Catch ex As Exception

            End Try

            ' Thrown rather than returned, so the SOAP caller receives a fault instead of a
            ' ResponseArguments. The audit entry above is attempted first.
            Throw New AuthenticationException(Constants.ResponseCodes.AuthenticationFailed.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region
End Class
