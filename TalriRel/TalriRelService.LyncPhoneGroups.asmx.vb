' Exposes SOAP web methods that add or delete phone numbers in a Skype4B phone group, delete a
' group, and list a company's groups or fetch one customer's group. Every method first requires
' the SOAP header to be present and Validate() to return True; otherwise it writes an error audit
' entry and either returns an AuthenticationFailure response or throws. The three modifying
' methods load the group by id, act only if its CompanyId equals the header's CompanyId, and turn
' exceptions into ResponseArguments codes. Each outcome is then recorded through
' SystemSettings.InsertAuditLog, as Info on success or Error otherwise.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.DBCore


Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Lync Numbers"

    ''' <summary>
    ''' Adds the given numbers to an existing group once the caller is authenticated and the group
    ''' is shown to belong to the caller's company. Errors come back inside the ResponseArguments
    ''' result and are not thrown. EnableSession makes session state available, and SoapHeader binds
    ''' the incoming header to the MPHeader member.
    ''' </summary>
    <WebMethodAttribute(EnableSession:=True, Description:=" Public Web-Method to add Phone numbers in Skype4B group")>
    <SoapHeader("MPHeader")>
    Public Function AddLyncPhoneNumbers(ByVal PhoneGroupId As Integer, ByVal PhoneNumbers As List(Of RendaVik.TalriRel.DataModels.OCS.OCSPhoneNumber)) As ResponseArguments
        ' The list is replaced by the value SanitizeObj returns before anything reads it, so all
        ' later steps, including AddPhoneNumbers, see only that returned value.
        PhoneNumbers = RendaVik.TalriRel.Utility.Utility.SanitizeObj(PhoneNumbers)
        Dim ResponseMessage As ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when a header was actually sent; a
        ' missing header goes straight to the authentication-failure branch.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Try
                Dim phoneGroup As New RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup
                ' The new instance exists only to call GetPhoneGroupByGroupId; the variable is
                ' then replaced by the group that call returns, and the ownership check reads that
                ' returned group.
                phoneGroup = phoneGroup.GetPhoneGroupByGroupId(PhoneGroupId)
                ' Ownership guard: a caller can change only groups whose CompanyId matches the
                ' header's. For example, group 15 owned by company 7 requested with header
                ' CompanyId 9 produces InvalidGroupId and no change. If the lookup returns
                ' Nothing, reading CompanyId raises NullReferenceException, which the last Catch
                ' maps to ExceptionOccured.
                If phoneGroup.CompanyId = MPHeader.CompanyId Then
                    phoneGroup.AddPhoneNumbers(PhoneGroupId, PhoneNumbers)
                    ResponseMessage = New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.Success, "Operation was successfull.", True)
                Else
                    ' The mismatch response uses its own operation title, so callers see "Validate
                    ' phone group company" here rather than the add title.
                    ResponseMessage = New ResponseArguments("Validate phone group company", ResponseCodes.InvalidGroupId, "Invalid phone group, record does not belong to current company.", False)
                End If
                ' ResponseStatus is True only on the success branch, so only a completed add
                ' writes the Info audit entry with the group, company, employee and API user.
                If ResponseMessage.ResponseStatus Then
                    ' Any failure while writing the audit entry is caught and dropped, so logging
                    ' can never change or replace the response already built.
                    Try
                        Dim SummaryText As String = "AddLyncPhoneNumbers: Skype4B Phone numbers added successfully."
                        Dim sb As New System.Text.StringBuilder
                        sb.Append("AddLyncPhoneNumbers: Skype4B Phone numbers added successfully. Parameters: ")
                        sb.Append("PhoneGroupId=" & PhoneGroupId.ToString() & ", ")
                        sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                        sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                        sb.Append("APIUserName=" & MPHeader.UserName)
                        SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BNumberAddition, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Info, AuditAccount, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As ArgumentNullException
                ' ArgumentNullException and ArgumentOutOfRangeException both derive from
                ' ArgumentException, so their handlers must come before the general
                ' ArgumentException handler or they would never be reached.
                ResponseMessage = New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.NullErrorOccured, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                ' An out-of-range argument raised by the lookup or the add is reported as
                ' InvalidGroupId, with the exception's own message as the response text.
                ResponseMessage = New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As ArgumentException
                ' Any other argument error is also mapped to InvalidGroupId, so callers cannot
                ' tell it apart from the out-of-range case by code alone.
                ResponseMessage = New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As Exception
                ' Every remaining exception becomes ExceptionOccured with its message, so the
                ' method returns a response instead of letting the exception reach the SOAP
                ' caller.
                ResponseMessage = New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.ExceptionOccured, ex.Message, False)
            End Try

            ' Any non-success outcome writes an Error audit entry. For example, the ownership
            ' mismatch gives code InvalidGroupId with status False, so both tests are true. A
            ' success gives Success with True, so neither test holds and only the Info entry from
            ' above exists.
            If ResponseMessage.ResponseCode <> ResponseCodes.Success Or Not ResponseMessage.ResponseStatus Then
                Try
                    ' The summary and detail both embed the response code name and message, so the
                    ' audit entry records why the call failed, including any exception text caught
                    ' above.
                    Dim SummaryText As String = "AddLyncPhoneNumbers: Error while adding Skype4B Phone numbers. Parameters: " & "Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("AddLyncPhoneNumbers: Error while adding Skype4B Phone numbers. Parameters: ")
                    sb.Append("Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage & ", ")
                    sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                    sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                    sb.Append("APIUserName=" & MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BNumberAddition, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            ' The same response object that drove the audit decision is returned, so the logged
            ' reason always matches what the caller receives.
            Return ResponseMessage
        Else
            ' This branch may run with MPHeader set to Nothing, so the entry records only the
            ' failure reason and never reads CompanyId, EmployeeId or UserName from the header.
            Try
                Dim SummaryText As String = "AddLyncPhoneNumbers: Error while adding Skype4B Phone numbers. Parameters: " & "Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim sb As New System.Text.StringBuilder
                sb.Append("AddLyncPhoneNumbers: Error while adding Skype4B Phone numbers. Parameters: ")
                sb.Append("Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BNumberAddition, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' Authentication failure is reported as a normal response with status False rather
            ' than as an exception, unlike the two Get methods below.
            Dim message As New ResponseArguments("Add Skype4B Phone Numbers", ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            Return message
        End If
    End Function

    ''' <summary>
    ''' Deletes a whole phone group. It follows the same sequence as AddLyncPhoneNumbers: header and
    ''' Validate() check, group lookup, company ownership check, exception-to-code mapping, then an
    ''' Info or Error audit entry.
    ''' </summary>
    <WebMethodAttribute(EnableSession:=True, Description:=" Public Web-Method to Delete Skype4B Phone Group")>
    <SoapHeader("MPHeader")>
    Public Function DeleteLyncPhoneGroup(ByVal PhoneGroupId As Integer) As ResponseArguments
        Dim ResponseMessage As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Try
                Dim phoneGroup As New RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup
                phoneGroup = phoneGroup.GetPhoneGroupByGroupId(PhoneGroupId)
                ' DeletePhoneGroup runs only after the loaded group's CompanyId matches the
                ' caller's, so a group id from another company is refused before anything is
                ' deleted.
                If phoneGroup.CompanyId = MPHeader.CompanyId Then
                    phoneGroup.DeletePhoneGroup(PhoneGroupId)
                    ResponseMessage = New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.Success, "Operation was successfull.", True)
                Else
                    ResponseMessage = New ResponseArguments("Validate phone group company", ResponseCodes.InvalidGroupId, "Invalid phone group, record does not belong to current company.", False)
                End If
                If ResponseMessage.ResponseStatus Then
                    ' A logging failure is ignored here as well, so a group that was already
                    ' deleted is still reported as Success.
                    Try
                        Dim SummaryText As String = "DeleteLyncPhoneGroup: Skype4B Phone group deleted successfully."
                        Dim sb As New System.Text.StringBuilder
                        sb.Append("DeleteLyncPhoneGroup: Skype4B Phone group deleted successfully. Parameters: ")
                        sb.Append("PhoneGroupId=" & PhoneGroupId.ToString() & ", ")
                        sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                        sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                        sb.Append("APIUserName=" & MPHeader.UserName)
                        SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Info, AuditAccount, Nothing)
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As ArgumentNullException
                ' The same catch order and code mapping as in AddLyncPhoneNumbers apply: null
                ' argument gives NullErrorOccured, any other argument error gives InvalidGroupId,
                ' everything else gives ExceptionOccured.
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.NullErrorOccured, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As ArgumentException
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As Exception
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.ExceptionOccured, ex.Message, False)
            End Try

            ' Reached after both the success and failure paths; only a response that is not
            ' Success, or has status False, writes the Error entry.
            If ResponseMessage.ResponseCode <> ResponseCodes.Success Or Not ResponseMessage.ResponseStatus Then
                Try
                    Dim SummaryText As String = "DeleteLyncPhoneGroup: Error while deleting Skype4B Phone group. Parameters: " & "Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("DeleteLyncPhoneGroup: Error while deleting Skype4B Phone group. Parameters: ")
                    sb.Append("Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage & ", ")
                    sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                    sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                    sb.Append("APIUserName=" & MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return ResponseMessage
        Else
            ' Header fields are left out of this entry because MPHeader may be Nothing when
            ' authentication fails.
            Try
                Dim SummaryText As String = "DeleteLyncPhoneGroup: Error while deleting Skype4B Phone group. Parameters: " & "Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim sb As New System.Text.StringBuilder
                sb.Append("DeleteLyncPhoneGroup: Error while deleting Skype4B Phone group. Parameters: ")
                sb.Append("Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Dim message As New ResponseArguments("Delete Skype4B Phone Group", ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            Return message
        End If
    End Function

    ''' <summary>
    ''' Removes the listed numbers from a group, with the same authentication, ownership,
    ''' error-mapping and audit sequence as the add method.
    ''' </summary>
    <WebMethodAttribute(EnableSession:=True, Description:=" Public Web-Method to Delete Skype4B Phone Numbers")>
    <SoapHeader("MPHeader")>
    Public Function DeleteLyncPhoneNumbers(ByVal PhoneGroupId As Integer, ByVal NumbersToDelete As List(Of RendaVik.TalriRel.DataModels.OCS.OCSPhoneNumber)) As ResponseArguments
        ' The list is reassigned from SanitizeObj before the group is loaded, so
        ' DeletePhoneNumbers receives only the returned value.
        NumbersToDelete = RendaVik.TalriRel.Utility.Utility.SanitizeObj(NumbersToDelete)
        Dim ResponseMessage As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Try
                Dim phoneGroup As New RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup
                phoneGroup = phoneGroup.GetPhoneGroupByGroupId(PhoneGroupId)
                ' If the group belongs to another company, no numbers are removed and the caller
                ' gets InvalidGroupId with status False.
                If phoneGroup.CompanyId = MPHeader.CompanyId Then
                    phoneGroup.DeletePhoneNumbers(PhoneGroupId, NumbersToDelete)
                    ResponseMessage = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.Success, "Operation was successfull.", True)
                Else
                    ResponseMessage = New ResponseArguments("Validate phone group company", ResponseCodes.InvalidGroupId, "Invalid phone group, record does not belong to current company.", False)
                End If
                ' The Info entry records the group, company, employee and API user, but not the
                ' individual numbers that were removed.
                If ResponseMessage.ResponseStatus Then
                    Try
                        Dim SummaryText As String = "DeleteLyncPhoneNumbers: Skype4B Phone numbers deleted successfully."
                        Dim sb As New System.Text.StringBuilder
                        sb.Append("DeleteLyncPhoneNumbers: Skype4B Phone number deleted successfully. Parameters: ")
                        sb.Append("PhoneGroupId=" & PhoneGroupId.ToString() & ", ")
                        sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                        sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                        sb.Append("APIUserName=" & MPHeader.UserName)
                        SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Info, AuditAccount, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As ArgumentNullException
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.NullErrorOccured, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As ArgumentException
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.InvalidGroupId, ex.Message, False)
            Catch ex As Exception
                ResponseMessage = New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.ExceptionOccured, ex.Message, False)
            End Try

            ' For example, an ArgumentNullException raised while deleting yields NullErrorOccured
            ' with status False, so an Error entry is written that holds the exception message.
            If ResponseMessage.ResponseCode <> ResponseCodes.Success Or Not ResponseMessage.ResponseStatus Then
                Try
                    Dim SummaryText As String = "DeleteLyncPhoneNumbers: Error while deleting Skype4B Phone numbers. Parameters: " & "Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("DeleteLyncPhoneNumbers: Error while deleting Skype4B Phone numbers. Parameters: ")
                    sb.Append("Reason=" & ResponseMessage.ResponseCode.ToString() & " " & ResponseMessage.ResponseMessage & ", ")
                    sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                    sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                    sb.Append("APIUserName=" & MPHeader.UserName)
                    SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return ResponseMessage
        Else
            ' The authentication-failure entry is written before the response is built; any error
            ' while logging is dropped, so the AuthenticationFailure response is still returned.
            Try
                Dim SummaryText As String = "DeleteLyncPhoneNumbers: Error while deleting Skype4B Phone numbers. Parameters: " & "Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim sb As New System.Text.StringBuilder
                sb.Append("DeleteLyncPhoneNumbers: Error while deleting Skype4B Phone numbers. Parameters: ")
                sb.Append("Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupDeletion, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Dim message As New ResponseArguments("Delete Skype4B Phone Numbers", ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            Return message
        End If
    End Function

    ''' <summary>
    ''' Returns the phone groups of the caller's own company. Because the return type is a list and
    ''' not a ResponseArguments, a failed authentication is signalled by throwing instead of by a
    ''' response code.
    ''' </summary>
    <WebMethodAttribute(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Phone Groups")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncPhoneGroups() As List(Of RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup)
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim phoneGroup As New RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup
            Dim PhoneGroups As List(Of RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup)
            ' The query is scoped by the header's CompanyId, so no separate ownership check is
            ' needed. There is no Try around this call, so any exception it raises propagates to
            ' the web service runtime and no Error audit entry is written.
            PhoneGroups = phoneGroup.GetPhoneGroups(MPHeader.CompanyId)
            ' The Info audit entry is written only after the groups were fetched without an
            ' exception, and a logging failure does not stop the list from being returned.
            Try
                Dim SummaryText As String = "GetLyncPhoneGroups: Skype4B Phone groups fetched successfully."
                Dim sb As New System.Text.StringBuilder
                sb.Append("GetLyncPhoneGroups: Skype4B Phone groups fetched successfully. Parameters: ")
                sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                sb.Append("APIUserName=" & MPHeader.UserName)
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupRetrieval, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Info, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Return PhoneGroups
        Else
            Try
                Dim SummaryText As String = "GetLyncPhoneGroups: Error while getting Skype4B Phone groups. Parameters: " & "Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim sb As New System.Text.StringBuilder
                sb.Append("GetLyncPhoneGroups: Error while getting Skype4B Phone groups. Parameters: ")
                sb.Append("Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupRetrieval, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The Error entry above is written first, then the exception message combines the
            ' AuthenticationFailure code name with the fixed reason text.
            Throw New AuthenticationException(Constants.ResponseCodes.AuthenticationFailure.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Returns the group for one customer within the caller's company. It throws on authentication
    ''' failure, in the same way as GetLyncPhoneGroups.
    ''' </summary>
    <WebMethodAttribute(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Phone Group of Customer")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncPhoneGroup(ByVal CustomerId As Integer) As Hosting.ServiceMangement.PhoneGroup
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim phoneGroup As New RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.PhoneGroup
            Dim PhoneGroups As Hosting.ServiceMangement.PhoneGroup
            ' Both the header's CompanyId and the requested CustomerId go to GetPhoneGroup, so the
            ' lookup is confined to the caller's company rather than being checked afterwards.
            PhoneGroups = phoneGroup.GetPhoneGroup(MPHeader.CompanyId, CustomerId)
            Try
                Dim SummaryText As String = "GetLyncPhoneGroup: Skype4B Phone group of customer fetched successfully."
                Dim sb As New System.Text.StringBuilder
                sb.Append("GetLyncPhoneGroup: Skype4B Phone group of customer fetched successfully. Parameters: ")
                ' The detail text includes the requested CustomerId, so the audit entry shows
                ' which customer was queried.
                sb.Append("CustomerId=" & CustomerId.ToString() & ", ")
                sb.Append("CompanyId=" & MPHeader.CompanyId.ToString() & ", ")
                sb.Append("EmployeeId=" & MPHeader.EmployeeId.ToString() & ", ")
                sb.Append("APIUserName=" & MPHeader.UserName)
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupRetrieval, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Info, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' Whatever GetPhoneGroup returns is passed back unchanged; this method applies no
            ' further check or transformation.
            Return PhoneGroups
        Else
            Try
                ' As in the other failure branches, only the reason is logged, because the header
                ' may be absent.
                Dim SummaryText As String = "GetLyncPhoneGroup: Error while getting Skype4B Phone group of customer. Parameters: " & "Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim sb As New System.Text.StringBuilder
                sb.Append("GetLyncPhoneGroup: Error while getting Skype4B Phone group of customer. Parameters: ")
                sb.Append("Reason=" & Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.")
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lync, RendaVik.TalriRel.Utility.Constants.EventItem.Skype4BGroupRetrieval, SummaryText, sb.ToString(), RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The throw comes after the audit attempt, so the failed call is recorded whether or
            ' not the logging itself succeeded.
            Throw New AuthenticationException(Constants.ResponseCodes.AuthenticationFailure.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
