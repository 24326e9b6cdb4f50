' Exposes four SOAP web methods that bulk-add users, edit a user, set a user's password and remove
' a user for one hosting subscription. Each one hands the real work to a LyncManagement built from
' the header's CompanyId and the caller's HostingId. All four follow the same sequence: sanitize
' object input, require the MPHeader SOAP header and a passing Validate(), run the operation in a
' Try that maps exception types to response codes, write an audit entry, and return a
' ResponseArguments. Each audit write sits in its own Try so that a logging failure never changes
' the response the client gets.
Imports System.Web.Services
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports Utility = RendaVik.TalriRel.Utility


  Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region " Platform Setup - Skype4B"

#Region "    Username LYnc  "

#Region " Lync Users "

    ''' <summary>
    ''' SoapHeader binds the incoming MPHeader to the class member; when a client sends no such
    ''' header the member stays Nothing and the request takes the authentication-failure branch.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Add Skype4B Users in Bulk")>
    <SoapHeader("MPHeader")>
    Public Function AddLyncBulkUsers(HostingId As Integer, ByVal BLUsers As List(Of LyncUser)) As ResponseArguments
      ' Sanitizing happens before the authentication check, and the returned list replaces the
      ' parameter, so everything below, including the manager call, works on the sanitized value.
      BLUsers = Utility.Utility.SanitizeObj(BLUsers)
      ' AndAlso short-circuits, so Validate() runs only when a header is present; if either check
      ' fails, the Else branch returns NoAuthentication without ever building a LyncManagement.
      If MPHeader IsNot Nothing AndAlso Validate() Then
        ' Left unassigned on purpose: the success path and every Catch assign it, so it is never
        ' Nothing by the time the failure check below reads it.
        Dim ResponseArgs As ResponseArguments
        Try
          ' The manager is scoped to the company id from the authenticated header and the hosting
          ' id from the request; both are fixed for the life of this call.
          Dim EM As New LyncManagement(MPHeader.CompanyId, HostingId)
          ' Only this method returns a payload: the status string from AddBulkLyncUser is passed
          ' as the fifth response argument, and the other three methods return none.
          Dim status As String = EM.AddBulkLyncUser(BLUsers)
          ' A success needs both SuccessCode and a True status, because the check after the Try
          ' treats either mismatch as a failure.
          ResponseArgs = New ResponseArguments("Add Bulk Skype4B Users", Constants.ResponseCodes.SuccessCode, "Operation was successfull.", True, status)
          'Insert Audit Log
          Try
            Dim objEvent As String = "AddLyncBulkUsers: Skype4B bulk user added in current subscription successfully."
            ' Notes record the hosting id and caller identity from the header, but none of the
            ' submitted user data.
            Dim objNotes As String = "AddLyncBulkUsers: Skype4B bulk user added in current subscription successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            ' Any exception from the audit write is swallowed by the inner Catch, so it never
            ' reaches the outer handlers and the success response still goes back.
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.Lync, objEvent, objNotes, Constants.ResponseType.Success, AuditAccount)
          Catch ex As Exception
            'do nothing
          End Try
        Catch ex As ArgumentNullException
          ' Catch order matters: ArgumentNullException and ArgumentOutOfRangeException derive from
          ' ArgumentException, so they must come first or the general handler would take them. For
          ' example, an ArgumentNullException from the manager yields InvalidInput with the
          ' exception's message and a False status.
          ResponseArgs = New ResponseArguments("Add Bulk Skype4B Users", Constants.ResponseCodes.InvalidInput, ex.Message, False)
        Catch ex As ArgumentOutOfRangeException
          ResponseArgs = New ResponseArguments("Add Bulk Skype4B Users", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As ArgumentException
          ' Any other ArgumentException is reported as OutOfRange, the same code as
          ' ArgumentOutOfRangeException.
          ResponseArgs = New ResponseArguments("Add Bulk Skype4B Users", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As Exception
          ' Every remaining exception becomes Failure, and its message is passed to the client
          ' unchanged.
          ResponseArgs = New ResponseArguments("Add Bulk Skype4B Users", Constants.ResponseCodes.Failure, ex.Message, False)
        End Try
        ' After the Try block only the Catch paths leave a non-success code or a False status, so
        ' this writes the error audit exactly when one of the handlers ran. Or evaluates both
        ' sides, which is harmless here because both are plain property reads.
        If (ResponseArgs.ResponseCode <> Constants.ResponseCodes.SuccessCode) Or (ResponseArgs.ResponseStatus = False) Then
          'Insert Audit Log
          Try
            ' The event text carries the response code as text plus the exception message; the
            ' notes below add the hosting id and caller identity.
            Dim objEvent As String = "AddLyncBulkUsers: Error while adding Skype4B bulk users in current subscription. Parameters: Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage
            Dim objNotes As String = "AddLyncBulkUsers: Error while adding Skype4B bulk users in current subscription. Parameters: HostingId=" & HostingId & ", Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.Lync, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
          Catch ex As Exception
          End Try
        End If
        ' The same object goes back whether the operation succeeded or one of the handlers filled
        ' it in.
        Return ResponseArgs
      Else
        'Insert Audit Log
        Try
          ' Nothing from MPHeader is used on this branch, because the header may be Nothing here;
          ' event and notes carry only the fixed authentication message.
          Dim objEvent As String = "AddLyncBulkUsers: Error while adding Skype4B bulk users in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          Dim objNotes As String = "AddLyncBulkUsers: Error while adding Skype4B bulk users in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.Lync, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
        Catch ex As Exception
        End Try
        ' The operation name here reads "Add Bulk Lync Users", while the authenticated paths use
        ' "Add Bulk Skype4B Users", so clients that match on the name will see two different
        ' strings.
        Return New ResponseArguments("Add Bulk Lync Users", Constants.ResponseCodes.NoAuthentication, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
      End If
    End Function

    ''' <summary>
    ''' Edits one user, following the same sanitize, authenticate, execute, audit and return
    ''' sequence as the bulk add, but it returns no payload.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Edit Skype4B User")>
    <SoapHeader("MPHeader")>
    Public Function EditLyncUser(HostingId As Integer, LUser As LyncUser) As ResponseArguments
      ' The sanitized object replaces the parameter before validation, so EditLyncUser receives
      ' the cleaned value.
      LUser = Utility.Utility.SanitizeObj(LUser)
      If MPHeader IsNot Nothing AndAlso Validate() Then
        Dim ResponseArgs As ResponseArguments
        Try
          Dim EM As New LyncManagement(MPHeader.CompanyId, HostingId)
          ' Success is inferred purely from this call returning without an exception; there is no
          ' return value to inspect.
          EM.EditLyncUser(LUser)
          ResponseArgs = New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.SuccessCode, "Operation was successfull.", True)
          'Insert Audit Log
          Try
            Dim objEvent As String = "EditLyncUser: Skype4B user updated in current subscription successfully."
            Dim objNotes As String = "EditLyncUser: Skype4B user updated in current subscription successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            ' Audited under EventItem.EditLyncUser, whereas the bulk add uses EventItem.Lync.
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Success, AuditAccount)
          Catch ex As Exception
            'do nothing
          End Try
        Catch ex As ArgumentNullException
          ' Same exception-to-code mapping as the bulk add: null argument gives InvalidInput,
          ' other argument errors give OutOfRange, and anything else gives Failure.
          ResponseArgs = New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.InvalidInput, ex.Message, False)
        Catch ex As ArgumentOutOfRangeException
          ResponseArgs = New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As ArgumentException
          ResponseArgs = New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As Exception
          ResponseArgs = New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.Failure, ex.Message, False)
        End Try
        ' Reached with a non-success value only when one of the Catch blocks above ran.
        If (ResponseArgs.ResponseCode <> Constants.ResponseCodes.SuccessCode) Or (ResponseArgs.ResponseStatus = False) Then
          'Insert Audit Log
          Try
            Dim objEvent As String = "EditLyncUser: Error while updating Skype4B user in current subscription. Parameters: Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage
            Dim objNotes As String = "EditLyncUser: Error while updating Skype4B user in current subscription. Parameters: HostingId=" & HostingId & ", Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
          Catch ex As Exception
          End Try
        End If
        Return ResponseArgs
      Else
        'Insert Audit Log
        Try
          ' No header fields are read, since MPHeader may be Nothing on this branch.
          Dim objEvent As String = "EditLyncUser: Error while updating Skype4B user in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          Dim objNotes As String = "EditLyncUser: Error while updating Skype4B user in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
        Catch ex As Exception
        End Try
        Return New ResponseArguments("Edit Skype4B User", Constants.ResponseCodes.NoAuthentication, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
      End If
    End Function

    ''' <summary>
    ''' Sets a user's password through the same request flow. Its audit entries use the EditLyncUser
    ''' event item, so password changes and edits share one event category in the log.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B User Password")>
    <SoapHeader("MPHeader")>
    Public Function SetLyncUserPassword(HostingId As Integer, LUser As LyncUser) As ResponseArguments
      ' Sanitization runs over the whole user object, password field included, before the manager
      ' sees it.
      LUser = Utility.Utility.SanitizeObj(LUser)
      If MPHeader IsNot Nothing AndAlso Validate() Then
        Dim ResponseArgs As ResponseArguments
        Try
          Dim EM As New LyncManagement(MPHeader.CompanyId, HostingId)
          ' The whole LyncUser is passed and the manager decides which fields to use; this method
          ' itself never reads the password.
          EM.SetLyncUserPassword(LUser)
          ResponseArgs = New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.SuccessCode, "Operation was successfull.", True)
          'Insert Audit Log
          Try
            Dim objEvent As String = "SetLyncUserPassword: Skype4B user password updated in current subscription successfully."
            ' Notes hold only ids and the API user name from the header; no field of LUser, and so
            ' no password, reaches the audit log.
            Dim objNotes As String = "SetLyncUserPassword: Skype4B user password updated in current subscription successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            ' A failure while logging is swallowed, so the password change is still reported as
            ' successful.
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Success, AuditAccount)
          Catch ex As Exception
            'do nothing
          End Try
        Catch ex As ArgumentNullException
          ' The exception message is both returned to the client and written into the error audit
          ' below.
          ResponseArgs = New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.InvalidInput, ex.Message, False)
        Catch ex As ArgumentOutOfRangeException
          ResponseArgs = New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As ArgumentException
          ResponseArgs = New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As Exception
          ResponseArgs = New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.Failure, ex.Message, False)
        End Try
        ' Same double condition as the other methods: a non-success code or a False status
        ' triggers the error audit.
        If (ResponseArgs.ResponseCode <> Constants.ResponseCodes.SuccessCode) Or (ResponseArgs.ResponseStatus = False) Then
          'Insert Audit Log
          Try
            ' Reason combines the response code text with the exception message captured in the
            ' Catch.
            Dim objEvent As String = "SetLyncUserPassword: Error while updating Skype4B user password in current subscription. Parameters: Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage
            Dim objNotes As String = "SetLyncUserPassword: Error while updating Skype4B user password in current subscription. Parameters: HostingId=" & HostingId & ", Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
          Catch ex As Exception
          End Try
        End If
        Return ResponseArgs
      Else
        'Insert Audit Log
        Try
          ' Uses fixed authentication text only, because header values may not exist on this
          ' branch.
          Dim objEvent As String = "SetLyncUserPassword: Error while updating Skype4B user password in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          Dim objNotes As String = "SetLyncUserPassword: Error while updating Skype4B user password in current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.EditLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
        Catch ex As Exception
        End Try
        ' Returned without calling the manager, so a request that fails authentication makes no
        ' change.
        Return New ResponseArguments("Set Skype4B User Password", Constants.ResponseCodes.NoAuthentication, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
      End If
    End Function

    ''' <summary>
    ''' Removes a user by numeric id. Both parameters are integers, so unlike the other three
    ''' methods there is no sanitization step before authentication.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Remove Skype4B Services from a User")>
    <SoapHeader("MPHeader")>
    Public Function DeleteLyncUser(HostingId As Integer, LyncUserId As Integer) As ResponseArguments
      If MPHeader IsNot Nothing AndAlso Validate() Then
        Dim ResponseArgs As ResponseArguments
        Try
          Dim EM As New LyncManagement(MPHeader.CompanyId, HostingId)
          ' Removal is keyed on LyncUserId within the company and hosting scope given to the
          ' manager's constructor.
          EM.RemoveLyncUser(LyncUserId)
          ResponseArgs = New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.SuccessCode, "Operation was successfull.", True)
          'Insert Audit Log
          Try
            Dim objEvent As String = "DeleteLyncUser: Skype4B user deleted from current subscription successfully."
            ' Success notes include LyncUserId so the audit shows which user was removed.
            Dim objNotes As String = "DeleteLyncUser: Skype4B user deleted from current subscription successfully. Parameters: HostingId=" & HostingId & ", LyncUserId=" & LyncUserId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.DeleteLyncUser, objEvent, objNotes, Constants.ResponseType.Success, AuditAccount)
          Catch ex As Exception
            'do nothing
          End Try
        Catch ex As ArgumentNullException
          ' Exceptions from RemoveLyncUser map to codes exactly as in the other methods.
          ResponseArgs = New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.InvalidInput, ex.Message, False)
        Catch ex As ArgumentOutOfRangeException
          ResponseArgs = New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As ArgumentException
          ResponseArgs = New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.OutOfRange, ex.Message, False)
        Catch ex As Exception
          ResponseArgs = New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.Failure, ex.Message, False)
        End Try
        If (ResponseArgs.ResponseCode <> Constants.ResponseCodes.SuccessCode) Or (ResponseArgs.ResponseStatus = False) Then
          'Insert Audit Log
          Try
            Dim objEvent As String = "DeleteLyncUser: Error while deleting Skype4B user of current subscription. Parameters: Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage
            ' Failure notes record HostingId and the reason but not LyncUserId, so the error entry
            ' alone does not identify which user the attempt targeted.
            Dim objNotes As String = "DeleteLyncUser: Error while deleting Skype4B user of current subscription. Parameters: HostingId=" & HostingId & ", Reason=" & ResponseArgs.ResponseCode.ToString & " " & ResponseArgs.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.DeleteLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
          Catch ex As Exception
          End Try
        End If
        ' Returned on both the success and the error path once authentication has passed.
        Return ResponseArgs
      Else
        'Insert Audit Log
        Try
          Dim objEvent As String = "DeleteLyncUser: Error while deleting Skype4B user of current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          Dim objNotes As String = "DeleteLyncUser: Error while deleting Skype4B user of current subscription. Parameters: Reason=" & Constants.ResponseCodes.NoAuthentication.ToString & " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
          ' Logged under EventItem.DeleteLyncUser with an Err response type; any exception from
          ' the write is swallowed.
          RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.DeleteLyncUser, objEvent, objNotes, Constants.ResponseType.Err, AuditAccount)
        Catch ex As Exception
        End Try
        ' Authentication failure is signalled only through the response code and a False status;
        ' no exception reaches the SOAP client.
        Return New ResponseArguments("Delete Skype4B User", Constants.ResponseCodes.NoAuthentication, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
      End If
    End Function

#End Region

#End Region

#End Region

  End Class
