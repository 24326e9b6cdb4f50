' Lets a WHMCS integration cancel a sold add-on, reset a user's password and cancel a user in
' TalriRel, through three SOAP web methods on the partial TalriRelService class. Each method first
' checks that the MPHeader SOAP header is present and that Validate() passes; if not, it writes a
' failure audit entry and throws AuthenticationException. Once validated, it looks up the TalriRel
' record for the WHMCS id through a SqlDataReader and closes the reader in a Finally. It then
' hands the TalriRel id to another service method and returns that method's ResponseArguments.
' Progress is logged to WHMCSLogFile, and exceptions from the audit calls are caught and discarded
' so they never change the response.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore.Clients
Imports BusinessObjects
Imports BusinessObjects.System
Imports BusinessObjects.Hosting
Imports BusinessObjects.Constants
Imports BOConstants = BusinessObjects.Constants
Imports BusinessObjects.HelperClasses
Imports BusinessObjects.Orders
Imports ResponseArguments = RendaVik.TalriRel.BusinessObjects.ResponseArguments
Imports Customer = RendaVik.TalriRel.BusinessObjects.Customer
Imports MPHostingType = RendaVik.TalriRel.BusinessObjects.MPHostingType

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Cancel WHMCS Add-On"

    ''' <summary>
    ''' Cancels the TalriRel sold add-on linked to WHMCS hosting id `id` by queueing a Cancelled
    ''' status change through UpdateSubscriptionStatus. Lookup failures return a DataNotFound
    ''' response, other errors a GenericError response, and failed authentication throws.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to cancel whmcs addon in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function DeleteWHMCSAddOn(ByVal id As String) As BusinessObjects.ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when the SOAP header was supplied; both
        ' conditions must hold to reach the business logic.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim res As ResponseArguments
            Dim KeywordMessage As String = "delete/cancel whmcs addon in TalriRel"
            ' This stays String.Empty when no returned row has MPHostingTypeId 15, and that value
            ' is then what reaches UpdateSubscriptionStatus.
            Dim MPHostingSoldAddonId As String = String.Empty
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSAddOn", Nothing, Nothing, "starting to delete/cancel whmcs addon: " + _
                                id + " in talrirel", True)
            Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSAddOn", Nothing, Nothing, "fetching whmcs associated talrirel sold addon account", True)
                Dim rdr As SqlDataReader = Nothing
                Try
                    ' The lookup is scoped to the caller's CompanyId, so a WHMCS id that belongs
                    ' to another company is not matched.
                    rdr = Subscriptions.GetWHMCSToMPHostingByWHMCSHostingAndHostingTypeId(id, MPHostingType.HostingTypeId.SoldAddon, MPHeader.CompanyId)
                    While rdr.Read()
                        ' The first row whose type column equals 15 supplies the id, and the loop
                        ' stops there; any later rows are ignored.
                        If rdr("MPHostingTypeId") = "15" Then
                            MPHostingSoldAddonId = rdr("MPHostingId")
                            Exit While
                        End If
                    End While
                Catch ex As Exception
                    ' The lookup reports "no match" as an exception; the message text alone
                    ' decides which wording is used, and both branches return the DataNotFound
                    ' code.
                    If ex.Message.ToLower.Contains("no records found") Then
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "WHMCS associated hosting service account was not found on TalriRel server", False)
                    Else
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "Error in fetching whmcs account information. Details: " & ex.Message, False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSAddOn", Nothing, Nothing, res.ResponseMessage, True)
                    Return res
                Finally
                    ' The Finally also runs when the Catch above returns, so the reader is closed
                    ' on every exit from the lookup.
                    If Not rdr Is Nothing Then
                        If Not rdr.IsClosed Then
                            rdr.Close()
                        End If
                    End If


                    ' Clearing the variable means the reader is not touched again after this
                    ' block.
                    rdr = Nothing
                End Try
                'insert request into talrirel db queue and process accordingly
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSAddOn", Nothing, Nothing, "inserting request into talrirel database/queue for cancelling whmcs associated talrirel addon account: " & MPHostingSoldAddonId, True)

                ' The hosting type 15 passed here matches the row filter in the loop above. The
                ' response from this call is returned unchanged, and the success audit entry below
                ' is written whatever status it carries.
                res = UpdateSubscriptionStatus(MPHostingSoldAddonId, 15, BusinessObjects.Hosting.Constants.ServiceActions.Cancelled, "Addon cancel via WHMCS", False)
