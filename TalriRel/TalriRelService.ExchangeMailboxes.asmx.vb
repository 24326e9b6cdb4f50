Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Hosted Exchange"

    ''' <summary>
    ''' Public Web-Method to retrieve list of mailbox status types
    ''' </summary>
    ''' <returns>List of mailbox status types</returns>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox status types")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxStatus() As String()
        ' AndAlso short-circuits, so Validate() is never called when the header is missing. A
        ' missing header and a failed validation both take the same rejection path below. Every
        ' web method in this region uses this guard.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The fetch sits outside the Try. An exception from it reaches the client as a SOAP
            ' fault, and no success entry is written.
            Dim Result As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxStatus()
            ' The audit write is wrapped so a logging failure can never stop a valid result from
            ' being returned. The empty Catch discards that failure without trace.
            Try
                ' Only success entries carry CompanyId, EmployeeId and APIUserName from the
                ' header. Failure entries leave them out, since the header may be Nothing on that
                ' path.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxStatus: List of all mailbox status fetched successfully.", "GetMailboxStatus: List of all mailbox status fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return Result
        Else
            ' The failure entry is written before the throw, and its own errors are swallowed. The
            ' rejection below therefore always happens, even if logging fails.
            Try
                ' Both text arguments get the same string. Unlike the thrown message, it has no
                ' comma between the reason code and the readable reason: the stored text reads
                ' "Reason=", then the code, a space, then "Invalid API credentials...". Date.Now
                ' is server local time, not UTC, in every entry this region writes.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxStatus: Error in getting List of all mailbox status. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "GetMailboxStatus: Error in getting List of all mailbox status. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' ASMX returns this exception to the caller as a SOAP fault. The message starts with
            ' the Invalid_API_Credentials_Or_IP code as text, then a comma and the readable
            ' reason. Every method in this region throws the same text.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to retrieve list of mailbox templates
    ''' </summary>
    ''' <param name="OrganizationId">Organization Id</param>
    ''' <returns>List of mailbox templates</returns>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox templates")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxTemplates(OrganizationId As Integer) As String()
        ' Validate() takes no arguments, so it must read what it checks from state outside its
        ' argument list, such as MPHeader. ASMX fills MPHeader from the incoming SOAP header named
        ' by the SoapHeader attribute before this body runs.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The company always comes from the authenticated header, never from a request
            ' parameter. Only OrganizationId is supplied by the caller.
            Dim Result As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxTemplates(OrganizationId, MPHeader.CompanyId)
            ' This point is reached only once GetMailboxTemplates has returned. If that call
            ' throws, the request ends as a fault before any audit entry is attempted.
            Try
                ' The detail records only header values, so the OrganizationId the caller asked
                ' for is not part of the entry. The & operator turns each id into text and treats
                ' a Nothing UserName as an empty string. For example, CompanyId 12, EmployeeId 7
                ' and no user name give "Parameters: CompanyId=12, EmployeeId=7, APIUserName=".
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxTemplates: List of all mailbox templates fetched successfully.", "GetMailboxTemplates: List of all mailbox templates fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Result is returned as received, with no check for Nothing or an empty array. The
            ' success entry above is written in every case that reaches this line.
            Return Result
        Else
            ' The rejection follows the same pattern as GetMailboxStatus: it logs under
            ' HostedExchange with ExchangeMailboxInfo, discards any logging error, then throws.
            Try
                ' The detail text is identical to the message text. Nothing from the request, not
                ' even OrganizationId, is recorded for a rejected call.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxTemplates: Error in getting List of all mailbox templates. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "GetMailboxTemplates: Error in getting List of all mailbox templates. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The throw follows the logging Try, so the client sees this fault only after the
            ' failure entry has been attempted, whether or not it was stored.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    'Public Web-Method to retrieve list of organization mailboxes

    ''' <summary>
    ''' Public Web-Method to retrieve list of organization mailboxes
    ''' </summary>
    ''' <param name="OrganizationId">Organization Id</param>
    ''' <param name="DisplayName">Display Name</param>
    ''' <param name="UPNOrEmail">User Principal Name Or Email</param>
    ''' <returns>List of organization mailboxes</returns>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of organization mailboxes")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxListing(OrganizationId As Integer, DisplayName As String, UPNOrEmail As String) As Hosting.ServiceMangement.ExchangeManagement.ExchangeMailbox()
        ' Neither DisplayName nor UPNOrEmail is checked here for Nothing or empty. Both go to the
        ' backend as received, so any rule about blank filters is applied there, not in this
        ' method.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The filters are passed as UPNOrEmail then DisplayName, the reverse of this method's
            ' own parameter order. ToArray turns the returned collection into the array type this
            ' web method declares.
            Dim Result As Hosting.ServiceMangement.ExchangeManagement.ExchangeMailbox() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxListing(OrganizationId, MPHeader.CompanyId, UPNOrEmail, DisplayName).ToArray()
            ' Reaching this point means the listing call and ToArray have both completed. An empty
            ' listing still gets a success entry, since nothing here checks the count.
            Try
                ' This success entry is filed under EventGroup.Mailbox, while the failure entry
                ' below uses EventGroup.HostedExchange.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Mailbox, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxListing: List of all mailboxes of current organization fetched successfully.", "GetMailboxListing: List of all mailboxes of current organization fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The array keeps the order of the backend's collection. This method adds no
            ' filtering, sorting or paging of its own.
            Return Result
        Else
            Try
                ' Only this failure entry uses EventGroup.HostedExchange. A search by event group
                ' therefore finds listing successes and listing rejections under different groups.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxListing: Error in getting List of all mailboxes of current organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "GetMailboxListing: Error in getting List of all mailboxes of current organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The fault text is the same for every method in the region. A client can read the
            ' code before the first comma the same way whichever method refused it.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to add exchange mailbox

    <WebMethod(EnableSession:=True, Description:="Public Web-Method to add exchange mailbox")>
    <SoapHeader("MPHeader")>
    Public Function AddExchangeMailbox(ExMailbox As Hosting.ServiceMangement.ExchangeManagement.ExchangeMailbox, OrganizationId As Integer) As BusinessObjects.ResponseArguments
        ' ExMailbox is not checked for Nothing or missing fields here, so AddMailbox alone decides
        ' whether it is acceptable. Any audit entry for a successful add can come only from that
        ' call, which is why AuditAccount is passed along.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Unlike the read methods, no success entry is written here. AuditAccount is handed to
            ' the backend call, and its ResponseArguments are returned unchanged.
            Return Hosting.ServiceMangement.ExchangeManagement.AddMailbox(ExMailbox, OrganizationId, MPHeader.CompanyId, AuditAccount)
        Else
            ' A failed audit write cannot hide the rejection. Errors from InsertAuditLog are
            ' dropped, and the throw below still runs.
            Try
                ' Rejected adds are filed under EventItem.AddMailbox rather than
                ' ExchangeMailboxInfo, which groups them with add operations. No field of
                ' ExMailbox and no OrganizationId is written to the entry.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.AddMailbox, "AddExchangeMailbox: Error in adding mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "AddExchangeMailbox: Error in adding mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' A request with no SOAP header reaches this throw without Validate() ever being
            ' called, yet gets the same message as one whose credentials failed.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to disable Exchange Mailbox

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to disable Exchange Mailbox")>
    <SoapHeader("MPHeader")>
    Public Function DisableExchangeMailbox(OrganizationId As Integer, MailboxUPN As String, AddJob As Boolean) As BusinessObjects.ResponseArguments
        ' The only check made here is on the header. MailboxUPN is not tested for Nothing or
        ' format before it goes to the backend, and AddJob is passed on as given.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' MailboxUPN and AddJob are forwarded unchanged. EnableExchangeMailbox and
            ' RemoveExchangeMailbox use the same argument shape.
            Return Hosting.ServiceMangement.ExchangeManagement.DisableMailbox(OrganizationId, MPHeader.CompanyId, MailboxUPN, AddJob, AuditAccount)
        Else
            ' The Try covers only the audit write. The rejection itself is outside it and cannot
            ' be swallowed.
            Try
                ' Rejected disables get their own EventItem.DisableMailbox. The mailbox named by
                ' MailboxUPN is not recorded in the entry.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.DisableMailbox, "DisableExchangeMailbox: Error in disabling exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "DisableExchangeMailbox: Error in disabling exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The caller receives the same fault text as every other method here, so the disable
            ' request cannot be retried with success until the header validates.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to enable Exchange Mailbox

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to enable Exchange Mailbox")>
    <SoapHeader("MPHeader")>
    Public Function EnableExchangeMailbox(OrganizationId As Integer, MailboxUPN As String, AddJob As Boolean) As BusinessObjects.ResponseArguments
        ' A request with a missing or invalid header never reaches the backend enable call. The
        ' guard is identical to the one in the disable and remove methods.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Only the backend method differs from DisableExchangeMailbox. Company, UPN, AddJob
            ' and AuditAccount travel in the same positions, and the ResponseArguments come back
            ' unchanged.
            Return Hosting.ServiceMangement.ExchangeManagement.EnableMailbox(OrganizationId, MPHeader.CompanyId, MailboxUPN, AddJob, AuditAccount)
        Else
            Try
                ' Rejected enables are filed under EventItem.EnableMailbox. As with the other
                ' rejections, the target UPN is not part of the text.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.EnableMailbox, "EnableExchangeMailbox: Error in enabling exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "EnableExchangeMailbox: Error in enabling exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The message is the same fixed text as elsewhere, with no mention of the enable
            ' request or its mailbox.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to remove Exchange Mailbox

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove Exchange Mailbox")>
    <SoapHeader("MPHeader")>
    Public Function RemoveExchangeMailbox(OrganizationId As Integer, MailboxUPN As String, AddJob As Boolean) As BusinessObjects.ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' AddJob is passed through as given; this method attaches no meaning to it. No success
            ' entry is written at this layer, so any record of the removal depends on the backend
            ' call that receives AuditAccount.
            Return Hosting.ServiceMangement.ExchangeManagement.RemoveMailbox(OrganizationId, MPHeader.CompanyId, MailboxUPN, AddJob, AuditAccount)
        Else
            Try
                ' Rejected removals are filed under EventItem.RemoveMailbox, which keeps them
                ' apart from rejected disables and enables in the audit log.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.RemoveMailbox, "RemoveExchangeMailbox: Error in removing exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "RemoveExchangeMailbox: Error in removing exchange mailbox. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The removal is refused before any backend call, so a rejected request cannot have
            ' changed the mailbox.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to retrieve mailbox General Settings

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox General Settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxGeneralSettings(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.MailboxGeneralSettings
        ' This method returns one settings object rather than an array, so there is no ToArray
        ' step between the fetch and the log.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The result is captured before logging, so the success entry is written only after
            ' the fetch has returned.
            Dim Result As Hosting.ServiceMangement.ExchangeManagement.MailboxGeneralSettings = Hosting.ServiceMangement.ExchangeManagement.GetMailboxGeneralSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                ' MailboxUPN is not among the logged parameters. The entry shows which company,
                ' employee and API user fetched settings, but not for which mailbox.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxGeneralSettings: Mailbox General Settings are fetched successfully.", "GetMailboxGeneralSettings: Mailbox General Settings are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' Result goes back unchanged. If the backend returned Nothing, the caller receives
            ' Nothing, and the success entry has already been written.
            Return Result
        Else
            Try
                ' Rejected reads share EventItem.ExchangeMailboxInfo, so this entry can be told
                ' apart from other rejected reads only by its message text.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxGeneralSettings: Error in getting mailbox general settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "GetMailboxGeneralSettings: Error in getting mailbox general settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The throw ends the request here, and the settings fetch above is never attempted for
            ' this caller.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to update mailbox general settings

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox general settings")>
    <SoapHeader("MPHeader")>
    Public Function UpdateMailboxGeneralSettings(OrganizationId As Integer, MailboxUPN As String, MGSettings As Hosting.ServiceMangement.ExchangeManagement.MailboxGeneralSettings) As BusinessObjects.ResponseArguments
        ' Nothing in MGSettings, including a Nothing value, is validated here. The backend's
        ' ResponseArguments are the only report of whether the update was applied.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' MGSettings is forwarded as received, and the backend's ResponseArguments are
            ' returned without change.
            Return Hosting.ServiceMangement.ExchangeManagement.UpdateMailboxGeneralSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, MGSettings, AuditAccount)
        Else
            Try
                ' Update rejections are filed under EventItem.UpdateMailboxGeneralSettings, an
                ' item the two primary-address methods below also use.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.UpdateMailboxGeneralSettings, "UpdateMailboxGeneralSettings: Error in updating mailbox general settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "UpdateMailboxGeneralSettings: Error in updating mailbox general settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The fault carries only the credentials code and text, never details of the settings
            ' that were sent.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to retrieve mailbox Email Addresses

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox Email Addresses")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxEmailAddresses(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.MailboxEmailAddress()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' ToArray converts the returned collection into the array type this web method
            ' declares.
            Dim Result As Hosting.ServiceMangement.ExchangeManagement.MailboxEmailAddress() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxEmailAddresses(OrganizationId, MPHeader.CompanyId, MailboxUPN).ToArray()
            ' The success entry is written even when the mailbox has no addresses, since the array
            ' length is not checked.
            Try
                ' Only header values are recorded. The mailbox UPN whose addresses were read does
                ' not appear in the entry.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxEmailAddresses: Mailbox Email Addresses are fetched successfully.", "GetMailboxEmailAddresses: Mailbox Email Addresses are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The array is returned in the order of the backend's collection, with no filtering or
            ' sorting added here.
            Return Result
        Else
            Try
                ' This rejection also uses ExchangeMailboxInfo, like the other read methods.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.ExchangeMailboxInfo, "GetMailboxEmailAddresses: Error in getting mailbox email addresses. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "GetMailboxEmailAddresses: Error in getting mailbox email addresses. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The client sees the same fault as for every other refused method.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to add mailbox email address

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to add mailbox email address")>
    <SoapHeader("MPHeader")>
    Public Function AddMailboxEmailAddress(OrganizationId As Integer, MailboxUPN As String, MBEmailAddress As Hosting.ServiceMangement.ExchangeManagement.MailboxEmailAddress) As BusinessObjects.ResponseArguments
        ' MBEmailAddress is not checked here for Nothing or format before it is forwarded.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The backend's ResponseArguments are returned unchanged, and no success entry is
            ' written at this layer.
            Return Hosting.ServiceMangement.ExchangeManagement.AddMailboxEmailAddress(OrganizationId, MPHeader.CompanyId, MailboxUPN, MBEmailAddress, AuditAccount)
        Else
            Try
                ' This rejection is filed under EventItem.AddMailbox, the same item used by
                ' AddExchangeMailbox.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.AddMailbox, "AddMailboxEmailAddress: Error in adding mailbox email address. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "AddMailboxEmailAddress: Error in adding mailbox email address. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The throw follows the audit attempt, so the client gets this fault whether or not
            ' the entry was stored.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to set mailbox email address as primary

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to set mailbox email address as primary")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxEmailAddressAsPrimary(OrganizationId As Integer, MailboxUPN As String, EmailAddress As String) As BusinessObjects.ResponseArguments
        ' EmailAddress is passed as given. This method does not check that the address already
        ' belongs to MailboxUPN; only the backend can reject a mismatch.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The False argument is the only difference from
            ' SetMailboxEmailAddressAsPrimaryAndUPN, which passes True.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxEmailAddressAsPrimary(OrganizationId, MPHeader.CompanyId, MailboxUPN, EmailAddress, False, AuditAccount)
        Else
            Try
                ' Rejections of both primary-address methods are filed under
                ' EventItem.UpdateMailboxGeneralSettings.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.UpdateMailboxGeneralSettings, "SetMailboxEmailAddressAsPrimary: Error in setting mailbox email address as primary. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "SetMailboxEmailAddressAsPrimary: Error in setting mailbox email address as primary. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The fault text is identical to the rejection from
            ' SetMailboxEmailAddressAsPrimaryAndUPN.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    'Public Web-Method to set mailbox email address as primary and UPN

    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to set mailbox email address as primary and UPN")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxEmailAddressAsPrimaryAndUPN(OrganizationId As Integer, MailboxUPN As String, EmailAddress As String) As BusinessObjects.ResponseArguments
        ' The guard and the arguments match SetMailboxEmailAddressAsPrimary. Only the flag passed
        ' below differs, so any change to either method's validation should be made to both.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' True is the only difference from SetMailboxEmailAddressAsPrimary, which passes
            ' False.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxEmailAddressAsPrimary(OrganizationId, MPHeader.CompanyId, MailboxUPN, EmailAddress, True, AuditAccount)
        Else
            Try
                ' The message text names the method, so entries filed under the shared
                ' UpdateMailboxGeneralSettings item can still be told apart from plain
                ' primary-address rejections.
                SystemSettings.InsertAuditLog(Date.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.HostedExchange, RendaVik.TalriRel.Utility.Constants.EventItem.UpdateMailboxGeneralSettings, "SetMailboxEmailAddressAsPrimaryAndUPN: Error in setting mailbox email address as primary and UPN. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", "SetMailboxEmailAddressAsPrimaryAndUPN: Error in setting mailbox email address as primary and UPN. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & " Invalid API credentials or client IP or API status is disabled.", RendaVik.TalriRel.Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' As everywhere in this region, a rejected call leaves the backend untouched and ends
            ' with this fault.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Invalid_API_Credentials_Or_IP.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region 'Hosted Exchange

End Class
