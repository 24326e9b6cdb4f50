' Serves SOAP web methods for a mailbox's unified messaging settings and PIN, its group
' membership, its journaling settings and its litigation hold. Each method first requires the
' MPHeader SOAP header to be present and Validate() to return True. It then passes the
' organization id, the caller's CompanyId from that header and the mailbox UPN to the matching
' ExchangeManagement call. Read methods write their own Success audit entry after the call
' returns, while change methods hand AuditAccount to ExchangeManagement and return its
' ResponseArguments unchanged. When the header is missing or validation fails, every method writes
' a Blocked audit entry and then throws an AuthenticationException, so a rejected caller never
' receives a return value.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports RendaVik.TalriRel.BusinessObjects
Imports BusinessObjects.Resources
Imports BusinessObjects.Admin
Imports BusinessObjects.Authentication
Imports BusinessObjects.Microsoft365
Imports BusinessObjects.SmarterMail
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.Utility
Imports System.Web.Script.Services
Imports System.Web.Services.WebServiceAttribute
Imports System.Web.Services.WebServiceBindingAttribute
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports BusinessObjects.Microsoft365.RootComponents
Imports Utility = RendaVik.TalriRel.Utility

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService


#Region "Micrsoft Exchange Web-Method(APIs)"

#Region "Mailbox UM Settings"

    ''' <summary>
    ''' Returns the string array that ExchangeManagement.GetMailboxUMPolicies produces for one
    ''' mailbox. The company scope is taken from MPHeader.CompanyId rather than from a method
    ''' parameter, so the only company a caller can name is the one carried in its own SOAP header.
    ''' EnableSession gives the method access to ASP.NET session state during the call.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox UM Policies")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxUMPolicies(OrganizationId As Integer, MailboxUPN As String) As String()
        ' AndAlso short-circuits, so Validate() runs only once a header is present. A missing
        ' header and a False result from Validate() both fall through to the Blocked branch after
        ' End If.
        If MPHeader IsNot Nothing AndAlso Validate() Then


            ' The Exchange call sits outside any Try block. If it throws, the exception leaves the
            ' web method before the Success audit entry is written, and ASP.NET returns it to the
            ' client as a SOAP fault.
            Dim Result As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxUMPolicies(OrganizationId, MPHeader.CompanyId, MailboxUPN)


            ' The audit write has its own Try with an empty Catch. A failure to store the log
            ' entry therefore cannot turn a completed fetch into an error for the caller, and
            ' Result is still returned.
            Try
                ' Insert in Audit Logs
                Dim action = "GetMailboxUMPolicies: Mailbox UM Policies are fetched successfully."
                ' The & operator converts the header values to text. For CompanyId 12, EmployeeId
                ' 7 and UserName apiuser, the description ends with "Parameters: CompanyId=12,
                ' EmployeeId=7, APIUserName=apiuser", which ties each entry to the API user who
                ' made the call.
                Dim description = "GetMailboxUMPolicies: Mailbox UM Policies are fetched successfully." & " Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' DateTime.Now stamps the entry with the server's local time. The event item ties
                ' this entry to the UM policy fetch, and ResponseType.Success marks the call as
                ' allowed.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxUMPolicies, action, description, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' Whatever ExchangeManagement returned is passed to the client unchanged. This method
            ' does not inspect or filter the array.
            Return Result
        End If
        ' This point is reached only when the header is missing or Validate() returned False,
        ' because the success branch above always returns.
        Try
            ' Insert in Audit Logs
            Dim action = $"GetMailboxUMPolicies: Error in getting mailbox UM Policies. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            ' Action and description hold the same text. It combines the reason code with one
            ' fixed message covering credentials, client IP and API status together, because this
            ' branch only sees a failed check and not which part of it failed.
            Dim description = $"GetMailboxUMPolicies: Error in getting mailbox UM Policies. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            ' This entry is logged as Blocked under the same event item as the success entry, so
            ' allowed and refused calls for this operation differ only by ResponseType in the
            ' audit log.
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxUMPolicies, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        ' The exception is thrown after the audit attempt, so the Blocked entry is kept even
        ' though the caller receives only the fault. The message begins with the reason code,
        ' which gives clients a stable prefix to recognise.
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' Returns the UMSettings object for the mailbox. EnableMailboxUMSettings and
    ''' SetMailboxUMSettings take this same type, so a client can read the settings, change fields
    ''' and send the object back.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox UM Settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxUMSettings(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.UMSettings
        If MPHeader IsNot Nothing AndAlso Validate() Then


            ' As with the policy fetch, an exception from this call skips the Success audit below
            ' and reaches the client as a fault.
            Dim Result As Hosting.ServiceMangement.ExchangeManagement.UMSettings = Hosting.ServiceMangement.ExchangeManagement.GetMailboxUMSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)


            Try
                ' Insert in Audit Logs
                Dim action = "GetMailboxUMSettings: Mailbox UM Settings is fetched successfully."
                ' The description uses the same CompanyId, EmployeeId and APIUserName suffix as
                ' the other read methods, so entries from different operations can be searched the
                ' same way.
                Dim description = "GetMailboxUMSettings: Mailbox UM Settings is fetched successfully." & " Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxUMSettings, action, description, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' The UMSettings instance goes back to the client as ExchangeManagement built it,
            ' serialized by the SOAP layer.
            Return Result
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"GetMailboxUMSettings: Error in getting mailbox UM Settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"GetMailboxUMSettings: Error in getting mailbox UM Settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxUMSettings, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function


    ''' <summary>
    ''' Unlike the read methods, this method writes no Success audit entry itself. It forwards
    ''' AuditAccount to ExchangeManagement.EnableMailboxUMSettings together with the UMS object from
    ''' the request and returns that call's ResponseArguments directly.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to enable mailbox UM settings")>
    <SoapHeader("MPHeader")>
    Public Function EnableMailboxUMSettings(OrganizationId As Integer, MailboxUPN As String, UMS As Hosting.ServiceMangement.ExchangeManagement.UMSettings) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' UMS arrives deserialized from the SOAP body and is forwarded without any checks in
            ' this method. Any exception from the call propagates to the client as a fault.
            Return Hosting.ServiceMangement.ExchangeManagement.EnableMailboxUMSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, UMS, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"EnableMailboxUMSettings: Error in enabling mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"EnableMailboxUMSettings: Error in enabling mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' Takes no settings object. The organization, the header's company and the mailbox UPN alone
    ''' identify whose UM settings are turned off.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to disable mailbox UM settings")>
    <SoapHeader("MPHeader")>
    Public Function DisableMailboxUMSettings(OrganizationId As Integer, MailboxUPN As String) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The ResponseArguments from ExchangeManagement is the only result the caller sees on
            ' an accepted request. No audit entry is written here on this path.
            Return Hosting.ServiceMangement.ExchangeManagement.DisableMailboxUMSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"DisableMailboxUMSettings: Error in disabling mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"DisableMailboxUMSettings: Error in disabling mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' Has the same parameters as EnableMailboxUMSettings but calls SetMailboxUMSettings. The same
    ''' UMSettings type therefore serves both for switching UM on and for changing it.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox UM settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxUMSettings(OrganizationId As Integer, MailboxUPN As String, UMS As Hosting.ServiceMangement.ExchangeManagement.UMSettings) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' AuditAccount is passed along so the ExchangeManagement call has the account for its
            ' own audit handling. This method adds nothing to the result.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxUMSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, UMS, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"SetMailboxUMSettings: Error in updating mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"SetMailboxUMSettings: Error in updating mailbox UM settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' NewPIN arrives as an Integer and ResetPINOnLogon as a Boolean. Both are handed to
    ''' ExchangeManagement unchanged together with AuditAccount, and no range or length check on the
    ''' PIN happens in this method.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox UM PIN")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxUnifiedMessagingPIN(OrganizationId As Integer, MailboxUPN As String, NewPIN As Integer, ResetPINOnLogon As Boolean) As ResponseArguments
        ' Uses the same gate as every other method in this class: the header must be present and
        ' Validate() must return True before the PIN is passed on.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxUnifiedMessagingPIN(OrganizationId, MPHeader.CompanyId, MailboxUPN, NewPIN, ResetPINOnLogon, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"SetMailboxUnifiedMessagingPIN: Error in setting mailbox UM PIN. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"SetMailboxUnifiedMessagingPIN: Error in setting mailbox UM PIN. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function


#End Region

#Region "Mailbox Group Membership"

    ''' <summary>
    ''' Returns a string array from ExchangeManagement.GetAvailableGroupsForMailboxMembership.
    ''' Together with GetMailboxGroupMembership and SetMailboxGroupMembership, it lets a client list
    ''' candidate groups, read the current membership and send back a GroupEmails array.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Available Groups For Mailbox Membership")>
    <SoapHeader("MPHeader")>
    Public Function GetAvailableGroupsForMailboxMembership(OrganizationId As Integer, MailboxUPN As String) As String()
        If MPHeader IsNot Nothing AndAlso Validate() Then


            ' The mailbox is identified only by MailboxUPN within the organization and the
            ' header's company. The lookup itself happens entirely inside ExchangeManagement.
            Dim Result As String() = Hosting.ServiceMangement.ExchangeManagement.GetAvailableGroupsForMailboxMembership(OrganizationId, MPHeader.CompanyId, MailboxUPN)


            Try
                ' Insert in Audit Logs
                Dim action = "GetAvailableGroupsForMailboxMembership: Available Groups For Mailbox Membership are fetched successfully."
                Dim description = "GetAvailableGroupsForMailboxMembership: Available Groups For Mailbox Membership are fetched successfully." & " Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Its own event item, Office365_GetAvailableGroupsForMailboxMembership, is used
                ' for both the Success entry here and the Blocked entry below.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetAvailableGroupsForMailboxMembership, action, description, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' The array is returned as received, with no sorting or filtering applied in this
            ' method.
            Return Result
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"GetAvailableGroupsForMailboxMembership: Error in getting Available Groups For Mailbox Membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"GetAvailableGroupsForMailboxMembership: Error in getting Available Groups For Mailbox Membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetAvailableGroupsForMailboxMembership, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function


    ''' <summary>
    ''' Reads the groups the mailbox currently belongs to as a string array. This is the read
    ''' counterpart of SetMailboxGroupMembership, which takes a string array of group emails.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox Group Membership")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxGroupMembership(OrganizationId As Integer, MailboxUPN As String) As String()
        If MPHeader IsNot Nothing AndAlso Validate() Then


            ' A throw from this call skips the Success audit entry, as in the other read methods.
            Dim Result As String() = Hosting.ServiceMangement.ExchangeManagement.GetMailboxGroupMembership(OrganizationId, MPHeader.CompanyId, MailboxUPN)


            Try
                ' Insert in Audit Logs
                Dim action = "GetMailboxGroupMembership: Mailbox Group Membership is fetched successfully."
                Dim description = "GetMailboxGroupMembership: Mailbox Group Membership is fetched successfully." & " Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Logged under Office365_GetMailboxGroupMembership, which keeps membership reads
                ' separate from the available-groups listing in the audit log.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxGroupMembership, action, description, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return Result
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"GetMailboxGroupMembership: Error in getting Mailbox Group Membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"GetMailboxGroupMembership: Error in getting Mailbox Group Membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxGroupMembership, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' GroupEmails is forwarded exactly as received. How an empty array or Nothing is treated is
    ''' decided inside ExchangeManagement.SetMailboxGroupMembership, not by this method.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox group membership")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxGroupMembership(OrganizationId As Integer, MailboxUPN As String, GroupEmails As String()) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The ResponseArguments from ExchangeManagement is returned unchanged, so any
            ' per-group outcome it reports reaches the client as produced there.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxGroupMembership(OrganizationId, MPHeader.CompanyId, MailboxUPN, GroupEmails, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"SetMailboxGroupMembership: Error in updating mailbox group membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"SetMailboxGroupMembership: Error in updating mailbox group membership. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

#Region "Mailbox Journaling"

    ''' <summary>
    ''' Returns the JournalingSettings object that SetMailboxJournalingSettings accepts, so reading,
    ''' changing and writing back all go through one type.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox Journaling Settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailboxJournaling(OrganizationId As Integer, MailboxUPN As String) As Hosting.ServiceMangement.ExchangeManagement.JournalingSettings
        If MPHeader IsNot Nothing AndAlso Validate() Then


            ' The settings are fetched before any audit entry is written. A failure here therefore
            ' produces a fault with no Success entry.
            Dim Result As Hosting.ServiceMangement.ExchangeManagement.JournalingSettings = Hosting.ServiceMangement.ExchangeManagement.GetMailboxJournaling(OrganizationId, MPHeader.CompanyId, MailboxUPN)


            Try
                ' Insert in Audit Logs
                Dim action = "GetMailboxJournaling: Mailbox Journaling Settings is fetched successfully."
                Dim description = "GetMailboxJournaling: Mailbox Journaling Settings is fetched successfully." & " Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Uses Office365_GetMailboxJournaling as the event item for both the allowed and
                ' the blocked path of this read.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxJournaling, action, description, Utility.Constants.ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return Result
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"GetMailboxJournaling: Error in getting mailbox Journaling Settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"GetMailboxJournaling: Error in getting mailbox Journaling Settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_GetMailboxJournaling, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function


    ''' <summary>
    ''' Sends the MJS object from the request, together with AuditAccount, to
    ''' ExchangeManagement.SetMailboxJournalingSettings. Like the other change methods, it writes no
    ''' Success audit entry itself.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox Journaling settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailboxJournalingSettings(OrganizationId As Integer, MailboxUPN As String, MJS As Hosting.ServiceMangement.ExchangeManagement.JournalingSettings) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Whatever ResponseArguments ExchangeManagement returns, success or error, reaches the
            ' caller directly. Only a rejected header produces an exception from this method.
            Return Hosting.ServiceMangement.ExchangeManagement.SetMailboxJournalingSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, MJS, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"SetMailboxJournalingSettings: Error in updating mailbox Journaling settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"SetMailboxJournalingSettings: Error in updating mailbox Journaling settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

