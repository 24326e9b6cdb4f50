' Five SOAP web methods change one customer's state: its language, its payment group,
' cancellation, resumption and suspension. Each runs the same steps in order. First the request
' must carry MPHeader and pass Validate(), or an audit entry is written and an
' AuthenticationException is thrown. Next the CustomerId is checked as numeric and must pass
' ValidateCustomerCompany. Then the change is made, and an audit entry whose text and ResponseType
' follow the result's ResponseStatus is written before returning. Every audit write sits in its
' own Try with an empty Catch, so a logging failure never changes what the caller receives.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Xml.Serialization
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.O365.DataModels
Imports RendaVik.TalriRel.DataModels
Imports FIDO2.Models
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports RendaVik.TalriRel.Utility.TimeZones
Imports RendaVik.TalriRel.DBCore
Imports System.Security.Claims
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

#End Region

Partial Class TalriRelService
    Inherits WebService

    ''' <summary>
    ''' Public Web-Method to update customer language
    ''' </summary>
    ''' <param name="CustomerId">customerid to update language </param>
    ''' <param name="LanguageId">new language Id </param>
    ''' <returns>ReponseCode, ResponseMessage, ResponseStatus</returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True, [Description]:="Public Web-Method to update customer language")>
    <Protocols.SoapHeader("MPHeader")>
    Public Function UpdateCustomerLanguage(CustomerId As Integer, LanguageId As Integer) As ResponseArguments
        ' Starts as Nothing and is reused for both the company check result and the update result,
        ' so its ResponseStatus at the audit step reflects whichever ran last.
        Dim objResponseArguments As ResponseArguments = Nothing
        ' AndAlso short-circuits, so Validate() is never called when the SOAP header is missing;
        ' both failures fall through to the Else branch that throws.
        If Not MPHeader Is Nothing AndAlso Me.Validate() Then
            ' Passed as the title of every ResponseArguments this method builds, so the caller can
            ' tell which operation answered.
            Dim Title As String = "Update customer language"
            '--- check if provided customer is numeric
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
            ' By here an empty value has already been replaced with 0; a value that still fails
            ' the numeric test is logged and rejected.
            If Not CustomerId.IsNumeric Then
                Try
                    ' The detailed message adds CompanyId, EmployeeId and APIUserName from the
                    ' header, which is known to be present in this branch.
                    SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerTimeZone: Error in customer language update. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId,
                "UpdateCustomerTimeZone: Error in customer language update. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                ResponseType.Failure, Me.AuditAccount)
                Catch ex As Exception
                    'do nothing
                End Try
                ' The bad id is answered with a normal ResponseArguments carrying
                ' CustomerIdsNotValid and status False, not an exception, so the caller gets a
                ' regular response.
                Return New ResponseArguments(Title, ResponseCodes.CustomerIdsNotValid, "Incorrect customerid was provided", False)
            End If
            ' ValidateCustomerCompany returns a ResponseArguments; if its status is False that
            ' object goes back to the caller unchanged and no audit entry is written for it.
            objResponseArguments = Me.ValidateCustomerCompany(CustomerId)
            If Not objResponseArguments.ResponseStatus Then
                Return objResponseArguments
            End If

            ' Reading the old value and writing the new one share one Try, so a failure in either
            ' becomes a ChangeNotSaved result instead of a SOAP fault.
            Try
                '--- get Customer information
                Dim rdr As SqlDataReader = Nothing
                ' The customer row is fetched first because its current LocaleId is handed to the
                ' update call together with the new language id.
                rdr = TalriRel.DBCore.Clients.GetCustomerByCustomerId(CustomerId)
                ' The return value of Read() is not checked; if no row came back, the column
                ' access below throws and the Catch turns that into ChangeNotSaved.
                rdr.Read()
                ' The LocaleId column is converted to String for the update call's
                ' previous-language argument.
                Dim PrevLang As String = rdr("LocaleId")
                ' The reader is closed once its single value is read, before the update call runs.
                rdr.Close()

                '--- update language to db
                TalriRel.DBCore.Clients.UpdateCustomerLanguageId(Nothing, CustomerId, LanguageId, Nothing, PrevLang)
                ' Success is only reached when neither the read nor UpdateCustomerLanguageId
                ' threw.
                objResponseArguments = New ResponseArguments(Title, ResponseCodes.Success, "Language updated successfully", True)
            Catch ex As Exception
                ' The exception text goes back to the caller as the ResponseMessage, with status
                ' False.
                objResponseArguments = New ResponseArguments(Title, ResponseCodes.ChangeNotSaved, ex.Message, False)
            End Try

            ' --- insert in auditlog
            Try
                ' The outcome picks both the message and the ResponseType; for example a thrown
                ' update with CustomerId=42 logs "UpdateCustomerLanguage: Error in customer
                ' language update. Parameters: CustomerId=42" as Failure.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerLanguage: " & If(objResponseArguments.ResponseStatus, "Customer language updated successfully", "Error in customer language update") & ". Parameters: CustomerId=" & CustomerId,
                "UpdateCustomerLanguage: " & If(objResponseArguments.ResponseStatus, "Customer language updated successfully", "Error in customer language update") & ". Parameters: CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                If(objResponseArguments.ResponseStatus, ResponseType.Success, ResponseType.Failure), Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Returns the success or ChangeNotSaved result built above; the audit step cannot
            ' alter it.
            Return objResponseArguments
        Else
            ' Rejected requests are still audited before the exception is thrown, so failed
            ' credential or IP checks leave a trace.
            Try
                ' Both message strings leave out the header fields, because in this branch
                ' MPHeader itself may be Nothing.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerLanguage: Error in customer language update. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                "UpdateCustomerLanguage: Error in customer language update. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Throwing rather than returning makes an unauthenticated caller receive a SOAP fault
            ' instead of a ResponseArguments.
            Throw New AuthenticationException(ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update customer payment group
    ''' </summary>
    ''' <param name="CustomerId">customerid to update payment group </param>
    ''' <param name="PaymentGroupId">new payment group Id</param>
    ''' <returns>ReponseCode, ResponseMessage, ResponseStatus</returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True, [Description]:="Public Web-Method to update customer payment group")>
    <Protocols.SoapHeader("MPHeader")>
    Public Function UpdateCustomerPaymentGroup(CustomerId As Integer, PaymentGroupId As Integer) As ResponseArguments
        ' Holds the company check result and then the update result; the audit step reads its
        ' final status.
        Dim objResponseArguments As ResponseArguments = Nothing
        ' Same gate as the other methods: a missing header or a failed Validate() goes to the Else
        ' branch, which throws.
        If Not MPHeader Is Nothing AndAlso Me.Validate() Then
            Dim Title As String = "Update customer payment group"
            '--- check if provided customer is numeric
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
            If Not CustomerId.IsNumeric Then
                Try
                    SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerPaymentGroup: Error in customer payment group update. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId,
                "UpdateCustomerPaymentGroup: Error in customer payment group update. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                ResponseType.Failure, Me.AuditAccount)
                Catch ex As Exception
                    'do nothing
                End Try
                ' Rejected ids get CustomerIdsNotValid with status False and no database call is
                ' made.
                Return New ResponseArguments(Title, ResponseCodes.CustomerIdsNotValid, "Incorrect customerid was provided", False)
            End If
            ' Stops here when the customer fails the company check, returning that result
            ' unchanged and without an audit entry.
            objResponseArguments = Me.ValidateCustomerCompany(CustomerId)
            If Not objResponseArguments.ResponseStatus Then
                Return objResponseArguments
            End If

            ' PaymentGroupId is passed straight to Clients.UpdateCustomerDefaultCurrency with no
            ' prior read of the current value, unlike the language update.
            Try
                '--- update payment group to db
                TalriRel.DBCore.Clients.UpdateCustomerDefaultCurrency(Nothing, CustomerId, PaymentGroupId)
                ' Built only when the update call returned without throwing.
                objResponseArguments = New ResponseArguments(Title, ResponseCodes.Success, "Default payment group updated successfully", True)
            Catch ex As Exception
                ' Any exception from the update becomes ChangeNotSaved, with its message passed
                ' back to the caller.
                objResponseArguments = New ResponseArguments(Title, ResponseCodes.ChangeNotSaved, ex.Message, False)
            End Try

            ' --- insert in auditlog
            Try
                ' Writes Success or Failure to match ResponseStatus, with the short message and a
                ' detailed one that adds the header's company, employee and user name.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerPaymentGroup: " & If(objResponseArguments.ResponseStatus, "Customer payment group updated successfully", "Error in customer payment group update") & ". Parameters: CustomerId=" & CustomerId,
                "UpdateCustomerPaymentGroup: " & If(objResponseArguments.ResponseStatus, "Customer payment group updated successfully", "Error in customer payment group update") & ". Parameters: CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                If(objResponseArguments.ResponseStatus, ResponseType.Success, ResponseType.Failure), Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Returns the update outcome; audit errors were swallowed above.
            Return objResponseArguments
        Else
            Try
                ' The header fields are left out of both messages because MPHeader can be Nothing
                ' in this branch.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "UpdateCustomerPaymentGroup: Error in customer payment group update. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                "UpdateCustomerPaymentGroup: Error in customer payment group update. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Unauthenticated calls end in an AuthenticationException, never a ResponseArguments.
            Throw New AuthenticationException(ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to Cancel/Delete a customer given customerId
    ''' </summary>
    ''' <param name="CustomerId">customerid to cancel</param>
    ''' <returns>ReponseCode, ResponseMessage, ResponseStatus</returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True, [Description]:="Public Web-Method to Cancel/Delete a customer given customerId")>
    <Protocols.SoapHeader("MPHeader")>
    Public Function CancelCustomer(CustomerId As Integer) As ResponseArguments
        ' Receives first the company check result and then the cancellation result.
        Dim res As ResponseArguments = Nothing
        ' Both the header check and Validate() must pass before any customer data is touched.
        If Not MPHeader Is Nothing AndAlso Me.Validate() Then
            Dim Title As String = "cancel customer"
            '--- check if provided customer is numeric
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
            ' A failing id is logged with the header details and answered with
            ' CustomerIdsNotValid.
            If Not CustomerId.IsNumeric Then
                Try
                    SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "CancelCustomer: Error in customer cancellation. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId,
                "CancelCustomer: Error in customer cancellation. Parameters: Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided. CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                ResponseType.Failure, Me.AuditAccount)
                Catch ex As Exception
                    'do nothing
                End Try
                ' Returned before any cancellation is tried.
                Return New ResponseArguments(Title, ResponseCodes.CustomerIdsNotValid, "Incorrect customerid was provided", False)
            End If
            ' A customer that fails the company check is returned as is, with no audit entry.
            res = Me.ValidateCustomerCompany(CustomerId)
            If Not res.ResponseStatus Then
                Return res
            End If

            ' Unlike the two update methods, this call is not wrapped in Try: the status and
            ' message come entirely from Customer.CancelCustomer, and an exception it raises
            ' leaves the method before the audit entry is written. The header's EmployeeId and
            ' CompanyId are passed along with the customer.
            res = Customer.CancelCustomer(CustomerId, MPHeader.EmployeeId, MPHeader.CompanyId)
            ' --- insert in auditlog
            Try
                ' For example a False result for CustomerId=42 logs "CancelCustomer: Error in
                ' customer cancellation. Parameters: CustomerId=42" with ResponseType.Failure.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "CancelCustomer: " & If(res.ResponseStatus, "Customer is cancelled successfully", "Error in customer cancellation") & ". Parameters: CustomerId=" & CustomerId,
                "CancelCustomer: " & If(res.ResponseStatus, "Customer is cancelled successfully", "Error in customer cancellation") & ". Parameters: CustomerId=" & CustomerId &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                If(res.ResponseStatus, ResponseType.Success, ResponseType.Failure), Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Returns the business layer's result unchanged.
            Return res
        Else
            Try
                ' Logged without header details, since MPHeader may be Nothing in this branch.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a18_TalriRelServiceCustomerLanguageChanged,
                "CancelCustomer: Error in customer cancellation. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                "CancelCustomer: Error in customer cancellation. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' The caller receives a SOAP fault carrying the InvalidRequest code text.
            Throw New AuthenticationException(ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to resume a customer with given customerId
    ''' </summary>
    ''' <param name="CustomerId">customerid to resume</param>
    ''' <param name="ResumeReason">Resume Reason</param>
    ''' <param name="SendEmail">Send Email</param>
    ''' <returns>ReponseCode, ResponseMessage, ResponseStatus</returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True, [Description]:="Public Web-Method to resume a customer with given customerId")>
    <Protocols.SoapHeader("MPHeader")>
    Public Function ResumeCustomer(CustomerId As Integer, ResumeReason As String, SendEmail As Boolean) As ResponseArguments
        ' The reason is sanitized before the authentication check, so the sanitized text is both
        ' what gets stored and what appears in the audit entries.
        ResumeReason = RendaVik.TalriRel.Utility.Utility.Sanitize(ResumeReason)
        Dim res As ResponseArguments = Nothing
        ' Same gate as the other methods; on failure the Else branch audits and throws.
        If Not MPHeader Is Nothing AndAlso Me.Validate() Then
            Dim Title As String = "resume customer"
            '--- check if provided customer is numeric
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
            ' A failing id is audited under the activate-customer event item with
            ' ResponseType.Failure and then rejected.
            If Not CustomerId.IsNumeric Then
                Try
                    SystemSettings.InsertAuditLog(
                    Date.Now,
                    EventGroup.MachUserProductRelated,
                    EventItem.a61_TalriRelServiceActivateCustomer,
                    "ResumeCustomer: Customer resumed successfully. Parameters: CustomerId=" & CustomerId & ", Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided.",
                    "ResumeCustomer: Customer resumed successfully. Parameters: CustomerId=" & CustomerId & ", Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided" &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                    ResponseType.Failure, Me.AuditAccount
                    )
                Catch ex As Exception
                    'do nothing
                End Try
                ' No resume is attempted for a rejected id.
                Return New ResponseArguments(Title, ResponseCodes.CustomerIdsNotValid, "Incorrect customerid was provided", False)
            End If
            ' The company check result is returned directly when its status is False.
            res = Me.ValidateCustomerCompany(CustomerId)
            If Not res.ResponseStatus Then
                Return res
            End If

            ' SuspendResumeCustomer is shared with SuspendCustomer; the third argument False
            ' selects resume, and SendEmail is passed through as given.
            res = Customer.SuspendResumeCustomer(CustomerId, MPHeader.CompanyId, False, ResumeReason, MPHeader.EmployeeId, SendEmail)
            ' --- insert in auditlog
            Try
                ' The sanitized ResumeReason is written into both audit messages, next to the
                ' outcome chosen from ResponseStatus.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a61_TalriRelServiceActivateCustomer,
                "ResumeCustomer: " & If(res.ResponseStatus, "Customer resumed successfully", "Error in customer resume") & ". Parameters: CustomerId=" & CustomerId & ", Reason=" & ResumeReason,
                "ResumeCustomer: " & If(res.ResponseStatus, "Customer resumed successfully", "Error in customer resume") & ". Parameters: CustomerId=" & CustomerId & ", Reason=" & ResumeReason &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                If(res.ResponseStatus, ResponseType.Success, ResponseType.Failure), Me.AuditAccount
                )
            Catch ex As Exception
                'do nothing
            End Try
            ' Returns the business layer's result; exceptions from SuspendResumeCustomer are not
            ' caught here.
            Return res
        Else
            Try
                ' Header details are left out because MPHeader may be Nothing here.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a61_TalriRelServiceActivateCustomer,
                "ResumeCustomer: Error in customer resume. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                "ResumeCustomer: Error in customer resume. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Rejects the call with an AuthenticationException after the audit attempt.
            Throw New AuthenticationException(ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to suspend a customer with given customerId
    ''' </summary>
    ''' <param name="CustomerId">customerid to suspend</param>
    ''' <param name="SuspendReason">Suspend Reason</param>
    ''' <param name="SendEmail">Send Email</param>
    ''' <returns>ReponseCode, ResponseMessage, ResponseStatus</returns>
    ''' <remarks></remarks>
    <WebMethod(EnableSession:=True, [Description]:="Public Web-Method to suspend a customer with given customerId")>
    <Protocols.SoapHeader("MPHeader")>
    Public Function SuspendCustomer(CustomerId As Integer, SuspendReason As String, SendEmail As Boolean) As ResponseArguments
        ' Sanitized up front, as in ResumeCustomer, so the stored reason and the logged reason are
        ' the same text.
        SuspendReason = RendaVik.TalriRel.Utility.Utility.Sanitize(SuspendReason)
        Dim res As ResponseArguments = Nothing
        ' Header presence and Validate() must both succeed; otherwise the Else branch audits and
        ' throws.
        If Not MPHeader Is Nothing AndAlso Me.Validate() Then
            Dim Title As String = "suspend customer"
            '--- check if provided customer is numeric
            CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
            ' A failing id is logged under the deactivate-customer event item and rejected with
            ' CustomerIdsNotValid.
            If Not CustomerId.IsNumeric Then
                Try
                    SystemSettings.InsertAuditLog(
                    Date.Now,
                    EventGroup.MachUserProductRelated,
                    EventItem.a59_TalriRelServceDeactivateCustomer,
                    "SuspendCustomer: Error in customer suspend. Parameters: CustomerId=" & CustomerId & ", Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided.",
                    "SuspendCustomer: Error in customer suspend. Parameters: CustomerId=" & CustomerId & ", Reason=" & ResponseCodes.CustomerIdsNotValid.ToString & " Incorrect customerid was provided." &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                    ResponseType.Failure, Me.AuditAccount
                    )
                Catch ex As Exception
                    'do nothing
                End Try
                ' Returned before any suspension is tried.
                Return New ResponseArguments(Title, ResponseCodes.CustomerIdsNotValid, "Incorrect customerid was provided", False)
            End If
            ' A customer that fails the company check ends the call here, with no audit entry.
            res = Me.ValidateCustomerCompany(CustomerId)
            If Not res.ResponseStatus Then
                Return res
            End If

            ' The same call as in ResumeCustomer, with True in the third position to suspend;
            ' CompanyId comes before the flag and EmployeeId after the reason.
            res = Customer.SuspendResumeCustomer(CustomerId, MPHeader.CompanyId, True, SuspendReason, MPHeader.EmployeeId, SendEmail)
            ' --- insert in auditlog
            Try
                ' Records the suspension outcome with the reason given and the caller's header
                ' details, as Success or Failure to match ResponseStatus.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a59_TalriRelServceDeactivateCustomer,
                "SuspendCustomer: " & If(res.ResponseStatus, "Customer suspended successfully", "Error in customer suspend") & ". Parameters: CustomerId=" & CustomerId & ", Reason=" & SuspendReason,
                "SuspendCustomer: " & If(res.ResponseStatus, "Customer suspended successfully", "Error in customer suspend") & ". Parameters: CustomerId=" & CustomerId & ", Reason=" & SuspendReason &
                    ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                If(res.ResponseStatus, ResponseType.Success, ResponseType.Failure), Me.AuditAccount
                )
            Catch ex As Exception
                'do nothing
            End Try
            ' Returns the result from SuspendResumeCustomer unchanged.
            Return res
        Else
            Try
                ' Logged without header fields, since MPHeader may be Nothing in this branch.
                SystemSettings.InsertAuditLog(
                Date.Now,
                EventGroup.MachUserProductRelated,
                EventItem.a59_TalriRelServceDeactivateCustomer,
                "SuspendCustomer: Error in customer suspend. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                "SuspendCustomer: Error in customer suspend. Parameters: Reason=" & ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled.",
                ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'do nothing
            End Try
            ' Unauthenticated or disabled callers get an AuthenticationException, the same as in
            ' the other four methods.
            Throw New AuthenticationException(ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

End Class
