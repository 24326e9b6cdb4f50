' Handles a WHMCS service action for the calling company and reports the outcome as a
' ResponseArguments. A Terminate action first deletes the MimeCast account that matches the given
' domain. Every action then maps the WHMCS service id to a hosting subscription and passes the
' action to UpdateSubscriptionStatus. Outcomes go to the WHMCS log file, and most also go to the
' audit log, where audit failures are swallowed. A successful Terminate also removes the
' WHMCS-to-hosting mapping, and a request that fails the header check gets an exception instead of
' a response.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects.Provisioning
Imports RendaVik.TalriRel.RemoteServer

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService


#Region "WHMCS MimeCast"
    ''' <summary>
    ''' The returned result is built in stages: an optional MimeCast step, then the subscription
    ''' lookup, then the queue call. Each later stage replaces the result set by the earlier one.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to suspend whmcs account in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function UpdateWHMCSAccount(ByVal WServiceId As String, ByVal action As Hosting.Constants.ServiceActions, ByVal customfields As Object, ByVal domain As String) As ResponseArguments
        ' AndAlso short-circuits, so Validate runs only when a SOAP header was supplied.
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            ' This default Success response with an empty message is always replaced later in the
            ' flow. It never reaches the caller unchanged.
            Dim result As New ResponseArguments("UpdateWHMCSAccount", Constants.ResponseCodes.Success, [String].Empty, True)
            If action = Hosting.Constants.ServiceActions.Terminate Then
                Try
                    ' Only the first MimeCast account matching the company and domain is deleted.
                    ' If the list is empty, nothing is deleted and the flow moves straight on to
                    ' the subscription lookup.
                    Dim MimeCastAccounts = RendaVik.TalriRel.DBCore.MimeCastAccount.GETMimeCastAccounts(0, MPHeader.CompanyId, " ", domain, 0)
                    If MimeCastAccounts.Count > 0 Then
                        Dim MimeCastAccount = MimeCastAccounts(0)
                        Dim _MimeCast As New MimeCast(MPHeader.CompanyId)
                        Try
                            ' The reader is opened only to prove that API settings exist for the
                            ' company, and no values are taken from it. A failure is rethrown with
                            ' a clearer message and handled by the catch at the end of this Try.
                            Using dr = _MimeCast.GetMimeCastAPISettings(MPHeader.CompanyId)
                                dr.Read()
                                dr.Close()
                            End Using
                        Catch ex As Exception
                            ' An exception message containing "no record" (any case) is reported
                            ' as missing settings. Any other failure is reported as a validation
                            ' error and carries the original details.
                            If ex.Message.ToLower.Contains("no record") Then
                                Throw New Exception("MimeCast API settings were not found", ex)
                            Else
                                Throw New Exception("Error in validating MimeCast API settings in control panel, Details: " & ex.Message, ex)
                            End If
                        End Try
                        ' The delete call returns text rather than a status, so it is checked for
                        ' the word "errors" in any case.
                        Dim response = RendaVik.TalriRel.DBCore.MimeCastAccount.DeleteMimeCastAccount(MimeCastAccount.AccountId, MimeCastAccount.AccountCode)
                        If Not response.ToLower.Contains("errors") Then
                            ' The success response here is logged at once. Later steps assign
                            ' result again, so the response returned to the caller comes from the
                            ' subscription step, not from this one.
                            result = New ResponseArguments("UpdateWHMCSAccount", Constants.ResponseCodes.Success, "MimeCast account deleted successfully", True)
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                        Else
                            result = New ResponseArguments("UpdateWHMCSAccount", Constants.ResponseCodes.UpdateOperationError, "Error in deleting MimeCast account, Details: " & Utility.TrimStartString(response, "error"), False)
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                        End If
                    End If
                Catch ex As Exception
                    ' A MimeCast failure is logged but does not stop the flow, and the
                    ' subscription lookup and status update still run.
                    result = New ResponseArguments("UpdateWHMCSAccount", Constants.ResponseCodes.DuplicateEntry, "Error in deleting MimeCast account. Details: " & ex.Message, False)
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, Utility.IsExtendedLoggingEnabled)
                End Try
            End If
            ' Both ids stay empty unless a usable row is found. When they are empty, the code
            ' takes the invalid-service-id branch further down.
            Dim HostingId = String.Empty
            Dim HostingTypeId = String.Empty
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, "update whmcs account: " & WServiceId & "status to : " & action.ToString(), True)
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, "fetching associated talrirel subscription for whmcs account: " & WServiceId, True)
            Try
                ' The reader is declared outside the inner Try so that the Finally block can close
                ' it on every path.
                Dim dr As SqlDataReader = Nothing
                Try
                    ' Rows are scanned in order, and the first one whose MPHostingTypeId is not
                    ' "15" is used. For example, rows with types 15 then 3 select the second row,
                    ' while rows of only type 15 leave both ids empty.
                    dr = RendaVik.TalriRel.DBCore.Subscriptions.GetWHMCSToMPHostingByWHMCSHostingId(WServiceId, MPHeader.CompanyId)
                    While dr.Read()
                        If dr("MPHostingTypeId") <> "15" Then
                            HostingId = dr("MPHostingId")
                            HostingTypeId = dr("MPHostingTypeId")
                            Exit While
                        End If
                    End While
                Catch ex As Exception
                    ' A lookup exception whose message contains "no records found" is reported as
                    ' an unknown WHMCS account. Any other lookup exception is reported as a fetch
                    ' error with its details.
                    If ex.Message.ToLower.Contains("no records found") Then
                        Try
                            Dim reasonMessage = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & Constants.ResponseCodes.DuplicateEntry.ToString() & " whmcs account was not found in talrirel."
                            ' HostingId and HostingTypeId are still empty at this point, so the
                            ' audit comment records them as blank.
                            Dim reasonComment = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: HostingId=" & HostingId & ", HostingTypeId=" & HostingTypeId & ", Reason=" & Constants.ResponseCodes.DuplicateEntry.ToString() & " whmcs account was not found in talrirel. CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS, Constants.EventItem.API, reasonMessage, reasonComment, Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
                        Catch auditEx As Exception
                        End Try
                        ' The operation name uses the numeric value of the action. For example, an
                        ' action whose integer value is 2 yields "WHMCS 2 account".
                        result = New ResponseArguments(String.Concat("WHMCS ", Convert.ToString(CInt(action)), " account"), Constants.ResponseCodes.DuplicateEntry, "whmcs account was not found in talrirel", False)
                    Else
                        result = New ResponseArguments(String.Concat("WHMCS ", Convert.ToString(CInt(action)), " account"), Constants.ResponseCodes.DuplicateEntry, "Error in fetching whmcs account information. Details: " + ex.Message, False)
                        Try
                            Dim reasonMessage = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & Constants.ResponseCodes.DuplicateEntry.ToString() & " Error in fetching whmcs account information. Details: " + ex.Message
                            Dim reasonComment = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: HostingId=" & HostingId & ", HostingTypeId=" & HostingTypeId & ", Reason=" & Constants.ResponseCodes.DuplicateEntry.ToString() & " Error in fetching whmcs account information. Details: " + ex.Message & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS, Constants.EventItem.API, reasonMessage, reasonComment, Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
                        Catch auditEx As Exception
                        End Try
                    End If
                    ' Lookup failures return early from inside the Catch block, so the final log
                    ' call and the mapping deletion are skipped for them.
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, True)
                    UpdateWHMCSAccount = result
                    ' Exit Function still runs the Finally block below, so the reader is closed
                    ' before the method returns.
                    Exit Function
                Finally
                    ' The reader is closed whether the scan found a row, stopped early or threw an
                    ' exception.
                    If (Not dr Is Nothing) Then
                        If (Not dr.IsClosed) Then
                            dr.Close()
                        End If
                    End If
                    dr = Nothing
                End Try
                ' Both ids must be present, because each is converted with CInt for the queue
                ' call.
                If ((Not String.IsNullOrEmpty(HostingId) AndAlso Not String.IsNullOrEmpty(HostingTypeId))) Then
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, "inserting update request in database queue", True)
                    ' The queue call's response becomes the method's result. Its ResponseStatus
                    ' decides whether the WHMCS mapping is deleted below.
                    result = UpdateSubscriptionStatus(CInt(HostingId), CInt(HostingTypeId), action, "account " & Convert.ToString(HostingId) & " via whmcs " & Convert.ToString(CInt(action)) & " action request", False)
                    Try
                        ' The audit write sits in its own Try with an empty Catch, so a failure
                        ' there cannot change the result of the queue call.
                        Dim reasonMessage = "UpdateWHMCSAccount: Inserted WHMCS account update request in database queue successfully. Parameters: Action=Account " & Convert.ToString(HostingId) & " via whmcs " & Convert.ToString(CInt(action)) & " action request"
                        Dim reasonComment = "UpdateWHMCSAccount: Inserted WHMCS account update request in database queue successfully. Parameters: HostingId=" & HostingId & ", HostingTypeId=" & HostingTypeId & ", Action=Account " & Convert.ToString(HostingId) & " via whmcs " & Convert.ToString(CInt(action)) & " action request, CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS, Constants.EventItem.API, reasonMessage, reasonComment, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                    Catch auditEx As Exception
                    End Try
                Else
                    ' This branch is reached when the lookup returned rows but none had a type
                    ' other than "15".
                    result = New ResponseArguments(String.Concat("WHMCS ", Convert.ToString(CInt(action)), " account"), Constants.ResponseCodes.UpdateOperationError, String.Concat("Error in ", Convert.ToString(CInt(action)), " action for whmcs account information. Invalid whmcs service id."), False)
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, True)
                End If
                ' ResponseStatus can be true here only after the queue call, so HostingId and
                ' HostingTypeId are always non-empty when the CInt conversions below run.
                If action = Hosting.Constants.ServiceActions.Terminate AndAlso result.ResponseStatus Then
                    Try
                        ' Errors from deleting the mapping are swallowed, so the result of a
                        ' successful termination is kept even if the mapping remains.
                        RendaVik.TalriRel.DBCore.Subscriptions.DeleteWHMCSMPHosting(CInt(WServiceId), CInt(HostingId), CInt(HostingTypeId), MPHeader.CompanyId)
                    Catch

                    End Try
                End If
            Catch ex As Exception
                ' This handler catches exceptions thrown while reading rows, during the CInt
                ' conversions or inside UpdateSubscriptionStatus. It turns them into an
                ' UpdateOperationError response.
                Try
                    Dim reasonMessage = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & Constants.ResponseCodes.UpdateOperationError.ToString() & " Error in " & Convert.ToString(CInt(action)) & " action for whmcs account information. Details: " & ex.Message
                    Dim reasonComment = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: HostingId=" & HostingId & ", HostingTypeId=" & HostingTypeId & ", Reason=" & Constants.ResponseCodes.UpdateOperationError.ToString() & " Error in " & Convert.ToString(CInt(action)) & " action for whmcs account information. Details: " & ex.Message & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS, Constants.EventItem.API, reasonMessage, reasonComment, Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
                Catch auditEx As Exception
                End Try
                result = New ResponseArguments(String.Concat("WHMCS ", Convert.ToString(CInt(action)), " account"), Constants.ResponseCodes.UpdateOperationError, String.Concat("Error in ", Convert.ToString(CInt(action)), " action for whmcs account information. Details: ", ex.Message), False)
            End Try
            ' This final log entry is written on every path that does not return early. The true
            ' argument writes it whatever the extended-logging setting is.
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, result.ResponseMessage, True)
            UpdateWHMCSAccount = result
        Else
            ' A missing header or a failed Validate reaches this branch. The audit entry records
            ' only the reason, because no header values can be relied on here.
            Try
                Dim reasonMessage = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationError.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim reasonComment = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & Constants.ResponseCodes.AuthenticationError.ToString() & " Invalid API credentials or client IP or API status is disabled."
                RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS, Constants.EventItem.API, reasonMessage, reasonComment, Constants.ResponseType.Failure, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The caller receives a fault rather than a ResponseArguments, so authentication
            ' failures cannot be mistaken for operation errors.
            Throw New AuthenticationException(String.Concat(Constants.ResponseCodes.AuthenticationError.ToString(), ", Invalid API credentials or client IP or API status is disabled."))
        End If
    End Function

#End Region

End Class