#Region "Mailbox Litigation Hold"
    ''' <summary>
    ''' Both litigation hold methods call the single UpdateMailboxLitigationHold and differ only in
    ''' the Boolean they pass; True here turns the hold on. The mailbox alone is named, with no
    ''' other hold settings taken from the caller.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to enable mailbox Litigation Hold")>
    <SoapHeader("MPHeader")>
    Public Function EnableMailboxLitigationHold(OrganizationId As Integer, MailboxUPN As String) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' AuditAccount goes along with the flag, and the ResponseArguments from the update is
            ' returned unchanged.
            Return Hosting.ServiceMangement.ExchangeManagement.UpdateMailboxLitigationHold(OrganizationId, MPHeader.CompanyId, MailboxUPN, True, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"EnableMailboxLitigationHold: Error in enabling mailbox Litigation Hold. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"EnableMailboxLitigationHold: Error in enabling mailbox Litigation Hold. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' Passes False to the same UpdateMailboxLitigationHold call that EnableMailboxLitigationHold
    ''' uses with True. Any difference in behaviour between the two methods lies inside that shared
    ''' call.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to disable mailbox Litigation Hold")>
    <SoapHeader("MPHeader")>
    Public Function DisableMailboxLitigationHold(OrganizationId As Integer, MailboxUPN As String) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The disable result is returned as produced by ExchangeManagement, with no audit
            ' entry of its own here on the accepted path.
            Return Hosting.ServiceMangement.ExchangeManagement.UpdateMailboxLitigationHold(OrganizationId, MPHeader.CompanyId, MailboxUPN, False, AuditAccount)
        End If
        Try
            ' Insert in Audit Logs
            Dim action = $"DisableMailboxLitigationHold: Error in disabling mailbox Litigation Hold. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            Dim description = $"DisableMailboxLitigationHold: Error in disabling mailbox Litigation Hold. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()} Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.MicrosoftExchange, Utility.Constants.EventItem.Office365_CreateMailbox, action, description, Utility.Constants.ResponseType.Blocked, AuditAccount)
        Catch ex As Exception

        End Try
        ' As in every method here, a rejected call ends with this exception rather than a
        ' ResponseArguments carrying an error. Clients must therefore handle a SOAP fault for
        ' authentication failures, even on methods that otherwise report outcomes through their
        ' return value.
        Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.INVALID_API_CREDENTIALS.ToString()}, Invalid API credentials or client IP or API status is disabled.")
    End Function
#End Region
#End Region

End Class
