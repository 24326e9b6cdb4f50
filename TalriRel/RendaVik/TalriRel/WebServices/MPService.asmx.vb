' Exposes SOAP web methods on TalriRelService that switch the Skype4B package of a hosting and
' that read or set the add-ons sold on a hosting. Each method first needs the SoapHeader bound to
' MPHeader and a passing Validate() call. After that, the header's CompanyId and the HostingId
' argument scope the SwitchPackage or LyncManagement call. Write methods wrap the outcome in a
' ResponseArguments and map argument exceptions to response codes. Read methods return the data
' directly and throw when authentication fails. Every path writes an entry through
' SystemSettings.InsertAuditLog, and each such write sits in its own Try, so a logging failure is
' swallowed rather than changing the result.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.Utility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Utility = RendaVik.TalriRel.Utility

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' Queues a package change for a Skype4B hosting and reports the outcome as a ResponseArguments
    ''' rather than throwing, so callers must read ResponseCode and ResponseStatus. On success, the
    ''' task id returned by SwitchPackage goes into the message text and is also passed as the last
    ''' constructor argument. The SoapHeader attribute makes ASP.NET fill MPHeader from the incoming
    ''' SOAP header before the body runs.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Switch Skype4B Subscription/Package"), _
    SoapHeader("MPHeader")> _
    Public Function SwitchLyncSubscription(ByVal HostingId As Integer, ByVal NewPackageId As Integer, ByVal CycleId As Integer, ByVal Comments As String) As BusinessObjects.ResponseArguments
        ' Comments is sanitized before the authentication check, so the cleaned text is what
        ' SwitchPackage receives; the integer arguments get no such step.
        Comments = Utility.Utility.Sanitize(Comments)

        ' AndAlso short-circuits, so Validate runs only when a header arrived, and a request
        ' without a header goes straight to the authentication-failure branch.
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            ' Declared without a value, but every branch of the following Try assigns it, so it is
            ' always set when it is read after End Try.
            Dim SwitchLyncSubscriptionResponse As BusinessObjects.ResponseArguments
            Try
                ' The service type is fixed to Skype4B, and the company and employee come from the
                ' header, not from the arguments. HostingId, NewPackageId and CycleId are passed
                ' on as given, so any rejection inside SwitchPackage surfaces as one of the
                ' exceptions handled below.
                Dim TaskId As String = BusinessObjects.Hosting.ServiceHostingBase.SwitchPackage(HostingId, MPHeader.CompanyId, BusinessObjects.Hosting.Constants.ServiceTypes.Skype4B, MPHeader.EmployeeId, NewPackageId, CycleId, Comments)
                SwitchLyncSubscriptionResponse = New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.OK, "Operation was successfull. Task is added to Service Queue having ID: " & TaskId, True, TaskId)
                ' The success audit write has its own Try. Without it, a failing InsertAuditLog
                ' would land in the outer Catch ex As Exception and overwrite the successful
                ' response with InternalServerError, even though the task was already queued.
                Try
                    Dim ResponseStatusTitle As String = "SwitchLyncSubscription: Skype4B subscription updated successfully. Task is added to Service Queue having ID: " & TaskId
                    ' The detailed text adds the call parameters and caller identity to the title;
                    ' the Comments value is not recorded.
                    Dim Logs As String = "SwitchLyncSubscription: Skype4B subscription updated successfully. Task is added to Service Queue having ID: " & TaskId & " Parameters: HostingId=" & HostingId & ", NewPackageId=" & NewPackageId & ", CycleId=" & CycleId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.HostingServices, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As System.ArgumentNullException
                ' Catch order matters: ArgumentNullException and ArgumentOutOfRangeException both
                ' derive from ArgumentException, so they must come before it to get their own
                ' clauses. A null argument maps to InvalidRequiredParameters, and the exception
                ' message becomes ResponseMessage.
                SwitchLyncSubscriptionResponse = New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.InvalidRequiredParameters, ex.Message, False)
            Catch ex As System.ArgumentOutOfRangeException
                ' An out-of-range value gets the same InvalidArgumentValue code as a general
                ' ArgumentException; for example, an ArgumentOutOfRangeException raised for
                ' CycleId yields InvalidArgumentValue with status False.
                SwitchLyncSubscriptionResponse = New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.InvalidArgumentValue, ex.Message, False)
            Catch ex As System.ArgumentException
                SwitchLyncSubscriptionResponse = New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.InvalidArgumentValue, ex.Message, False)
            Catch ex As Exception
                ' Any other exception becomes InternalServerError, and its raw message is returned
                ' to the caller and written to the error audit entry.
                SwitchLyncSubscriptionResponse = New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.InternalServerError, ex.Message, False)
            End Try

            ' Only responses built in the Catch blocks reach this branch, because the success
            ' response is built with OK and True. For example, an ArgumentNullException gives
            ' InvalidRequiredParameters and False, so the entry records
            ' Reason=InvalidRequiredParameters followed by the exception message.
            If (SwitchLyncSubscriptionResponse.ResponseCode <> BusinessObjects.Constants.ResponseCodes.OK Or SwitchLyncSubscriptionResponse.ResponseStatus = False) Then
                Try
                    Dim ResponseStatusTitle As String = "SwitchLyncSubscription: Error while updating Skype4B subscription. Parameters: Reason=" & SwitchLyncSubscriptionResponse.ResponseCode.ToString() & " " & SwitchLyncSubscriptionResponse.ResponseMessage
                    ' Unlike the success entry, this text puts the failure reason between the call
                    ' parameters and the caller identity.
                    Dim Logs As String = "SwitchLyncSubscription: Error while updating Skype4B subscription. Parameters: HostingId=" & HostingId & ", NewPackageId=" & NewPackageId & ", CycleId=" & CycleId & ", Reason=" & SwitchLyncSubscriptionResponse.ResponseCode.ToString() & " " & SwitchLyncSubscriptionResponse.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.HostingServices, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
                Catch ex As Exception

                End Try
            End If

            Return SwitchLyncSubscriptionResponse
        Else
            ' MPHeader may be Nothing in this branch, so neither failure text reads CompanyId,
            ' EmployeeId or UserName, and the title and detailed text are identical.
            Try
                Dim ResponseStatusTitle As String = "SwitchLyncSubscription: Error while updating Skype4B subscription. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "SwitchLyncSubscription: Error while updating Skype4B subscription. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.HostingServices, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' Write methods report an authentication failure as a ResponseArguments with status
            ' False instead of throwing, the same shape as their other error results.
            Return New BusinessObjects.ResponseArguments("Switch Skype4B Subscription", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''' <summary>
    ''' Returns the policies of one sold add-on on a hosting, read through a LyncManagement scoped
    ''' to the header's company and the given HostingId. The result is the data itself, so there is
    ''' no response code to carry errors; failures either throw or propagate.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Sold Addon Policies"), _
    SoapHeader("MPHeader")> _
    Public Function GetLyncAddonPolicies(ByVal HostingId As Integer, ByVal SoldAddonId As Integer) As BusinessObjects.Hosting.ServiceMangement.Policies
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            ' A new LyncManagement is built on each call from the header's CompanyId and the
            ' HostingId; no instance is kept between requests.
            Dim LyncMgmt As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
            ' This call is outside any Try, so an exception from the constructor or from
            ' GetAddonPolicies reaches the caller, and no audit entry is written for that request.
            Dim Policies As BusinessObjects.Hosting.ServiceMangement.Policies = LyncMgmt.GetAddonPolicies(SoldAddonId)
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonPolicies: Skype4B Add-On policies fetched successfully."
                Dim Logs As String = "GetLyncAddonPolicies: Skype4B Add-On policies fetched successfully. Parameters: HostingId=" & HostingId & ", SoldAddonId=" & SoldAddonId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Read methods log under the Lync event group with the RendaVikAPI item, not under
                ' HostingServices as the package switch does.
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
            Catch ex As Exception

            End Try
            ' The result of GetAddonPolicies is returned as is; this method adds no filtering or
            ' checks.
            Return Policies
        Else
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonPolicies: Error while getting Skype4B Add-On policies. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "GetLyncAddonPolicies: Error while getting Skype4B Add-On policies. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' A read method has no status object to return, so it throws on authentication
            ' failure, and ASP.NET sends an unhandled exception from a web method back to the SOAP
            ' client as a fault.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Same flow as the policy lookup, but returns the sold add-on's resources as a list of
    ''' ResourceInfo, the element type that SetLyncSoldAddonResources accepts.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Sold Addon Resources"), _
    SoapHeader("MPHeader")> _
    Public Function GetLyncAddonResources(ByVal HostingId As Integer, ByVal SoldAddonId As Integer) As List(Of BusinessObjects.Hosting.ResourceInfo)
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim LyncMgmt As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
            ' As in the other reads, exceptions from the lookup are not caught and reach the
            ' caller before any audit entry is written.
            Dim Resources As List(Of BusinessObjects.Hosting.ResourceInfo) = LyncMgmt.GetAddonResources(SoldAddonId)
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonResources: Skype4B Add-On resources fetched successfully."
                Dim Logs As String = "GetLyncAddonResources: Skype4B Add-On resources fetched successfully. Parameters: HostingId=" & HostingId & ", SoldAddonId=" & SoldAddonId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
            Catch ex As Exception

            End Try
            ' The list comes back exactly as LyncManagement produced it.
            Return Resources
        Else
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonResources: Error while getting Skype4B Add-On resources. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "GetLyncAddonResources: Error while getting Skype4B Add-On resources. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' The message joins the AuthenticationFailure code name and the reason text with a
            ' comma, the same text used by every read method here.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Returns the DID sets of one sold add-on. It follows the other reads: authenticate, fetch
    ''' through a fresh LyncManagement, audit under the Lync group, then return the list, or throw
    ''' when authentication fails.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Sold Addon DID specification"), _
    SoapHeader("MPHeader")> _
    Public Function GetLyncAddonDIDSpecification(ByVal HostingId As Integer, ByVal SoldAddonId As Integer) As List(Of BusinessObjects.Hosting.DIDSet)
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim LyncMgmt As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
            ' Not wrapped in a Try, so lookup errors propagate without an audit entry.
            Dim DIDSpecification As List(Of BusinessObjects.Hosting.DIDSet) = LyncMgmt.GetAddonDIDSpecification(SoldAddonId)
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonDIDSpecification: Skype4B Add-On DID specification fetched successfully."
                Dim Logs As String = "GetLyncAddonDIDSpecification: Skype4B Add-On DID specification fetched successfully. Parameters: HostingId=" & HostingId & ", SoldAddonId=" & SoldAddonId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
            Catch ex As Exception

            End Try
            Return DIDSpecification
        Else
            Try
                Dim ResponseStatusTitle As String = "GetLyncAddonDIDSpecification: Error while getting Skype4B Add-On DID specification. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "GetLyncAddonDIDSpecification: Error while getting Skype4B Add-On DID specification. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Lists the add-ons sold on a hosting. It takes only HostingId because the LyncManagement it
    ''' builds is already scoped to the company and the hosting.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Sold Addons"), _
    SoapHeader("MPHeader")> _
    Public Function GetLyncSoldAddons(ByVal HostingId As Integer) As List(Of BusinessObjects.Hosting.ServiceMangement.SoldAddonInfo)
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim LyncMgmt As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
            ' GetSoldAddons takes no argument; the company and hosting given to the constructor
            ' select which add-ons are listed.
            Dim SoldAddons As List(Of BusinessObjects.Hosting.ServiceMangement.SoldAddonInfo) = LyncMgmt.GetSoldAddons()
            Try
                Dim ResponseStatusTitle As String = "GetLyncSoldAddons: Skype4B sold Add-Ons fetched successfully."
                ' The detailed text records only HostingId and caller identity, because no add-on
                ' id is involved.
                Dim Logs As String = "GetLyncSoldAddons: Skype4B sold Add-Ons fetched successfully. Parameters: HostingId=" & HostingId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
            Catch ex As Exception

            End Try
            Return SoldAddons
        Else
            Try
                ' The authentication-failure texts here, like those of the other reads, carry only
                ' the reason, since the header may be absent.
                Dim ResponseStatusTitle As String = "GetLyncAddonResources: Error while getting Skype4B sold Add-Ons. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "GetLyncAddonResources: Error while getting Skype4B sold Add-Ons. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.RendaVikAPI, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Applies a list of resources to one sold add-on. Like the package switch, it reports the
    ''' outcome as a ResponseArguments, with argument exceptions mapped to response codes instead of
    ''' being thrown.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B Sold Addon Resources"), _
    SoapHeader("MPHeader")> _
    Public Function SetLyncSoldAddonResources(ByVal HostingId As Integer, ByVal SoldAddonId As Integer, ByVal Resources As List(Of BusinessObjects.Hosting.ResourceInfo)) As BusinessObjects.ResponseArguments
        ' Resources goes through SanitizeObj and is reassigned before authentication, so
        ' SetAddonResources receives the sanitized list.
        Resources = Utility.Utility.SanitizeObj(Resources)

        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim SetLyncSoldAddonResourcesResponse As BusinessObjects.ResponseArguments
            Try
                ' Unlike in the read methods, building the LyncManagement happens inside the Try,
                ' so a failure there also becomes a response code instead of an exception.
                Dim LyncMgmt As New BusinessObjects.Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                LyncMgmt.SetAddonResources(SoldAddonId, Resources)
                ' No return value from SetAddonResources is used, so the success response carries
                ' no task id, unlike the package switch.
                SetLyncSoldAddonResourcesResponse = New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.OK, "Operation was successfull.", True)
                ' Kept apart so that a failed audit write cannot be caught by the outer handlers
                ' and turn this success into InternalServerError.
                Try
                    Dim ResponseStatusTitle As String = "SetLyncSoldAddonResources: Skype4B Add-On resources updated successfully."
                    Dim Logs As String = "SetLyncSoldAddonResources: Skype4B Add-On resources updated successfully. Parameters: HostingId=" & HostingId & ", SoldAddonId=" & SoldAddonId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Information, AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As System.ArgumentNullException
                ' Same mapping as the package switch: a null argument gives
                ' InvalidRequiredParameters, out-of-range and other argument errors give
                ' InvalidArgumentValue, and anything else gives InternalServerError, each carrying
                ' the exception message.
                SetLyncSoldAddonResourcesResponse = New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.InvalidRequiredParameters, ex.Message, False)
            Catch ex As System.ArgumentOutOfRangeException
                SetLyncSoldAddonResourcesResponse = New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.InvalidArgumentValue, ex.Message, False)
            Catch ex As System.ArgumentException
                SetLyncSoldAddonResourcesResponse = New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.InvalidArgumentValue, ex.Message, False)
            Catch ex As Exception
                SetLyncSoldAddonResourcesResponse = New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.InternalServerError, ex.Message, False)
            End Try

            ' Reached only for responses built in the Catch blocks; the entry records the response
            ' code name and message together with HostingId and SoldAddonId.
            If (SetLyncSoldAddonResourcesResponse.ResponseCode <> BusinessObjects.Constants.ResponseCodes.OK Or SetLyncSoldAddonResourcesResponse.ResponseStatus = False) Then
                Try
                    Dim ResponseStatusTitle As String = "SetLyncSoldAddonResources: Error while updating Skype4B Add-On resources. Parameters: Reason=" & SetLyncSoldAddonResourcesResponse.ResponseCode.ToString() & " " & SetLyncSoldAddonResourcesResponse.ResponseMessage
                    Dim Logs As String = "SetLyncSoldAddonResources: Error while updating Skype4B Add-On resources. Parameters: HostingId=" & HostingId & ", SoldAddonId=" & SoldAddonId & ", Reason=" & SetLyncSoldAddonResourcesResponse.ResponseCode.ToString() & " " & SetLyncSoldAddonResourcesResponse.ResponseMessage & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
                Catch ex As Exception

                End Try
            End If

            ' The same object is returned whether the call succeeded or failed; callers tell the
            ' two apart by ResponseStatus and ResponseCode.
            Return SetLyncSoldAddonResourcesResponse
        Else
            Try
                ' No header fields are read here, because this branch also runs when MPHeader is
                ' Nothing.
                Dim ResponseStatusTitle As String = "SetLyncSoldAddonResources: Error while updating Skype4B Add-On resources. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                Dim Logs As String = "SetLyncSoldAddonResources: Error while updating Skype4B Add-On resources. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationFailure.ToString() & " Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Lync, Constants.EventItem.SwitchPackage, ResponseStatusTitle, Logs, Constants.ResponseType.Error, AuditAccount)
            Catch ex As Exception

            End Try
            ' As with the package switch, an authentication failure is returned as a response with
            ' status False rather than thrown.
            Return New BusinessObjects.ResponseArguments("Set Sold Addon Resources", BusinessObjects.Constants.ResponseCodes.AuthenticationFailure, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function
End Class