#Region "Audit Log"
                Try

                    ' The audit text records the WHMCS id, company, employee and API user name,
                    ' which lets the entry be traced back to the caller.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAddOn, Utility.Constants.EventItem.DeleteWHMCSAddOn, "DeleteWHMCSAddOn: Inserted WHMCS Add-On request in database/queue for deletion successfully.", "DeleteWHMCSAddOn: Inserted WHMCS Add-On request in database/queue for deletion successfully. Parameters: id=" & id & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
#End Region
            Catch ex As Exception
                ' Any other exception becomes a GenericError response, so res is assigned on every
                ' path before the final log and return.
                res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.GenericError, "Error in processing whmcs addon subscription request. Details: " & ex.Message, False)
            End Try

            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSAddOn", Nothing, Nothing, res.ResponseMessage, True)
            Return res
        End If
#Region "Audit Log"
        ' Reached only when the header is missing or Validate() returned False; the failure is
        ' audited before the exception is raised.
        Try
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAddOn, Utility.Constants.EventItem.DeleteWHMCSAddOn, "DeleteWHMCSAddOn: Error in deleting WHMCS Add-On. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", "DeleteWHMCSAddOn: Error in deleting WHMCS Add-On. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception
        End Try
#End Region

        ' Authentication failure is thrown rather than returned, so a SOAP client receives a fault
        ' instead of a ResponseArguments object.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

