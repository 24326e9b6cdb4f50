' Two SOAP web methods let a WHMCS billing system subscribe or cancel a TalriRel add-on tied to an
' existing hosting service. Each method first requires the MPHeader SOAP header and a passing
' Validate(). If either check fails, it tries to write an audit entry and then throws
' AuthenticationException, so the caller gets a SOAP fault rather than a ResponseArguments. On
' success, subscribe resolves WHMCS ids to TalriRel hosting, customer, add-on, payment group and
' billing cycle ids through successive data-reader lookups, then passes an AddOnHosting request to
' SubscribeAddOnHosting. Cancel finds the matching subscription row and passes it to
' UpdateSubscriptionStatus; both methods log each step to WHMCSLogFile and ignore audit-log
' failures.
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports BO = RendaVik.TalriRel.BusinessObjects
Imports DC = RendaVik.TalriRel.DataModels
Imports O365 = RendaVik.O365

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "WHMCS Addon"

#Region "Subscribe Addon into TalriRel Hosting service request"

    ''' <summary>
    ''' The SoapHeader attribute fills the MPHeader member from the incoming header before the body
    ''' runs. All ids arrive as strings: serviceid selects the hosting mapping, addonid selects the
    ''' add-on type, userid must match the mapped row, and id is stored as WHMCSHostingId on the new
    ''' request.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to subscribe whmcs addon in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeWHMCSAddOn(id As String, userid As String, serviceid As String, addonid As String) As BO.ResponseArguments

        Dim actionName = "Subscribe whmcs addon into TalriRel hosting service"
        ' These are assigned only inside the lookup Try below. Its Catch always returns, so by the
        ' time the request is built, every one of them has been set.
        Dim mpHostingId As String, mpHostingTypeId As String, mpCustomerId As String, mpAddOnId As String
        Dim mpAddOnTypeId As String
        Dim response As BO.ResponseArguments
        ' A single reader variable is reused for four lookups in turn. Each reader must be closed
        ' before the variable is reassigned, because the Finally blocks can only close the reader
        ' it currently holds.
        Dim whmcsHostingDR As SqlClient.SqlDataReader = Nothing

        ' AndAlso short-circuits, so Validate() runs only when a header was supplied.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"{actionName}for whmcs addon: {addonid}, whmcs user: {userid} and whmcs serviceid: {serviceid}")
            Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"fetching whmcs to talrirel associated records for whmcs serviceid: {serviceid}")
                Try
                    ' If this lookup fails with a message containing "no records found", the Catch
                    ' below reports the hosting account as not found instead of passing on the raw
                    ' error text.
                    whmcsHostingDR = Subscriptions.GetWHMCSToMPHostingByWHMCSHostingId(serviceid, MPHeader.CompanyId)
                    ' The result of Read() is not checked, so an empty result makes the column
                    ' reads throw. The Catch below turns that into a TalriRelAccountNotFound
                    ' response.
                    whmcsHostingDR.Read()
                    mpHostingId = whmcsHostingDR("MPHostingId")
                    mpHostingTypeId = whmcsHostingDR("MPHostingTypeId")
                    mpCustomerId = whmcsHostingDR("MPCustomerId")
                    ' A user mismatch is raised as an ArgumentException. The Catch below returns
                    ' it as TalriRelAccountNotFound, with this message in the details.
                    If whmcsHostingDR("WHMCS_UserId") <> userid Then
                        whmcsHostingDR.Close()
                        Throw New ArgumentException("Invalid userid was provided for subscribe addon request")
                    Else
                        ' When the first mapped row has type "15" (the same type this method gives
                        ' to the new request), the code takes its ids from the second row instead.
                        ' For example, rows [type 15, type 3] produce a request linked to the type
                        ' 3 hosting. If only the type 15 row exists, the service id is rejected.
                        ' The user id is compared only against the first row.
                        If whmcsHostingDR("MPHostingTypeId") = "15" Then
                            If whmcsHostingDR.Read() Then
                                mpHostingId = whmcsHostingDR("MPHostingId")
                                mpHostingTypeId = whmcsHostingDR("MPHostingTypeId")
                                mpCustomerId = whmcsHostingDR("MPCustomerId")
                            Else
                                whmcsHostingDR.Close()
                                Throw New ArgumentException("Invalid serviceid was provided for subscribe addon request")
                            End If
                        End If
                    End If

                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"fetch whmcs associated addon in talrirel for given whmcs addonid: {addonid}")

                    ' The hosting reader is closed before the variable is reassigned. Otherwise it
                    ' would stay open, since the Finally only closes whatever reader the variable
                    ' holds at that moment.
                    whmcsHostingDR.Close()
                    ' Maps the WHMCS addon id to a TalriRel add-on type for the caller's company,
                    ' using only the first row returned.
                    whmcsHostingDR = AddOns.GetAddOnTypeByWHMCS_AddOnId(addonid, MPHeader.CompanyId)
                    whmcsHostingDR.Read()
                    mpAddOnTypeId = whmcsHostingDR("AddOnTypeId")
                    whmcsHostingDR.Close()

                    ' The default add-on id comes back as a string. It is converted to an integer
                    ' only when the request is filled in below.
                    mpAddOnId = AddOns.GetDefaultAddOnId(mpAddOnTypeId)

                Catch ex As Exception
                    ' Every failure in this lookup phase returns TalriRelAccountNotFound,
                    ' including a user mismatch, a missing second row and a missing add-on type.
                    ' Only the message text differs, and no audit entry is written on this early
                    ' return.
                    Dim ResponseArguments As BO.ResponseArguments
                    If ex.Message.ToLower.Contains("no records found") Then
                        ResponseArguments = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAccountNotFound, "WHMCS associated hosting service account was not found on TalriRel server", False)
                    Else
                        ResponseArguments = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAccountNotFound, $"Error in fetching whmcs account information. Details: {ex.Message}", False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, ResponseArguments.ResponseMessage)
                    Return ResponseArguments
                Finally
                    ' This Finally also runs on the Return above, so the reader is closed on every
                    ' path out of the lookup phase.
                    If whmcsHostingDR IsNot Nothing AndAlso Not whmcsHostingDR.IsClosed Then
                        whmcsHostingDR.Close()
                    End If
                    ' Clearing the variable means that if a later lookup throws before assigning a
                    ' new reader, its Finally finds Nothing and skips the close.
                    whmcsHostingDR = Nothing
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, "creating addon subscription request")

                Dim addOnHostingRequest = New BO.Hosting.AddOnHosting

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"setting talrirel addonid: {mpAddOnId}for addon order")
                ' CInt throws on a non-numeric id. The outer Catch turns that into a
                ' TalriRelAddonSubscriptionFailed response.
                addOnHostingRequest.AddOnId = CInt(mpAddOnId)
                ' Each call orders exactly one add-on.
                addOnHostingRequest.AddOnQuantity = 1
                addOnHostingRequest.Comments = "Addon subscription for existing service via WHMCS"

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"setting talrirel customerid: {mpCustomerId}for addon order")
                addOnHostingRequest.CustomerId = mpCustomerId
                addOnHostingRequest.DomainName = String.Empty
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"setting talrirel linked subscriptionid: {mpHostingId}for addon order")
                addOnHostingRequest.LinkedSubscriptionId = mpHostingId
                ' The hosting type is fixed at 15, while the linked service's own type is carried
                ' separately on the next line.
                addOnHostingRequest.HostingTypeId = 15
                addOnHostingRequest.LinkedServiceType = mpHostingTypeId
                ' The sign-up date is the server's local date, with no time part.
                addOnHostingRequest.SignUpDate = DateTime.Today

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"finding payment groups associated with AddOn: {mpAddOnTypeId} for addon order")

                ' Only the first payment group row is used. A failure here is logged and rethrown
                ' wrapped, so the outer Catch returns TalriRelAddonSubscriptionFailed with this
                ' message nested in its details.
                Try
                    whmcsHostingDR = AddOns.GetAddonPaymentGroups(mpAddOnTypeId)
                    whmcsHostingDR.Read()
                    addOnHostingRequest.PaymentGroupId = whmcsHostingDR("PGID")
                    whmcsHostingDR.Close()
                Catch ex As Exception
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"Error in finding payment groups associated with AddOn: {mpAddOnTypeId} for addon order. Details: {ex.Message}")
                    Throw New Exception($"Error in finding payment groups associated with AddOn: {mpAddOnTypeId} for addon order. Details: {ex.Message}", ex)
                Finally
                    ' The reader is not cleared after this block. If the next lookup throws before
                    ' assigning, this Finally's check still sees the old reader as already closed
                    ' and skips it.
                    If whmcsHostingDR IsNot Nothing AndAlso Not whmcsHostingDR.IsClosed Then
                        whmcsHostingDR.Close()
                    End If
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"finding billing cycles associated with AddOn: {mpAddOnTypeId} for addon order")

                ' Only the first billing-cycle row is used. Failures are wrapped and rethrown to
                ' the outer Catch, in the same way as the payment group lookup.
                Try
                    whmcsHostingDR = AddOns.GetAddonCycles(mpAddOnTypeId)
                    whmcsHostingDR.Read()
                    addOnHostingRequest.CycleId = whmcsHostingDR("CycleId")
                    whmcsHostingDR.Close()
                Catch ex As Exception
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"Error in finding billing cycles associated with AddOn: {mpAddOnTypeId} for addon order. Details: {ex.Message}")
                    Throw New Exception($"Error in finding billing associated with AddOn: {mpAddOnTypeId} for addon order. Details: {ex.Message}", ex)
                Finally
                    If whmcsHostingDR IsNot Nothing AndAlso Not whmcsHostingDR.IsClosed Then
                        whmcsHostingDR.Close()
                    End If
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"setting whmcs userid: {userid}for addon order")
                ' CInt throws on a non-numeric userid or id. Those errors surface only here, after
                ' every database lookup has already run, and the outer Catch reports them as
                ' TalriRelAddonSubscriptionFailed.
                addOnHostingRequest.WHMCS_UserId = CInt(userid)
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"setting whmcs addon service: {id}for addon order")
                addOnHostingRequest.WHMCSHostingId = CInt(id)

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, $"inserting addon order request in database/queue")
                ' The response from SubscribeAddOnHosting is returned unchanged. The audit entry
                ' below is written after the call returns, whatever that response reports.
                response = SubscribeAddOnHosting(addOnHostingRequest, False)
                Try
                    ' Audit errors are swallowed so that a logging failure cannot replace the
                    ' subscription response.
                    RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, _
                                                           Utility.Constants.EventGroup.WHMCS_Addon,
                                                           Utility.Constants.EventItem.WHMCS_Addon_Subscription, _
                                                           $"SubscribeWHMCSAddOn: Inserted WHMCS Add-On request to subscribe in database/queue successfully.", _
                                                           $"SubscribeWHMCSAddOn: Inserted WHMCS Add-On request to subscribe in database/queue successfully. Parameters: id=" & id & ", userid=" & userid & ", serviceid=" & serviceid & ", addonid=" & addonid & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, _
                                                           Utility.Constants.ResponseType.Information, AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Handles any exception raised after the lookup phase, such as a failed
                ' conversion, a payment group or cycle lookup, or SubscribeAddOnHosting itself. It
                ' builds a failure response and then attempts a Failure audit entry, whose own
                ' errors are ignored.
                response = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAddonSubscriptionFailed, $"Error in processing whmcs addon subscription request. Details: {ex.Message}", False)
                Try
                    RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, _
                                                           Utility.Constants.EventGroup.WHMCS_Addon,
                                                           Utility.Constants.EventItem.WHMCS_Addon_Subscription, _
                                                           $"SubscribeWHMCSAddOn: Error in subscribing WHMCS Add-On request. Parameters: Reason={ResponseCodes.TalriRelAddonSubscriptionFailed.ToString}Error in processing whmcs addon subscription request. Details: {ex.Message}", _
                                                           $"SubscribeWHMCSAddOn: Inserted WHMCS Add-On request in database/queue successfully. Parameters: id=" & id & ", userid=" & userid & ", serviceid=" & serviceid & ", addonid=" & addonid & ", Reason=" & ResponseCodes.TalriRelAddonSubscriptionFailed.ToString & $"Error in processing whmcs addon subscription request. Details: {ex.Message}" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, _
                                                           Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch ex2 As Exception

                End Try
            End Try
            ' Both the success path and the failure path end here, so the final response message
            ' is always written to the WHMCS log.
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubscribeWHMCSAddOn", Nothing, Nothing, response.ResponseMessage)
            Return response


        Else
            ' Failed authentication is recorded in the audit log when possible. The exception that
            ' follows is thrown even if the audit write fails.
            Try
                RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, _
                                                           Utility.Constants.EventGroup.WHMCS_Addon,
                                                           Utility.Constants.EventItem.WHMCS_Addon_Subscription, _
                                                           $"SubscribeWHMCSAddOn: Error in updating WHMCS Add-On. Parameters: Reason={ResponseCodes.AuthenticationFailed.ToString} Invalid API credentials or client IP or API status is disabled.", _
                                                           $"SubscribeWHMCSAddOn: Error in updating WHMCS Add-On. Parameters: Reason={ResponseCodes.AuthenticationFailed.ToString} Invalid API credentials or client IP or API status is disabled.", _
                                                           Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception
                'Nothing to do
            End Try
            ' Throwing, rather than returning a ResponseArguments, makes the SOAP client receive a
            ' fault for bad credentials.
            Throw New AuthenticationException(ResponseCodes.AuthenticationFailed.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If


    End Function

#End Region

#Region "Cancel Addon into TalriRel Hosting service request"

    ''' <summary>
    ''' Cancels the TalriRel add-on subscription mapped to the WHMCS add-on id. serviceid and
    ''' addonid are only written to the audit entry and play no part in the lookup.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to cancel whmcs addon in talrirel")>
    <SoapHeader("MPHeader")>
    Public Function CancelWHMCSAddOn(id As String, userid As String, serviceid As String, addonid As String) As BO.ResponseArguments
        Dim actionName = "Cancel whmcs addon in TalriRel"
        Dim AddonSubscriptionId As String = String.Empty
        ' The same header and Validate() gate as subscribe, with the same audit-then-throw outcome
        ' on failure.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim response As BO.ResponseArguments
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "CancelWHMCSAddOn", Nothing, Nothing, $"starting to cancel whmcs addon: {id} in talrirel")
            Try
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "CancelWHMCSAddOn", Nothing, Nothing, $"fetching whmcs associated talrirel sold addon account")
                ' The reader is declared inside the outer Try, so its lifetime is limited to this
                ' lookup.
                Dim whmcsHostingDR As SqlClient.SqlDataReader = Nothing
                Try
                    ' Rows are looked up by the addon's own id, not by serviceid. Only the first
                    ' row with type "15" is used, and the user id is checked only on that row. If
                    ' no row matches, AddonSubscriptionId stays empty, CInt fails below, and the
                    ' caller gets a TalriRelAddonSubscriptionFailed response.
                    whmcsHostingDR = Subscriptions.GetWHMCSToMPHostingByWHMCSHostingAndHostingTypeId(id, 15, MPHeader.CompanyId)
                    ' Rows are scanned in order. Exit While stops the scan at the first type "15"
                    ' row, so any later matches are ignored.
                    While whmcsHostingDR.Read()
                        If whmcsHostingDR("MPHostingTypeId") = "15" Then
                            AddonSubscriptionId = whmcsHostingDR("MPHostingId")
                            ' The mismatch check happens after AddonSubscriptionId is assigned.
                            ' The throw still discards it, because the Catch below returns before
                            ' the id is used.
                            If whmcsHostingDR("WHMCS_UserId") <> userid Then
                                whmcsHostingDR.Close()
                                Throw New ArgumentException("Invalid userid was provided for cancel addon request")
                            End If
                            Exit While
                        End If
                    End While
                Catch ex As Exception
                    ' Lookup failures, including a user mismatch, are reported as
                    ' TalriRelAccountNotFound. Message text containing "no records found" gets the
                    ' fixed not-found wording.
                    Dim ResponseArguments As BO.ResponseArguments
                    If ex.Message.ToLower.Contains("no records found") Then
                        ResponseArguments = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAccountNotFound, "WHMCS associated hosting service account was not found on TalriRel server", False)
                    Else
                        ResponseArguments = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAccountNotFound, $"Error in fetching whmcs account information. Details: {ex.Message}", False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "CancelWHMCSAddOn", Nothing, Nothing, ResponseArguments.ResponseMessage)
                    Return ResponseArguments
                Finally
                    ' Runs on the early Return as well, so the reader is closed whether the lookup
                    ' succeeds or fails.
                    If whmcsHostingDR IsNot Nothing AndAlso Not whmcsHostingDR.IsClosed Then whmcsHostingDR.Close()
                    whmcsHostingDR = Nothing
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "CancelWHMCSAddOn", Nothing, Nothing, $"inserting request into talrirel database/queue for cancelling whmcs associated talrirel addon account: {AddonSubscriptionId}")

                ' The subscription is cancelled under the same hosting type 15 used for the
                ' lookup. The response from UpdateSubscriptionStatus is returned as is, and the
                ' audit entry below is written whatever it contains.
                response = UpdateSubscriptionStatus(CInt(AddonSubscriptionId), 15, BO.Hosting.Constants.ServiceActions.Cancel, "Addon cancel via WHMCS", False)
                Try
                    RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, _
                                                           Utility.Constants.EventGroup.WHMCS_Addon,
                                                           Utility.Constants.EventItem.WHMCS_Addon_Cancel, _
                                                           $"CancelWHMCSAddOn: Inserted WHMCS Add-On request in database/queue for cancelling successfully.", _
                                                           $"CancelWHMCSAddOn: Inserted WHMCS Add-On request in database/queue for cancelling successfully. Parameters: id=" & id & ", userid=" & userid & ", serviceid=" & serviceid & ", addonid=" & addonid & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, _
                                                           Utility.Constants.ResponseType.Information, AuditAccount)
                Catch ex As Exception
                    'do nothing
                End Try

            Catch ex As Exception

                ' Unlike subscribe, this failure path writes no audit entry. It reuses the
                ' TalriRelAddonSubscriptionFailed code and the subscription-processing message
                ' text.
                response = New BO.ResponseArguments(actionName, ResponseCodes.TalriRelAddonSubscriptionFailed, $"Error in processing whmcs addon subscription request. Details: {ex.Message}", False)

            End Try
            ' Reached by both the success path and the failure path, so the final message is
            ' always logged.
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "CancelWHMCSAddOn", Nothing, Nothing, response.ResponseMessage)
            Return response
        Else

            ' Audit errors are ignored so that the AuthenticationException below is always thrown.
            Try
                RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(Date.Now, _
                                                           Utility.Constants.EventGroup.WHMCS_Addon,
                                                           Utility.Constants.EventItem.WHMCS_Addon_Cancel, _
                                                           $"CancelWHMCSAddOn: Error in cancelling WHMCS Add-On. Parameters: Reason={ResponseCodes.AuthenticationFailed.ToString} Invalid API credentials or client IP or API status is disabled.", _
                                                           $"CancelWHMCSAddOn: Error in cancelling WHMCS Add-On. Parameters: Reason={ResponseCodes.AuthenticationFailed.ToString} Invalid API credentials or client IP or API status is disabled.", _
                                                           Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception
                'Nothing to do

            End Try
            Throw New AuthenticationException(ResponseCodes.AuthenticationFailed.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#End Region

End Class

