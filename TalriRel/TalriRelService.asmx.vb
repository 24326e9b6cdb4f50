' Exposes four authenticated web methods that read a hosting job's status, add a phone group, and
' add or remove phone numbers in an available pool, each handing the work to a
' Hosting.ServiceMangement object. Every method follows the same sequence: sanitize the input
' (except GetJobStatus), require a MPHeader SOAP header and a passing Validate() call, run the
' operation, turn any exception into a ResponseArguments code, and write an audit entry for
' success or failure. MPHeader, Validate and AuditAccount are shared members of the partial class.
' Audit-log errors are always swallowed so they never change the returned response.
#Region " Imports "

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web
Imports RendaVik.TalriRel
Imports System.Web.Mail
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.Utility.Helper
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Imports RendaVik.TalriRel.DataModels.OCS
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports Utility = RendaVik.TalriRel.Utility

#End Region

<System.Web.Script.Services.ScriptService(),
System.Web.Services.WebService(Namespace:="http://rendavik.com/"),
System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region " Member Variables "

    ''' <summary>
    ''' Built once when the service instance is constructed, so the date is the day the instance was
    ''' created. The trailing backslash is trimmed from the log folder because the format string
    ''' adds its own, so a folder ending in "\" does not produce a double separator. A folder
    ''' "C:\Logs\" yields "C:\Logs\WHMCS Operations Log-" followed by the day, abbreviated month and
    ''' four-digit year, then ".log".
    ''' </summary>
    Dim WHMCSLogFile As String = String.Format("{0}\WHMCS Operations Log-{1:dd-MMM-yyyy}.log", Utility.Utility.GetLogFolder().TrimEnd("\"), DateTime.Today)

#End Region

#Region " Lync Web Methods "

    ''' <summary>
    ''' Returns the status text of one job for a hosting record owned by the header's company,
    ''' embedded in the success message rather than in a separate field.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Job Status."), System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetJobStatus(ByVal HostingId As Integer, ByVal JobId As String) As ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when a header was sent. This also keeps
        ' MPHeader.CompanyId and the other header fields from being read on a null header in the
        ' branch below.
        If (Not MPHeader Is Nothing) AndAlso Validate() Then
            Dim res As ResponseArguments
            Try
                ' The company comes from the authenticated header, not from the caller, and
                ' HostingId is passed as given. An exception from this constructor falls into the
                ' same catch clauses as one from GetJobStatus.
                Dim obj As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)

                'To get group Job status 
                Dim objstatus As String = obj.GetJobStatus(JobId)
                ' The job status is concatenated into the message text. A null status yields an
                ' empty suffix, because VB's & operator treats Nothing as an empty string.
                res = New ResponseArguments("Get Job Status", ResponseCodes.Success, "Operation was successfull. Job Status: " & objstatus, True)
                ' Nested Try so a failing audit insert cannot overwrite the success response
                ' already stored in res.
                Try
                    Dim s1 As String = "GetJobStatus: Group job status fetched successfully."
                    Dim s2 As String = "GetJobStatus: Group job status fetched successfully. Parameters: JobId=" & JobId & ", HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' s1 is the short audit text and s2 the detailed one with request parameters.
                    ' Both are passed with ResponseType.Success.
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Payments, EventItem.GetPaymentStatus, s1, s2, ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex1 As ArgumentNullException
                ' ArgumentNullException and ArgumentOutOfRangeException both derive from
                ' ArgumentException, so they must be caught before it. Moving the
                ' ArgumentException clause up would report a null argument as InvalidValue instead
                ' of MissingArgument.
                res = New ResponseArguments("Get Job Status", ResponseCodes.MissingArgument, ex1.Message, False)
            Catch aoe As ArgumentOutOfRangeException
                res = New ResponseArguments("Get Job Status", ResponseCodes.InvalidValue, aoe.Message, False)
            Catch ae As ArgumentException
                res = New ResponseArguments("Get Job Status", ResponseCodes.InvalidValue, ae.Message, False)
            Catch ex As Exception
                ' Any other exception becomes GeneralFailure, and its raw message is returned to
                ' the client.
                res = New ResponseArguments("Get Job Status", ResponseCodes.GeneralFailure, ex.Message, False)
            End Try
            ' Uses Or, not OrElse, so both operands are evaluated, which is harmless here. Every
            ' catch path sets the status to False and a non-success code, so each caught exception
            ' reaches this block. For example, GeneralFailure with status False is logged as Fail.
            If res.ResponseCode <> ResponseCodes.Success Or Not res.ResponseStatus Then
                Try
                    ' The reason is the response code name followed by the exception message, so
                    ' the audit entry records which catch clause handled the error.
                    Dim s1 As String = "GetJobStatus: Error in getting group job status. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage
                    Dim s2 As String = "GetJobStatus: Error in getting group job status. Parameters: JobId=" & JobId & ", HostingId=" & HostingId & ", Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Payments, EventItem.GetPaymentStatus, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            ' Every path through the Try assigns res before this line, and the audit Try blocks
            ' cannot clear it.
            Return res
        Else
            ' Authentication-failure branch: the audit text omits header fields because MPHeader
            ' may be Nothing here. Both s1 and s2 therefore carry the same fixed message.
            Try
                Dim s1 As String = "GetJobStatus: Error in getting group job status. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim s2 As String = "GetJobStatus: Error in getting group job status. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.Payments, EventItem.GetPaymentStatus, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The fixed message covers credentials, client IP and API status together, because
            ' Validate() returns only a Boolean.
            Return New ResponseArguments("Get Job Status", ResponseCodes.AuthenticationFail, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''<Summary>
    '' Lync Web Services using to add the Lync phone GRoup.
    '' </Summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Add Skype4B Phone Group."), System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function AddLyncPhoneGroup(ByVal PhoneGroup As Hosting.ServiceMangement.PhoneGroup) As ResponseArguments
        ' Sanitization runs before authentication, and the returned object replaces the parameter.
        ' Everything below therefore works on the sanitized copy.
        PhoneGroup = Utility.SanitizeObj(PhoneGroup)

        If (Not MPHeader Is Nothing) AndAlso Validate() Then
            Dim res As ResponseArguments
            Try
                ' AddPhoneGroup is called on the incoming object itself, which is also passed as
                ' the first argument, together with the authenticated company. If PhoneGroup is
                ' Nothing, the call raises NullReferenceException, which is reported as
                ' GeneralFailure rather than MissingArgument.
                PhoneGroup.AddPhoneGroup(PhoneGroup, MPHeader.CompanyId)

                ' The success response carries no data from the operation, only the fixed message
                ' and a True status.
                res = New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.Success, "Operation was successfull.", True)
                Try
                    Dim s1 As String = "AddLyncPhoneGroup: Skype4B Phone group added successfully."
                    Dim s2 As String = "AddLyncPhoneGroup: Skype4B Phone group added successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    ' Audit entries for this method use the UC_Management group and the
                    ' AddLyncPhoneGroup item, for both the success and failure records.
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex1 As ArgumentNullException
                res = New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.MissingArgument, ex1.Message, False)
            Catch aoe As ArgumentOutOfRangeException
                res = New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.InvalidValue, aoe.Message, False)
            Catch ae As ArgumentException
                res = New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.InvalidValue, ae.Message, False)
            Catch ex As Exception
                res = New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.GeneralFailure, ex.Message, False)
            End Try
            ' Reached for every caught exception, because each catch sets a non-success code with
            ' status False.
            If res.ResponseCode <> ResponseCodes.Success Or Not res.ResponseStatus Then
                Try
                    Dim s1 As String = "AddLyncPhoneGroup: Error while adding Skype4B Phone group. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage
                    Dim s2 As String = "AddLyncPhoneGroup: Error while adding Skype4B Phone group. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return res
        Else
            Try
                Dim s1 As String = "AddLyncPhoneGroup: Error while adding Skype4B Phone group. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim s2 As String = "AddLyncPhoneGroup: Error while adding Skype4B Phone group. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                ' Written even when no header was sent, so unauthenticated attempts also leave an
                ' audit trail.
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return New ResponseArguments("Add Skype4B Phone Group", ResponseCodes.AuthenticationFail, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)

        End If
    End Function

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to add phone numbers to provider pool"), System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function AddPhoneNumbersToAvailablePool(ByVal PhoneNumbers As List(Of OCSPhoneNumber)) As ResponseArguments
        ' The list is sanitized before the header check, the same as in AddLyncPhoneGroup.
        ' Sanitization happens even for requests that then fail authentication.
        PhoneNumbers = Utility.SanitizeObj(PhoneNumbers)

        If (Not MPHeader Is Nothing) AndAlso Validate() Then
            Dim res As ResponseArguments
            Try
                ' A fresh PhoneGroup is created only to call the pool method. Unlike
                ' AddLyncPhoneGroup, no company id is passed, so the pool change does not depend
                ' on MPHeader.CompanyId. How a null or empty list is handled is decided inside
                ' AddPhoneNumbersToAvailablePool.
                Dim objOrder = New Hosting.ServiceMangement.PhoneGroup()
                objOrder.AddPhoneNumbersToAvailablePool(PhoneNumbers)

                res = New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.Success, "Operation was successfull.", True)
                Try
                    Dim s1 As String = "AddPhoneNumbersToAvailablePool: Skype4B Phone numbers added successfully."
                    Dim s2 As String = "AddPhoneNumbersToAvailablePool: Skype4B Phone numbers added successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    ' This method shares the audit event item AddLyncPhoneGroup, so its audit
                    ' entries are told apart only by the s1/s2 text prefix.
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex1 As ArgumentNullException
                res = New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.MissingArgument, ex1.Message, False)
            Catch aoe As ArgumentOutOfRangeException
                res = New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.InvalidValue, aoe.Message, False)
            Catch ae As ArgumentException
                res = New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.InvalidValue, ae.Message, False)
            Catch ex As Exception
                res = New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.GeneralFailure, ex.Message, False)
            End Try
            ' Same failure test as the other methods: any non-success code or a False status
            ' triggers a Fail audit entry.
            If res.ResponseCode <> ResponseCodes.Success Or Not res.ResponseStatus Then
                Try
                    Dim s1 As String = "AddPhoneNumbersToAvailablePool: Error while adding Skype4B Phone numbers. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage
                    Dim s2 As String = "AddPhoneNumbersToAvailablePool: Error while adding Skype4B Phone numbers. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return res

        Else
            Try
                Dim s1 As String = "AddPhoneNumbersToAvailablePool: Error while adding Skype4B Phone numbers. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim s2 As String = "AddPhoneNumbersToAvailablePool: Error while adding Skype4B Phone numbers. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.AddLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The authentication-failure response uses the operation name "Add Phone Numbers to
            ' Available pool", matching the name used on the success and error paths.
            Return New ResponseArguments("Add Phone Numbers to Available pool", ResponseCodes.AuthenticationFail, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)

        End If
    End Function

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Delete Phone Numbers from Provider pool"), System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function DeletePhoneNumbersFromProviderPool(ByVal NumbersToDelete As List(Of OCSPhoneNumber)) As ResponseArguments
        ' The deletion list is sanitized before authentication, and the sanitized copy is what
        ' gets deleted.
        NumbersToDelete = Utility.SanitizeObj(NumbersToDelete)

        If (Not MPHeader Is Nothing) AndAlso Validate() Then
            Dim res As ResponseArguments
            Try
                Dim objOrder = New Hosting.ServiceMangement.PhoneGroup()
                ' Deletion runs against the available pool with no company id, mirroring the add
                ' method. Any exception it raises is mapped by the catch clauses below.
                objOrder.DeletePhoneNumbersFromAvailablePool(NumbersToDelete)

                res = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.Success, "Operation was successfull.", True)
                Try
                    Dim s1 As String = "DeletePhoneNumbersFromAvailablePool: Skype4B Phone numbers deleted successfully."
                    ' The detailed text uses the singular "number" while s1 uses "numbers". Audit
                    ' searches on exact text must allow for both forms.
                    Dim s2 As String = "DeletePhoneNumbersFromAvailablePool: Skype4B Phone number deleted successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    ' Deletion entries use the DeleteLyncPhoneGroup item, for both successful and
                    ' failed deletions.
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.DeleteLyncPhoneGroup, s1, s2, ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            Catch ex1 As ArgumentNullException
                res = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.MissingArgument, ex1.Message, False)
            Catch aoe As ArgumentOutOfRangeException
                res = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.InvalidValue, aoe.Message, False)
            Catch ae As ArgumentException
                res = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.InvalidValue, ae.Message, False)
            Catch ex As Exception
                res = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.GeneralFailure, ex.Message, False)
            End Try
            ' The error audit records the response code name and the exception message, the same
            ' as in the other three methods.
            If res.ResponseCode <> ResponseCodes.Success Or Not res.ResponseStatus Then
                Try
                    Dim s1 As String = "DeletePhoneNumbersFromAvailablePool: Error while deleting Skype4B Phone numbers. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage
                    Dim s2 As String = "DeletePhoneNumbersFromAvailablePool: Error while deleting Skype4B Phone numbers. Parameters: Reason=" & res.ResponseCode.ToString() & " " & res.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.DeleteLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            ' The response is returned whether or not the error audit insert succeeded.
            Return res

        Else
            Try
                Dim s1 As String = "DeletePhoneNumbersFromAvailablePool: Error while deleting Skype4B Phone numbers. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim s2 As String = "DeletePhoneNumbersFromAvailablePool: Error while deleting Skype4B Phone numbers. Parameters: Reason=" & ResponseCodes.AuthenticationFail.ToString() & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.UC_Management, EventItem.DeleteLyncPhoneGroup, s1, s2, ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The unauthenticated response uses the same operation name as the success and error
            ' paths, so clients can match it by name.
            Return New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.AuthenticationFail, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)

        End If
    End Function


#End Region

End Class