#Region "Reset password for WHMCS User"

    ''' <summary>
    ''' Maps a WHMCS user id to its TalriRel customer, decrypts that customer's login and sets the
    ''' new password through ResetCustomerPassword, using the customer's reseller status.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to reset whmcs user password in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function ResetWHMCSUserPassword(ByVal userid As String, ByVal password As String) As BusinessObjects.ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim res As ResponseArguments
            Dim KeywordMessage As String = "Reset whmcs user password in talrirel"
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, "starting to update whmcs user password in talrirel database", True)
            Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, "fetching whmcs associated talrirel customerid for whmcs userid: " & userid, True)
                Dim rdr As SqlDataReader = Nothing
                Dim passportlogin As String
                Dim customerid As String
                Try
                    ' Only the first row is used. If Read finds no row, the column access that
                    ' follows throws and ends in the Catch below with the "Error in fetching"
                    ' message.
                    rdr = Clients.GetCustomerByWHMCSUserId(userid, MPHeader.CompanyId)
                    rdr.Read()
                    ' PassportLogin is stored encrypted and must be decrypted here, because
                    ' ResetCustomerPassword is given the plain login.
                    passportlogin = Utility.Decrypt(rdr("PassportLogin"))
                    ' The customer id is kept only for the reseller check below.
                    customerid = rdr("CustomerId")
                Catch ex As Exception
                    ' The same not-found test as in DeleteWHMCSAddOn: the message text decides the
                    ' wording, and the response code is DataNotFound either way.
                    If ex.Message.ToLower.Contains("no records found") Then
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "WHMCS associated user account was not found on TalriRel server", False)
                    Else
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "Error in fetching whmcs user account information. Details: " & ex.Message, False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, res.ResponseMessage, True)
                    Return res
                Finally
                    ' The reader is closed on every exit, including the early Return from the
                    ' Catch.
                    If Not rdr Is Nothing Then
                        If Not rdr.IsClosed Then
                            rdr.Close()
                        End If
                    End If
                    rdr = Nothing
                End Try
                ' The decrypted login is written to the WHMCS log; the new password is not.
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, "updating password for talrirel customer: " & passportlogin, True)

                ' The reseller flag is looked up from the TalriRel customer id, not from the
                ' WHMCS user id.
                res = ResetCustomerPassword(passportlogin, password, Customer.IsResellerCustomer(customerid))
                ' The password is masked so that the plain value never reaches the log file.
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, "password: ********", True)
#Region "Audit Log"
                Try

                    ' This success entry is written whatever status ResetCustomerPassword
                    ' returned, and it includes the decrypted login.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAPI, Utility.Constants.EventItem.ResetWHMCSUserPassword, "ResetWHMCSUserPassword: Updated WHMCS user password successfully.", "ResetWHMCSUserPassword: Updated WHMCS user password successfully. Parameters: userid=" & userid & ", passportlogin=" & passportlogin & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception
                End Try
#End Region
            Catch ex As Exception
                ' Errors from the password reset or from logging are reported as GenericError
                ' instead of being thrown to the SOAP client.
                res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.GenericError, "Error in processing whmcs user password change request. Details: " & ex.Message, False)
            End Try
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "ResetWHMCSUserPassword", Nothing, Nothing, res.ResponseMessage, True)
            Return res
        End If
        ' Reached only after header or Validate() failure, so the audit entry records the
        ' Unauthorized reason before the throw.
        Try

            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAPI, Utility.Constants.EventItem.ResetWHMCSUserPassword, "ResetWHMCSUserPassword: Error in updating WHMCS user password. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", "ResetWHMCSUserPassword: Error in updating WHMCS user password. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception
        End Try
        ' As in the other methods, authentication failure ends the call with an exception rather
        ' than a response object.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

#Region "Cancel/Terminate WHMCS User"

    ''' <summary>
    ''' Cancels the TalriRel account linked to a WHMCS user id, choosing CancelReseller or
    ''' CancelCustomer from the customer's reseller status, and reports a failed cancel as
    ''' GenericError.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to delete/cancel whmcs user")>
    <SoapHeader("MPHeader")>
    Public Function DeleteWHMCSUser(ByVal userid As String) As BusinessObjects.ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim res As ResponseArguments
            Dim KeywordMessage As String = "Delete WHMCS user"
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSUser", Nothing, Nothing, "starting to cancel/delete whmcs user in talrirel", True)
            Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSUser", Nothing, Nothing, "fetching whmcs associated talrirel customer for whmcs userid: " & userid, True)
                Dim rdr As SqlDataReader = Nothing
                Dim customerid As String
                Try
                    ' VB names are case-insensitive, so this is the same Clients lookup used in
                    ' ResetWHMCSUserPassword, again scoped to the caller's CompanyId.
                    rdr = clients.GetCustomerByWHMCSUserId(userid, MPHeader.CompanyId)
                    rdr.Read()
                    ' Only the first row's CustomerId is used; an empty reader makes this access
                    ' throw into the Catch below.
                    customerid = rdr("CustomerId")
                Catch ex As Exception
                    ' Not-found and other lookup errors both return DataNotFound and differ only
                    ' in their message.
                    If ex.Message.ToLower.Contains("no records found") Then
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "WHMCS associated user account was not found on TalriRel server", False)
                    Else
                        res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.DataNotFound, "Error in fetching whmcs user account information. Details: " & ex.Message, False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSUser", Nothing, Nothing, res.ResponseMessage, True)
                    Return res
                Finally
                    ' Runs on both the normal path and the early Return, so the reader is never
                    ' left open.
                    If Not rdr Is Nothing Then
                        If Not rdr.IsClosed Then
                            rdr.Close()
                        End If
                    End If


                    rdr = Nothing
                End Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSUser", Nothing, Nothing, "inserting cancel/delete customer request for talrirel customer: " & customerid, True)
                ' Reseller accounts go through CancelReseller, which is separate from the plain
                ' customer cancel path.
                If Customer.IsResellerCustomer(customerid) Then
                    res = CancelReseller(customerid)
                Else
                    res = CancelCustomer(customerid)
                End If
                ' A failed cancel is turned into an exception, so it skips the success audit and
                ' reaches the outer Catch. For example, a response with status False and message
                ' "X" becomes GenericError with "Error in deleting whmcs user. Details: X".
                If Not res.ResponseStatus Then Throw New Exception(res.ResponseMessage)

#Region "Audit Log"
                Try

                    ' Reached only when the cancel reported success, unlike the success audits in
                    ' the other two methods.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAPI, Utility.Constants.EventItem.DeleteWHMCSUser, "DeleteWHMCSUser: WHMCS user deleted successfully.", "DeleteWHMCSUser: WHMCS user deleted successfully. Parameters: userid=" & userid & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception
                End Try
#End Region
            Catch ex As Exception
                ' This also catches the exception rethrown from a failed cancel, so the original
                ' message is kept after the "Details:" prefix.
                res = New ResponseArguments(KeywordMessage, BusinessObjects.Constants.ResponseCodes.GenericError, "Error in deleting whmcs user. Details: " & ex.Message, False)
            End Try
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "DeleteWHMCSUser", Nothing, Nothing, res.ResponseMessage, True)
            Return res
        End If

#Region "Audit Log"
        ' Audits the rejected call; any exception from the audit is discarded so that the
        ' AuthenticationException below is still thrown.
        Try
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WHMCSAPI, Utility.Constants.EventItem.DeleteWHMCSUser, "DeleteWHMCSUser: Error in deleting WHMCS user. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", "DeleteWHMCSUser: Error in deleting WHMCS user. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception
        End Try
#End Region

        ' Thrown after the failure audit, so every rejected call leaves an audit entry when
        ' auditing succeeds.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Unauthorized.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

End Class
