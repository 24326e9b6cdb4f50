' Exposes web methods on the TalriRelService partial class that read and update a hosting
' subscription's policies, resources and DID specification through LyncManagement. Every method
' first checks that the MPHeader SOAP header is present and that Validate() returns True. It then
' builds a LyncManagement from the header's CompanyId and the caller's HostingId and hands the
' single read or write to it. Each outcome writes an audit entry through
' SystemSettings.InsertAuditLog, and every audit call is wrapped so that a logging failure never
' changes what the caller receives. The three getters throw AuthenticationException when the check
' fails, while the three setters sanitize their input first and report authentication and argument
' errors as a ResponseArguments instead of throwing.
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports BusinessObjects.Admin
Imports BusinessObjects.Enums
Imports BusinessObjects.Helpers.PredefinedEntities
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.DataModels.PredefinedEntities
Imports RendaVik.TalriRel.Utility
Imports System.Web
Imports System.Web.UI
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.RemoteServer.Web
Imports BusinessObjects.MigratedUsers
Imports BusinessObjects.PDR

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Lync Management (19)"
    ''' <summary>
    ''' Returns the Policies object for HostingId. Errors raised by LyncManagement are not caught
    ''' here, so they leave the method as an exception and are never audited.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Subscription Policies")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncSubscriptionPolicies(HostingId As Integer) As Hosting.ServiceMangement.Policies
        ' AndAlso keeps Validate() from running when no MPHeader was sent, and lets the success
        ' branch read MPHeader fields without its own null check.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The company is taken from the validated header, not from a method argument; only
            ' HostingId comes from the caller.
            Dim lm As LyncManagement = New LyncManagement(MPHeader.CompanyId, HostingId)
            ' Assigning to the function name sets the return value without leaving the method, so
            ' the audit step below still runs before the result is sent.
            GetLyncSubscriptionPolicies = lm.GetSubscriptionPolicies()
            ' The audit entry is written only after the fetch has returned; the empty Catch keeps
            ' a logging failure from discarding a result that was already fetched.
            Try
                Dim Subject As String = "GetLyncSubscriptionPolicies: Skype4B subscription policies fetched successfully."
                Dim Description As String = "GetLyncSubscriptionPolicies: Skype4B subscription policies fetched successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
            Catch ex1 As Exception
            End Try
        Else
            ' Failure entries carry the same text in Subject and Description and leave out
            ' CompanyId, EmployeeId and UserName, since MPHeader may be Nothing on this branch.
            Try
                Dim Subject As String = "GetLyncSubscriptionPolicies: Error while getting Skype4B subscription policies. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                         "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetLyncSubscriptionPolicies: Error while getting Skype4B subscription policies. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Getters signal rejected credentials by throwing, because their return type has no
            ' room for a status. The audit entry above is written first, so the rejection is
            ' recorded even though the exception ends the call.
            Throw New AuthenticationException(ResponseCodes.AuthenticationFailure.ToString() & ", " & _
                                       "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Follows the same check, audit and throw sequence as GetLyncSubscriptionPolicies and returns
    ''' the ResourceInfo list that LyncManagement reports for the hosting.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Subscription Resources")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncSubscriptionResources(HostingId As Integer) As List(Of ResourceInfo)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lm As LyncManagement = New LyncManagement(MPHeader.CompanyId, HostingId)
            ' Whatever GetSubscriptionResources returns, including Nothing or an empty list, is
            ' passed through unchanged; this method adds no check on it.
            GetLyncSubscriptionResources = lm.GetSubscriptionResources()
            Try
                Dim Subject As String = "GetLyncSubscriptionResources: Skype4B subscription resources fetched successfully."
                Dim Description As String = "GetLyncSubscriptionResources: Skype4B subscription resources fetched successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
            Catch ex1 As Exception
            End Try
        Else
            ' Logged under EventItem.HostingAPI like the success entry, so reads and their
            ' rejections share one audit item, while the setters use HostingUpdate.
            Try
                Dim Subject As String = "GetLyncSubscriptionResources: Error while getting Skype4B subscription resources. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetLyncSubscriptionResources: Error while getting Skype4B subscription resources. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The message is the AuthenticationFailure code text, then a comma and space, then the
            ' reason, so the code always comes first in the exception text.
            Throw New AuthenticationException(ResponseCodes.AuthenticationFailure.ToString() & ", " & _
                                       "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Reads the DID specification as a list of DIDSet, following the same check, audit and throw
    ''' sequence as the other two getters.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Subscription DID specification")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncSubscriptionDIDSpecification(HostingId As Integer) As List(Of DIDSet)
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lm As LyncManagement = New LyncManagement(MPHeader.CompanyId, HostingId)
            ' If GetSubscriptionDIDSpecification throws, the method exits before any audit entry
            ' is written, so for this read only successes and rejected credentials reach the log.
            GetLyncSubscriptionDIDSpecification = lm.GetSubscriptionDIDSpecification()
            Try
                Dim Subject As String = "GetLyncSubscriptionDIDSpecification: Skype4B subscription DID specification fetched successfully."
                Dim Description As String = "GetLyncSubscriptionDIDSpecification: Skype4B subscription DID specification fetched successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
            Catch ex1 As Exception
            End Try
        Else
            Try
                Dim Subject As String = "GetLyncSubscriptionDIDSpecification: Error while getting Skype4B subscription DID specification. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                         "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetLyncSubscriptionDIDSpecification: Error while getting Skype4B subscription DID specification. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingAPI, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.AuthenticationFailure.ToString() & ", " & _
                                       "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Replaces the subscription's resources with the supplied list and reports the outcome as a
    ''' ResponseArguments. Unlike the getters, it does not throw for authentication or argument
    ''' problems.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B Subscription Resources")>
    <SoapHeader("MPHeader")>
    Public Function SetLyncSubscriptionResources(HostingId As Integer, Resources As List(Of ResourceInfo)) As ResponseArguments
        ' Sanitizing runs before the credential check, so even a rejected request has its payload
        ' passed through Utility.SanitizeObj. The reassigned value is what reaches
        ' SetSubscriptionResources.
        Resources = Utility.SanitizeObj(Resources)

        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lm As LyncManagement
            Dim response As ResponseArguments

            ' Creating LyncManagement inside the Try means a failing constructor is also turned
            ' into a ResponseArguments instead of escaping, which differs from the getters.
            Try
                lm = New LyncManagement(MPHeader.CompanyId, HostingId)
                ' The success response is built only if this call returns without throwing; any
                ' exception jumps straight to the matching Catch below.
                lm.SetSubscriptionResources(Resources)
                response = New ResponseArguments("Set Subscription Resources", ResponseCodes.Success, "Operation was successfull.", True)
                ' Nested Try, so that an audit failure cannot fall into the outer handlers and
                ' overwrite the success response already built with UnhandledException.
                Try
                    Dim Subject As String = "SetLyncSubscriptionResources: Skype4B subscription resources updated successfully."
                    Dim Description As String = "SetLyncSubscriptionResources: Skype4B subscription resources updated successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
                Catch ex1 As Exception
                End Try
            Catch ex0 As System.ArgumentNullException
                ' ArgumentNullException and ArgumentOutOfRangeException both derive from
                ' ArgumentException, so their catches must stay ahead of the general
                ' ArgumentException one or they would never be reached. A null argument maps to
                ' CrucialParameterMissing.
                response = New ResponseArguments("Set Subscription Resources", ResponseCodes.CrucialParameterMissing, ex0.Message, False)
            Catch ex0 As System.ArgumentOutOfRangeException
                ' An out-of-range value and any other ArgumentException both become
                ' InvalidParameter; only the exception's own Message tells them apart in the
                ' response.
                response = New ResponseArguments("Set Subscription Resources", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex0 As System.ArgumentException
                response = New ResponseArguments("Set Subscription Resources", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex As Exception
                ' Any other exception is reported as UnhandledException with its Message, so the
                ' call returns normally and the failure reaches the caller only inside the
                ' response.
                response = New ResponseArguments("Set Subscription Resources", ResponseCodes.UnhandledException, ex.Message, False)
            End Try

            ' Every branch above assigns response, so it is never Nothing here. The Or is not
            ' short-circuit, so both checks are evaluated, and the response counts as failed when
            ' the code is not Success or the status is False. Example: an ArgumentNullException
            ' yields CrucialParameterMissing with status False, so a failure entry is written with
            ' Reason set to that code's text, a space and the exception message.
            If response.ResponseCode <> ResponseCodes.Success Or Not response.ResponseStatus Then
                Try
                    Dim Subject As String = "SetLyncSubscriptionResources: Error while updating Skype4B subscription resources. Parameters: Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage
                    Dim Description As String = "SetLyncSubscriptionResources: Error while updating Skype4B subscription resources. Parameters: HostingId=" & HostingId & ", Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            ' The same response object is returned whether or not the failure audit succeeded.
            Return response
        Else
            ' The rejection is logged without HostingId or header fields, matching the getters.
            Try
                Dim Subject As String = "SetLyncSubscriptionResources: Error while updating Skype4B subscription resources. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "SetLyncSubscriptionResources: Error while updating Skype4B subscription resources. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Returned with code AuthenticationFailure and status False, so callers read the
            ' outcome from the response instead of catching an exception.
            Return New ResponseArguments("Set Subscription Resources", ResponseCodes.AuthenticationFailure, _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function
    ''' <summary>
    ''' Writes the DID specification from the supplied DIDSet list, with the same sanitize, check,
    ''' exception mapping and audit steps as SetLyncSubscriptionResources.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B Subscription DID specification")>
    <SoapHeader("MPHeader")>
    Public Function SetLyncSubscriptionDIDSpecification(HostingId As Integer, DIDSets As List(Of DIDSet)) As ResponseArguments
        ' SetSubscriptionDIDSpecification receives the value that SanitizeObj returned, not the
        ' raw request object.
        DIDSets = Utility.SanitizeObj(DIDSets)

        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lm As LyncManagement
            Dim response As ResponseArguments

            ' Only the operation name string differs from the resources setter, so keep the catch
            ' order and the nested audit Try the same when changing either one.
            Try
                lm = New LyncManagement(MPHeader.CompanyId, HostingId)
                lm.SetSubscriptionDIDSpecification(DIDSets)
                response = New ResponseArguments("Set Subscription DID specification", ResponseCodes.Success, "Operation was successfull.", True)
                Try
                    Dim Subject As String = "SetLyncSubscriptionDIDSpecification: Skype4B subscription DID specification updated successfully."
                    Dim Description As String = "SetLyncSubscriptionDIDSpecification: Skype4B subscription DID specification updated successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
                Catch ex1 As Exception
                End Try
            Catch ex0 As System.ArgumentNullException
                ' The mapping matches the other setters: a null argument becomes
                ' CrucialParameterMissing, other argument errors become InvalidParameter, and
                ' anything else becomes UnhandledException.
                response = New ResponseArguments("Set Subscription DID specification", ResponseCodes.CrucialParameterMissing, ex0.Message, False)
            Catch ex0 As System.ArgumentOutOfRangeException
                response = New ResponseArguments("Set Subscription DID specification", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex0 As System.ArgumentException
                response = New ResponseArguments("Set Subscription DID specification", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex As Exception
                response = New ResponseArguments("Set Subscription DID specification", ResponseCodes.UnhandledException, ex.Message, False)
            End Try

            ' The failure audit text reuses response.ResponseMessage, so the exception message
            ' written here is the same one the caller receives.
            If response.ResponseCode <> ResponseCodes.Success Or Not response.ResponseStatus Then
                Try
                    Dim Subject As String = "SetLyncSubscriptionDIDSpecification: Error while updating Skype4B subscription DID specification. Parameters: Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage
                    Dim Description As String = "SetLyncSubscriptionDIDSpecification: Error while updating Skype4B subscription DID specification. Parameters: HostingId=" & HostingId & ", Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return response
        Else
            Try
                Dim Subject As String = "SetLyncSubscriptionDIDSpecification: Error while updating Skype4B subscription DID specification. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "SetLyncSubscriptionDIDSpecification: Error while updating Skype4B subscription DID specification. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return New ResponseArguments("Set Subscription DID specification", ResponseCodes.AuthenticationFailure, _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function
    ''' <summary>
    ''' Writes a Policies object for the hosting. The parameter has the same Policies type that
    ''' GetLyncSubscriptionPolicies returns.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B Subscription Policies")>
    <SoapHeader("MPHeader")>
    Public Function SetLyncSubscriptionPolicies(HostingId As Integer, Policies As Hosting.ServiceMangement.Policies) As ResponseArguments
        ' A single object rather than a list is sanitized here; SanitizeObj gets the parameter as
        ' typed, and its result is assigned back before use.
        Policies = Utility.SanitizeObj(Policies)

        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lm As LyncManagement
            Dim response As ResponseArguments

            Try
                lm = New LyncManagement(MPHeader.CompanyId, HostingId)
                lm.SetSubscriptionPolicies(Policies)
                ' Success is recorded only once SetSubscriptionPolicies has returned without an
                ' exception.
                response = New ResponseArguments("Set Subscription Policies", ResponseCodes.Success, "Operation was successfull.", True)
                Try
                    Dim Subject As String = "SetLyncSubscriptionPolicies: Skype4B subscription policies updated successfully."
                    Dim Description As String = "SetLyncSubscriptionPolicies: Skype4B subscription policies updated successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Success, AuditAccount, Nothing)
                Catch ex1 As Exception
                End Try
            Catch ex0 As System.ArgumentNullException
                response = New ResponseArguments("Set Subscription Policies", ResponseCodes.CrucialParameterMissing, ex0.Message, False)
            Catch ex0 As System.ArgumentOutOfRangeException
                response = New ResponseArguments("Set Subscription Policies", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex0 As System.ArgumentException
                response = New ResponseArguments("Set Subscription Policies", ResponseCodes.InvalidParameter, ex0.Message, False)
            Catch ex As Exception
                ' The UnhandledException response carries ex.Message to the client as it is.
                response = New ResponseArguments("Set Subscription Policies", ResponseCodes.UnhandledException, ex.Message, False)
            End Try

            ' The same failure test as the other setters, so a response with code Success but
            ' status False would still be audited as a failure.
            If response.ResponseCode <> ResponseCodes.Success Or Not response.ResponseStatus Then
                Try
                    Dim Subject As String = "SetLyncSubscriptionPolicies: Error while updating Skype4B subscription policies. Parameters: Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage
                    Dim Description As String = "SetLyncSubscriptionPolicies: Error while updating Skype4B subscription policies. Parameters: HostingId=" & HostingId & ", Reason=" & response.ResponseCode.ToString() & " " & response.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return response
        Else
            Try
                Dim Subject As String = "SetLyncSubscriptionPolicies: Error while updating Skype4B subscription policies. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "SetLyncSubscriptionPolicies: Error while updating Skype4B subscription policies. Parameters: Reason=" & ResponseCodes.AuthenticationFailure.ToString() & " " & _
                                       "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Hosting, EventItem.HostingUpdate, Subject, Description, ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' As in the other setters, an authentication failure is a normal return with status
            ' False rather than an exception.
            Return New ResponseArguments("Set Subscription Policies", ResponseCodes.AuthenticationFailure, _
                                        "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

#End Region

End Class
