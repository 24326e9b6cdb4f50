' Exposes SOAP web methods that read a phone group's numbers, read free numbers from a provider
' pool, and list, add, delete or set the default SIP domain of a hosting subscription. Every
' method first requires a present MPHeader and a passing Validate(), then calls PhoneGroup or
' LyncManagement in the business layer. Each outcome writes an audit entry through
' SystemSettings.InsertAuditLog, and a failure while auditing is swallowed so it never changes the
' result. On an authentication failure, the list-returning methods throw an exception, while the
' domain-changing methods return a ResponseArguments whose status is False.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols.SoapHeaderAttribute
Imports System.Collections.Generic
Imports System.Linq
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Runtime.CompilerServices
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports Utility = RendaVik.TalriRel.Utility
Imports OCS = RendaVik.TalriRel.DataModels.OCS
Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "OCS"
    ''' <summary>
    ''' A phone group's numbers are returned only when the group belongs to the company in the
    ''' caller's header. Any failure reaches the caller as a thrown exception, not as a response
    ''' code.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Phone Numbers of a Phone Group")> _
 <SoapHeader("MPHeader")>
    Public Function GetLyncPhoneNumbers(PhoneGroupId As Integer) As List(Of OCS.OCSPhoneNumber)
        ' AndAlso short-circuits, so Validate() never runs when the header is missing. A missing
        ' header and a failed validation both take the same Else branch.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The group is loaded by id before the ownership check, because that check needs the
            ' CompanyId stored on the loaded record.
            Dim objPhoneGroup As BusinessObjects.Hosting.ServiceMangement.PhoneGroup = New BusinessObjects.Hosting.ServiceMangement.PhoneGroup().GetPhoneGroupByGroupId(PhoneGroupId)
            Dim numbers As List(Of OCS.OCSPhoneNumber)
            ' For example, a group whose CompanyId is 7, requested under a header CompanyId of 9,
            ' makes this method throw. The throw comes before the audit Try, so no audit entry is
            ' written for that rejected request.
            If objPhoneGroup.CompanyId = MPHeader.CompanyId Then
                ' The same PhoneGroupId is passed again to the loaded instance to fetch its
                ' numbers.
                numbers = objPhoneGroup.GetPhoneNumbers(PhoneGroupId)
            Else
                Throw New Exception("Invalid phone group, record does not belong to current company.")
            End If
            ' The audit call sits in its own Try with an empty Catch, so a logging failure never
            ' stops the numbers from being returned.
            Try
                ' The fourth argument is a short summary. The fifth repeats it and adds the group
                ' id and the caller's CompanyId, EmployeeId and API user name, all taken from the
                ' header.
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.ManageOCS, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetLyncPhoneNumbers: Skype4B Phone group numbers fetched successfully."), String.Concat("GetLyncPhoneNumbers: Skype4B Phone group numbers fetched successfully.", " Parameters: ", "PhoneGroupId=", PhoneGroupId, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return numbers
        Else
            ' The failure is audited before throwing, so the rejected call is recorded even though
            ' the caller only sees an exception.
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.ManageOCS, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetLyncPhoneNumbers: Error while getting Skype4B Phone group numbers.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("GetLyncPhoneNumbers: Error while getting Skype4B Phone group numbers.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' An exception thrown from an ASMX web method reaches the client as a SOAP fault. Its
            ' message begins with the name of the AuthenticationFailure code.
            Throw New AuthenticationException(
                String.Concat(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), ", Invalid API credentials or client IP or API status is disabled."))
        End If
    End Function
    ''' <summary>
    ''' Free numbers are queried by CountryId, Area and Type only. The caller's company is not
    ''' passed to the query and appears only in the audit text.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Phone Numbers of a Phone Group")> _
 <SoapHeader("MPHeader")>
    Public Function GetFreePhoneNumbersFromProviderPool(CountryId As Integer, Area As String, [Type] As String) As List(Of OCS.OCSPhoneNumber)
        ' Both text filters are sanitized before the authentication check, so the sanitized values
        ' are the ones the query receives.
        Area = Utility.Utility.Sanitize(Area)
        [Type] = Utility.Utility.Sanitize([Type])
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' A fresh PhoneGroup is created without loading any group record. Here it serves only
            ' as the entry point for the pool query.
            Dim objPhoneGroup As BusinessObjects.Hosting.ServiceMangement.PhoneGroup = New BusinessObjects.Hosting.ServiceMangement.PhoneGroup()
            Dim numbers As List(Of OCS.OCSPhoneNumber) = objPhoneGroup.GetFreePhoneNumbersFromProviderPool(CountryId, Area, [Type])
            Try
                ' Of the three filters, only CountryId is written into the audit text.
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.ManageOCS, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetFreePhoneNumbersFromProviderPool: Skype4B free phone numbers fetched successfully."), String.Concat("GetFreePhoneNumbersFromProviderPool: Skype4B free phone numbers fetched successfully.", " Parameters: ", "CountryId=", CountryId, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return numbers
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.ManageOCS, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetFreePhoneNumbersFromProviderPool: Error while getting Skype4B free phone numbers.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("GetFreePhoneNumbersFromProviderPool: Error while getting Skype4B free phone numbers.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The same authentication exception is thrown as in the other list-returning methods,
            ' after the failure has been audited.
            Throw New AuthenticationException(
                String.Concat(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), ", Invalid API credentials or client IP or API status is disabled."))
        End If

    End Function
    ''' <summary>
    ''' 1. Instantiate Lync object
    ''' 2. Call add domain method
    ''' 3. Insert Audit Logs 
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Add Skype4B SIP Domain")> _
    <SoapHeader("MPHeader")> _
    Public Function AddSIPDomain(ByVal HostingId As Integer, ByVal DomainName As String, ByVal IsDefault As Boolean) As BusinessObjects.ResponseArguments
        ' The sanitized name is the one that is added, and it is also the one that appears in both
        ' the success and the failure audit messages.
        DomainName = Utility.Utility.Sanitize(DomainName)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The variable is declared without a value. The success path and every Catch below
            ' assign it, so it is always set before the check that follows.
            Dim responseArgs As BusinessObjects.ResponseArguments
            Try
                ' The management object is scoped by the header's CompanyId plus the HostingId
                ' argument. It is constructed inside the Try, so a constructor failure is also
                ' turned into a response code instead of escaping.
                Dim objLync As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                ' No return value is read from AddDomain. Success is inferred only from the
                ' absence of an exception, and IsDefault is passed through unchanged.
                objLync.AddDomain(DomainName, IsDefault)
                responseArgs = New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.OperationSuccess, "Operation was successfull.", True)
                ' This nested Try keeps an audit failure from reaching the outer Catch. Without
                ' it, a domain that was already added could be reported back as an Exception
                ' response.
                Try
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.AddSipDomain, String.Concat("AddSIPDomain: Skype4B SIP domain added successfully.", " Parameters: ", "DomainName=", DomainName), String.Concat("AddSIPDomain: Skype4B SIP domain added successfully.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex As ArgumentNullException
                ' The Catch order matters here. ArgumentNullException and
                ' ArgumentOutOfRangeException both derive from ArgumentException, so they must
                ' stay above it to get their own codes: EmptyProperty for a null argument,
                ' InvalidProperty for an out-of-range one.
                responseArgs = New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.EmptyProperty, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                responseArgs = New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As ArgumentException
                ' Any other ArgumentException also maps to InvalidProperty, and the exception's
                ' message is passed back to the caller.
                responseArgs = New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As Exception
                ' Every remaining exception maps to the Exception code. Nothing is rethrown, so
                ' after validation passes this method always returns a response object.
                responseArgs = New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            ' Every Catch branch sets the status to False, so every failure enters this block. For
            ' example, an ArgumentOutOfRangeException gives InvalidProperty with status False,
            ' which is logged below as Reason=InvalidProperty followed by the exception message.
            ' The non-short-circuit Or evaluates both conditions.
            If responseArgs.ResponseCode <> 0 Or Not responseArgs.ResponseStatus Then
                Try
                    ' The failure audit records the reason code and message next to the domain
                    ' name. The fifth argument also adds HostingId and the caller identity.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.AddSipDomain, String.Concat("AddSIPDomain: Error while adding Skype4B SIP domain.", " Parameters: ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage), String.Concat("AddSIPDomain: Error while adding Skype4B SIP domain.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return responseArgs
        Else
            Try
                ' A rejected request is audited without HostingId or DomainName. Only the reason
                ' and fixed text are written.
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.AddSipDomain, String.Concat("AddSIPDomain: Error while adding Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("AddSIPDomain: Error while adding Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Unlike the list-returning methods, this method reports an authentication failure
            ' through the return value with status False instead of throwing.
            Return New BusinessObjects.ResponseArguments("Add SIP Domain", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''' <summary>
    ''' There is no Try around GetDomains, so any error from the business layer reaches the caller
    ''' as a SOAP fault, and no audit entry is written for it.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B SIP Domain. Domain on 1st index is Default")> _
    <SoapHeader("MPHeader")> _
    Public Function GetSIPDomains(ByVal HostingId As Integer) As List(Of String)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim objLync As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
            ' The list is returned exactly as GetDomains builds it. Nothing here reorders it, so
            ' the default-first order described in the attribute depends entirely on GetDomains.
            Dim domains As List(Of String) = objLync.GetDomains()
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetSIPDomains: Skype4B SIP domains of subscription fetched successfully."), String.Concat("GetSIPDomains: Skype4B SIP domains of subscription fetched successfully.", " Parameters: ", "HostingId=", HostingId, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return domains
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.fetchSkype4BPhoneGroupNumbers, String.Concat("GetSIPDomains: Error while getting Skype4B SIP domains of subscription.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("GetSIPDomains: Error while getting Skype4B SIP domains of subscription.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The failure is audited first, and then the authentication exception is thrown to the
            ' caller.
            Throw New AuthenticationException(
                String.Concat(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), ", Invalid API credentials or client IP or API status is disabled."))
        End If
    End Function
    ''' <summary>
    ''' Mirrors AddSIPDomain step for step: the same exception-to-code mapping and the same audit
    ''' pattern, under the DeleteSipDomain event item.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Delete Skype4B SIP Domain")> _
     <SoapHeader("MPHeader")> _
    Public Function DeleteSIPDomain(ByVal HostingId As Integer, ByVal DomainName As String) As BusinessObjects.ResponseArguments
        ' The sanitized name is what gets deleted and what appears in the audit text.
        DomainName = Utility.Utility.Sanitize(DomainName)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim responseArgs As BusinessObjects.ResponseArguments
            Try
                ' The constructor runs inside the Try, so a failure to build the management object
                ' becomes a response code instead of an unhandled fault.
                Dim objLync As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                ' Success is inferred solely from DeleteDomain returning without an exception.
                objLync.DeleteDomain(DomainName)
                responseArgs = New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.OperationSuccess, "Operation was successfull.", True)
                Try
                    ' The nested Try stops an audit failure from turning a completed delete into
                    ' an Exception response.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.DeleteSipDomain, String.Concat("DeleteSIPDomain: Skype4B SIP domain deleted successfully.", " Parameters: ", "DomainName=", DomainName), String.Concat("DeleteSIPDomain: Skype4B SIP domain deleted successfully.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex As ArgumentNullException
                ' The specific argument exceptions must stay above the general ArgumentException,
                ' or their EmptyProperty and InvalidProperty codes would never be chosen.
                responseArgs = New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.EmptyProperty, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                responseArgs = New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As ArgumentException
                responseArgs = New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As Exception
                ' Any other error becomes an Exception response carrying the exception's message.
                ' Nothing is rethrown.
                responseArgs = New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            ' Every Catch branch sets the status to False, so every failed delete is audited here,
            ' with its reason code and message.
            If responseArgs.ResponseCode <> 0 Or Not responseArgs.ResponseStatus Then
                Try
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.DeleteSipDomain, String.Concat("DeleteSIPDomain: Error while deleting Skype4B SIP domain.", " Parameters: ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage), String.Concat("DeleteSIPDomain: Error while deleting Skype4B SIP domain.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return responseArgs
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.DeleteSipDomain, String.Concat("DeleteSIPDomain: Error while deleting Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("DeleteSIPDomain: Error while deleting Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The authentication failure is returned as a response with status False, matching the
            ' other domain-changing methods.
            Return New BusinessObjects.ResponseArguments("Delete SIP Domain", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''' <summary>
    ''' Uses the same flow as AddSIPDomain and DeleteSIPDomain, but calls SetDomainAsDefault and
    ''' audits under the ActiveSipDomain event item.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set a SIP Domain as Default")> _
     <SoapHeader("MPHeader")> _
    Public Function SetDefaultSIPDomain(ByVal HostingId As Integer, ByVal DomainName As String) As BusinessObjects.ResponseArguments
        ' The sanitized name is the one marked as default and the one logged.
        DomainName = Utility.Utility.Sanitize(DomainName)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim responseArgs As BusinessObjects.ResponseArguments
            Try
                Dim objLync As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                ' No result is read from SetDomainAsDefault. Reaching the next line is what counts
                ' as success.
                objLync.SetDomainAsDefault(DomainName)
                responseArgs = New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.OperationSuccess, "Operation was successfull.", True)
                Try
                    ' A failure while writing this success audit is swallowed, so it cannot reach
                    ' the outer Catch and downgrade the result.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.ActiveSipDomain, String.Concat("SetDefaultSIPDomain: Skype4B SIP domain set as default successfully.", " Parameters: ", "DomainName=", DomainName), String.Concat("SetDefaultSIPDomain: Skype4B SIP domain set as default successfully.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex As ArgumentNullException
                ' EmptyProperty for a null argument and InvalidProperty for an out-of-range one.
                ' Both Catch clauses must precede the general ArgumentException clause.
                responseArgs = New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.EmptyProperty, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                responseArgs = New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As ArgumentException
                responseArgs = New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.InvalidProperty, ex.Message, False)
            Catch ex As Exception
                ' All other exceptions are reported with the Exception code and their message, and
                ' none propagate to the caller.
                responseArgs = New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            ' Every Catch branch sets the status to False, so all failed attempts are audited here
            ' before the response is returned.
            If responseArgs.ResponseCode <> 0 Or Not responseArgs.ResponseStatus Then
                Try
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.ActiveSipDomain, String.Concat("SetDefaultSIPDomain: Error while setting default Skype4B SIP domain.", " Parameters: ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage), String.Concat("SetDefaultSIPDomain: Error while setting default Skype4B SIP domain.", " Parameters: ", "HostingId=", HostingId, ", ", "DomainName=", DomainName, ", ", "Reason=", responseArgs.ResponseCode.ToString(), " ", responseArgs.ResponseMessage, ", ", "CompanyId=", MPHeader.CompanyId, ", ", "EmployeeId=", MPHeader.EmployeeId, ", ", "APIUserName=", MPHeader.UserName), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return responseArgs
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.SIP, Utility.Constants.EventItem.ActiveSipDomain, String.Concat("SetDefaultSIPDomain: Error while setting default Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), String.Concat("SetDefaultSIPDomain: Error while setting default Skype4B SIP domain.", " Parameters: ", "Reason=", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString(), " ", "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."), Utility.Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' A failed header check or validation returns an AuthenticationFailure response with
            ' status False, after the audit attempt above.
            Return New BusinessObjects.ResponseArguments("Set Default SIP Domain", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function
#End Region
End Class
