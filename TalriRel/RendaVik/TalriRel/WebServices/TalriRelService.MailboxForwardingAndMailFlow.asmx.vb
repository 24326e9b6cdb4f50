' Exposes SOAP web methods that read and change Exchange settings for one mailbox in an
' organization: email addresses, forwarding, mail flow, advanced settings, language and time zone,
' and send-on-behalf and send-as options. Each method first requires the MPHeader SOAP header to
' be present and Validate() to pass. It then hands the work to the matching ExchangeManagement
' call, always taking the company id from the header rather than from a parameter. Read methods
' write a Success audit entry after the data comes back, while update and remove methods pass
' AuditAccount downstream and write no entry here on success. A rejected call writes a Failure
' audit entry and then throws AuthenticationException, so no rejected call ever returns a value.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Web.Script.Services
Imports RendaVik.O365.DataModels
Imports Google.Authenticator

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Exchange Management"

#Region "Mailbox Email Address"

    ''' <summary>
    ''' Public Web-Method to remove Mailbox Email Address
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove Mailbox Email Address")>
    <SoapHeader("MPHeader")>
    Public Function RemoveMailboxEmailAddress(OrganizationId As Integer, MailboxUPN As String, MBEmailAddress As Hosting.ServiceMangement.ExchangeManagement.MailboxEmailAddress) As ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when the MPHeader SOAP header was sent.
        ' A missing header and a failed validation both fall into the same rejection branch below.
        ' The same guard opens every web method in this file, so a change to the access rule has
        ' to be repeated in each of them.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The company id comes from the validated header, not from the caller's parameters, so
            ' the caller cannot name another company here. OrganizationId, MailboxUPN and
            ' MBEmailAddress pass through unchecked, and AuditAccount is handed on with them. The
            ' ResponseArguments result is returned as the downstream call produced it, and no
            ' success entry is written in this method.
            Return Hosting.ServiceMangement.ExchangeManagement.RemoveMailboxEmailAddress(OrganizationId, MPHeader.CompanyId, MailboxUPN, MBEmailAddress, AuditAccount)
        Else
            ' The audit write sits in a Try with an empty Catch, so a failing InsertAuditLog is
            ' swallowed and the AuthenticationException below is still thrown. The same pattern
            ' wraps every audit write in this file, which means a broken audit store never changes
            ' what a caller receives.
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "RemoveMailboxEmailAddress: Error in removing mailbox email address." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                ' Summary and description hold the same text on this path and carry no company,
                ' employee or user name, since MPHeader may be Nothing here and reading its
                ' members would throw.
                AuditLogDescription = "RemoveMailboxEmailAddress: Error in removing mailbox email address." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                ' Rejections of this method are logged with EventItem DELETE, matching the remove
                ' operation. Rejected reads use VIEW and rejected updates use UPDATE, so the event
                ' item tells the three kinds apart in the audit log.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.DELETE, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            ' The message starts with the string form of the AccessDeniedError code followed by a
            ' fixed explanation. Because Validate() only yields True or False, callers get this
            ' one message whether the credentials, the client IP or the API status caused the
            ' refusal.
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "Mailbox Forwarding"

    ''' <summary>
    ''' Public Web-Method to retrieve mailbox Forwarding settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox Forwarding settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxForwarding(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.Forwarding
        ' Same header-and-Validate guard as the other web methods; on success the read happens
        ' first and the audit entry second.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The fetch runs outside the audit Try, so an exception from GetMailboxForwarding
            ' propagates to the SOAP caller and no Success entry is written for that call.
            Dim mbForwarding As Hosting.ServiceMangement.ExchangeManagement.Forwarding = Hosting.ServiceMangement.ExchangeManagement.GetMailboxForwarding(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxForwarding: Mailbox Forwarding settings are fetched successfully."
                ' Unlike the rejection branch, the success description appends CompanyId,
                ' EmployeeId and the API user name from MPHeader, which the guard has shown is not
                ' Nothing. CType turns the ids into text so they can be concatenated.
                AuditLogDescription = "GetMailboxForwarding: Mailbox Forwarding settings are fetched successfully." + _
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                ' Logged as EventItem VIEW with ResponseType Success. DateTime.Now records local
                ' server time, not UTC, so entries from this file are in local time.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' The fetched settings are returned even when the audit write failed, because that
            ' failure was caught above.
            Return mbForwarding
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxForwarding: Error in getting mailbox Forwarding settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailboxForwarding: Error in getting mailbox Forwarding settings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            ' Rejected reads throw after logging, so the client receives a SOAP fault from the
            ' ASMX runtime rather than an empty Forwarding object.
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox forwarding settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox forwarding settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxForwarding(OrganizationId As Integer, MailboxUPN As String, MBForwarding As Hosting.ServiceMangement.ExchangeManagement.Forwarding) As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' MBForwarding is passed on exactly as received, with no check on its contents here.
            ' The downstream ResponseArguments is returned unchanged, and any exception it raises
            ' is not caught in this method.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxForwarding(OrganizationId, MPHeader.CompanyId, MailboxUPN, MBForwarding, AuditAccount)
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "SetMailboxForwarding: Error in updating mailbox forwarding settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "SetMailboxForwarding: Error in updating mailbox forwarding settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                ' Update rejections are tagged EventItem UPDATE, which separates them from
                ' rejected reads (VIEW) and the rejected removal (DELETE) in the audit log.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.UPDATE, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            ' Control never reaches End If on this branch; the throw is the only way out once the
            ' guard fails.
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "Mailbox MailFlow"

    ''' <summary>
    ''' Public Web-Method to retrieve mailbox mailflow address listing
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox mailflow address listing")>
    <SoapHeader("MPHeader")>
    Public Function GetMailflowAddressListing(OrganizationId As Integer, MailboxUPN As String, IncludeContacts As Boolean, IncludePublicFolders As Boolean) As Hosting.ServiceMangement.ExchangeManagement.MailflowAddress()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' IncludeContacts and IncludePublicFolders go straight to the listing call without
            ' interpretation here. ToArray copies the returned sequence into the MailflowAddress
            ' array that this web method declares, and it runs before the audit block, so an
            ' exception at this point also skips the Success entry.
            Dim ret As Hosting.ServiceMangement.ExchangeManagement.MailflowAddress() = Hosting.ServiceMangement.ExchangeManagement.GetMailflowAddressListing(OrganizationId, MPHeader.CompanyId, MailboxUPN, IncludeContacts, IncludePublicFolders).ToArray
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                ' The summary is fixed text; only the description carries the caller's company,
                ' employee and user name, so filtering audit entries by caller has to use the
                ' description.
                AuditLogSummary = "GetMailflowAddressListing: Mailbox mailflow address listings are fetched successfully."
                AuditLogDescription = "GetMailflowAddressListing: Mailbox mailflow address listings are fetched successfully." +
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' When the downstream sequence is empty, ToArray yields a zero-length array, so an
            ' empty listing reaches the client as an empty array rather than Nothing.
            Return ret
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailflowAddressListing: Error in getting mailbox mailflow address listings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailflowAddressListing: Error in getting mailbox mailflow address listings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                ' The failure entry uses the same VIEW event item as the success path. It differs
                ' only in ResponseType Failure and in carrying no caller identifiers.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to retrieve mailbox mailflow settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox mailflow settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxMailFlowSettings(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.MailflowSettings
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The mail flow settings arrive as one MailflowSettings object for the mailbox named
            ' by MailboxUPN within OrganizationId and the header's company. Because the object is
            ' returned as is, its fields reach the client unchanged.
            Dim ret As Hosting.ServiceMangement.ExchangeManagement.MailflowSettings = Hosting.ServiceMangement.ExchangeManagement.GetMailboxMailFlowSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxMailFlowSettings: Mailbox mailflow settings are fetched successfully."
                AuditLogDescription = "GetMailboxMailFlowSettings: Mailbox mailflow settings are fetched successfully." + _
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                ' The Success entry is written only after the settings object has been obtained,
                ' so a failed fetch leaves no success record.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return ret
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxMailFlowSettings: Error in getting mailbox mailflow settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailboxMailFlowSettings: Error in getting mailbox mailflow settings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            ' Every method in this file throws the same message, so a client cannot tell from it
            ' which operation was refused; only the audit summary names the method.
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox mailflow settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox mailflow settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxMailFlowSettings(OrganizationId As Integer, MailboxUPN As String, MFSettings As Hosting.ServiceMangement.ExchangeManagement.MailflowSettings) As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' MFSettings is forwarded as received, together with AuditAccount, and the downstream
            ' ResponseArguments is returned directly, so this method adds no success logging of
            ' its own.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxMailFlowSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, MFSettings, AuditAccount)
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "SetMailboxMailFlowSettings: Error in updating mailbox mailflow settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "SetMailboxMailFlowSettings: Error in updating mailbox mailflow settings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                ' Logged as UPDATE with ResponseType Failure, in the same shape as the other
                ' rejected settings changes.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.UPDATE, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#Region "Mailbox Advanced Settings"

    ''' <summary>
    ''' Public Web-Method to retrieve mailbox advanced settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to retrieve mailbox advanced settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxAdvancedSettings(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.MailboxAdvancedSettings
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' Advanced settings follow the same fetch-then-audit order as the other reads; a
            ' downstream exception escapes before the audit Try is reached.
            Dim ret As Hosting.ServiceMangement.ExchangeManagement.MailboxAdvancedSettings = Hosting.ServiceMangement.ExchangeManagement.GetMailboxAdvancedSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxAdvancedSettings: Mailbox advanced settings are fetched successfully."
                AuditLogDescription = "GetMailboxAdvancedSettings: Mailbox advanced settings are fetched successfully." + _
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                ' The VIEW Success entry records who read the advanced settings, using the
                ' identifiers built into the description above.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return ret
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxAdvancedSettings: Error in getting mailbox advanced settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailboxAdvancedSettings: Error in getting mailbox advanced settings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox advanced settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox advanced settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxAdvancedSettings(OrganizationId As Integer, MailboxUPN As String, ASettings As Hosting.ServiceMangement.ExchangeManagement.MailboxAdvancedSettings) As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' ASettings is passed through as received; no check on its contents happens here
            ' before the downstream update, and its ResponseArguments is returned unchanged.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxAdvancedSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, ASettings, AuditAccount)
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "SetMailboxAdvancedSettings: Error in updating mailbox advanced settings." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "SetMailboxAdvancedSettings: Error in updating mailbox advanced settings." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                ' Like the other settings updates, a refused call here is recorded as a single
                ' UPDATE entry with ResponseType Failure.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.UPDATE, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#Region "Mailbox Language And Time Zone"

    ''' <summary>
    ''' Public Web-Method to update mailbox language and time zone
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox language and time zone")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxLanguageAndTimeZone(OrganizationId As Integer, MailboxUPN As String, Language As String, TimeZone As String) As ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' Language and TimeZone are plain strings passed straight through with no format or
            ' emptiness check here, so any value, including an empty one, reaches the downstream
            ' call together with AuditAccount.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxLanguageAndTimeZone(OrganizationId, MPHeader.CompanyId, MailboxUPN, Language, TimeZone, AuditAccount)
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "SetMailboxLanguageAndTimeZone: Error in updating mailbox language and time zone." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "SetMailboxLanguageAndTimeZone: Error in updating mailbox language and time zone." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                ' Both values travel in one call, so a refused change is logged once, as a single
                ' UPDATE entry, not once per setting.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.UPDATE, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#Region "Mailbox SendOnBehalf/Send As"

    ''' <summary>
    ''' Public Web-Method to Get Mailbox SendOnBehalf Options List
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox SendOnBehalf Options List")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxSendOnBehalfOptionsList(OrganizationId As Integer, MailboxUPN As String) As String()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The SendOnBehalf and SendAs listings share GetMailboxSendOptionsList. This method
            ' passes False as the last argument along with its own label text, and the SendAs
            ' method below passes True, so changing that shared call affects both.
            Dim ret As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxSendOptionsList(OrganizationId, MPHeader.CompanyId, MailboxUPN, "Get Mailbox SendOnBehalf options list", False)
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxSendOnBehalfOptionsList: Mailbox SendOnBehalf Options are fetched successfully."
                AuditLogDescription = "GetMailboxSendOnBehalfOptionsList: Mailbox SendOnBehalf Options are fetched successfully." + _
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                ' The Success entry names SendOnBehalf in both summary and description, which is
                ' the only place the audit log distinguishes this listing from the SendAs one.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' The string array from the downstream call is returned as is after the audit attempt,
            ' whatever its length.
            Return ret
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxSendOnBehalfOptionsList: Error in getting mailbox SendOnBehalf Options." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailboxSendOnBehalfOptionsList: Error in getting mailbox SendOnBehalf Options." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to Get Mailbox SendAs Options List
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox SendAs Options List")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxSendAsOptionsList(OrganizationId As Integer, MailboxUPN As String) As String()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' Identical to the SendOnBehalf method above apart from the True flag, the label and
            ' the audit texts; keep the two methods in step when changing either.
            Dim ret As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxSendOptionsList(OrganizationId, MPHeader.CompanyId, MailboxUPN, "Get Mailbox SendAs options list", True)
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxSendAsOptionsList: Mailbox SendAs Options are fetched successfully."
                AuditLogDescription = "GetMailboxSendAsOptionsList: Mailbox SendAs Options are fetched successfully." + _
                " Parameters: CompanyId=" + CType(MPHeader.CompanyId, String) + ", EmployeeId=" + CType(MPHeader.EmployeeId, String) + ", APIUserName=" + MPHeader.UserName
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return ret
        Else
            Try
                Dim AuditLogSummary As String, AuditLogDescription As String = ""
                AuditLogSummary = "GetMailboxSendAsOptionsList: Error in getting mailbox SendAs Options." +
                                  " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                  " Invalid API credentials or client IP or API status is disabled."
                AuditLogDescription = "GetMailboxSendAsOptionsList: Error in getting mailbox SendAs Options." +
                                      " Parameters: Reason=" + Constants.ResponseCodes.AccessDeniedError.ToString + _
                                      " Invalid API credentials or client IP or API status is disabled."
                ' Rejected SendAs reads are logged with VIEW and ResponseType Failure, with the
                ' same fixed reason text used throughout this file.
                DBCore.SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.WebServiceCall, Utility.Constants.EventItem.VIEW, AuditLogSummary, AuditLogDescription, Utility.Constants.ResponseType.Failure, AuditAccount)
            Catch ex As Exception

            End Try
            ' As everywhere in this file, the access-denied path ends in a throw after the audit
            ' attempt, so this function returns nothing on this branch.
            Throw New AuthenticationException(Constants.ResponseCodes.AccessDeniedError.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#End Region

End Class
