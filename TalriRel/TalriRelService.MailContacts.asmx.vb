' Exposes mail-contact and distribution-list operations as SOAP web methods on the partial
' TalriRelService class, each a thin gate in front of the ExchangeManagement business calls. Every
' method follows one pattern: require the MPHeader SOAP header, call Validate, then either forward
' the request with the header's CompanyId and AuditAccount, or write a failure audit entry and
' throw an AuthenticationException. Read methods also write a success audit entry after the data
' is fetched and before returning it. Write methods return the business layer's ResponseArguments
' directly. Every audit write sits in an empty Try/Catch, so a logging failure never changes the
' response or the exception.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.Utility.Util
Imports Microsoft.VisualBasic.ApplicationServices
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.FileHostingManagement
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.HostingManagement
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.TMMHostingManagement
Imports RendaVik.TalriRel.BusinessObjects.ServiceMangement
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.WebHostingManagement
Imports System.Web.Configuration
Imports RendaVik.TalriRel.Utility
Imports BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants

Partial Public Class TalriRelService
    Inherits WebService

#Region " Exhance "
    ''' <summary>
    ''' Public Web-Method to Get Mail Contacts
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>list of MailContact</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mail Contacts")>
    <SoapHeader("MPHeader")>
    Public Function GetMailContacts(ByVal OrganizationId As Integer) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact()
        ' AndAlso short-circuits, so Validate runs only when a SOAP header was bound to MPHeader.
        ' A missing header and a failed Validate both fall to the Else branch with the same
        ' result, so a caller cannot tell them apart.
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' The company scope comes only from the validated header, never from a parameter, so
            ' the SOAP caller chooses just the organization. The third argument is always the
            ' empty string for requests arriving through this method.
            Dim list As List(Of BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailContacts(OrganizationId,
                                                                                                                                                                        MPHeader.CompanyId, "")
            ' The success audit is written only after the fetch has returned. If GetMailContacts
            ' throws, the exception propagates and no audit entry of either kind is recorded for
            ' the call.
            Try
                ' The short and long messages differ only in the appended caller details. For
                ' example, CompanyId 12, EmployeeId 7 and user name api give "...fetched
                ' successfully. Parameters: CompanyId=12, EmployeeId=7, APIUserName=api".
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContacts: Mail Contacts are fetched successfully.",
                               "GetMailContacts: Mail Contacts are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                               ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            ' The List is copied into an array because the method's declared SOAP return type is a
            ' MailContact array.
            Return list.ToArray
        Else
            ' Audit failures on this path are swallowed as well, so the AuthenticationException
            ' below is raised whether or not the log entry was written.
            Try
                ' The failure entry uses ResponseType.Others, where the success path uses
                ' APIMessage. It carries no caller details because MPHeader may be Nothing on this
                ' branch, and reading its fields would then throw.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContacts: Error in getting mail contacts." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              "GetMailContacts: Error in getting mail contacts." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' An exception thrown from an ASMX web method reaches the client as a SOAP fault. Its
            ' message starts with the APIInvalidCredentials code text, followed by ", Invalid API
            ' credentials...".
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to Get Mail Contact Optional Information
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <param name="ExternalEmail"></param>
    ''' <returns>ContactInformation</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mail Contact Optional Information")>
    <SoapHeader("MPHeader")>
    Public Function GetMailContactOptionalInformation(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ContactInformation
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' ExternalEmail is passed unchanged to pick the contact within the organization and
            ' the header's company. Despite the variable name, a single ContactInformation object
            ' comes back, not a collection.
            Dim list As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ContactInformation = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailContactOptionalInformation(OrganizationId, MPHeader.CompanyId, ExternalEmail)
            ' As in the other read methods, the success audit follows the fetch, so a failed
            ' lookup leaves no success entry behind.
            Try
                ' The entry is logged under EventGroup.Exchange with EventItem.View and the same
                ' CompanyId, EmployeeId and APIUserName suffix used by the other read methods.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactOptionalInformation: Mail Contact Optional Information is fetched successfully.", "GetMailContactOptionalInformation: Mail Contact Optional Information is fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            ' The object is returned without any check, so whatever the business call yields is
            ' serialized as the response.
            Return list

        Else
            Try
                ' In the audit text, the failure reason is followed by a space. In the thrown
                ' message below, it is followed by a comma. The two strings differ only in that
                ' one place.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactOptionalInformation: Error in getting mail contact Optional Information." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              "GetMailContactOptionalInformation: Error in getting mail contact Optional Information." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' Rejected requests to this method get the same exception text as every other method
            ' in this class.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to add mail contact
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <param name="MC"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to add mail contact")>
    <SoapHeader("MPHeader")>
    Public Function AddMailContact(ByVal OrganizationId As Integer, ByVal MC As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact) As ResponseArguments
        ' Write methods audit only the rejected case here. On the accepted path, AuditAccount is
        ' handed to the business call together with the request data.
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' MC is forwarded as received, with the literal False as the fourth argument for every
            ' API request. The business layer's ResponseArguments is returned to the client
            ' unchanged, with no success entry written here.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.AddMailContact(OrganizationId,
                                                                                              MPHeader.CompanyId,
                                                                                              MC,
                                                                                              False,
                                                                                              AuditAccount)
        Else
            ' Only the rejection path writes an audit entry in this method, and it is guarded so a
            ' logging error cannot replace the AuthenticationException.
            Try
                ' The rejection is logged with EventItem.Add, matching the operation that was
                ' attempted. The short and long texts are identical because no caller details are
                ' appended.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.Add, ("AddMailContact: Error in adding mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ("AddMailContact: Error in adding mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' Rejected credentials produce no ResponseArguments at all. The caller receives this
            ' exception instead of a failure code in a response object.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to remove mail contact
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove mail contact")>
    <SoapHeader("MPHeader")>
    Public Function RemoveMailContact(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As ResponseArguments
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' The contact to remove is identified by ExternalEmail within the organization and the
            ' header's company. The outcome, success or failure, is reported through the returned
            ' ResponseArguments.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveMailContact(OrganizationId,
                                                                                                 MPHeader.CompanyId,
                                                                                                 ExternalEmail,
                                                                                                 AuditAccount)
        Else
            Try
                ' This rejection is logged under EventGroup.MailContact, whereas the other
                ' mail-contact methods in this class log under EventGroup.Exchange, with
                ' EventItem.Delete as the item.
                InsertAuditLog(DateTime.Now(), EventGroup.MailContact, EventItem.Delete, ("RemoveMailContact: Error in removing mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ("RemoveMailContact: Error in removing mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' The exception text is identical to the other methods, so only the audit entry
            ' records which operation was refused.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to Get Mail Contact General Settings
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>MailContact</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mail Contact General Settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailContactGeneralSettings(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact
        ' Read methods use the same gate, so an absent header never reaches the business call or
        ' the header-dependent audit text.
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' A single MailContact is returned, the same type AddMailContact accepts and
            ' SetMailContactGeneralSettings takes as MCGS. A client can therefore read the
            ' settings, change them and send them back.
            Dim list As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailContactGeneralSettings(OrganizationId, MPHeader.CompanyId, ExternalEmail)
            ' The success audit is attempted only once the settings were obtained. A lookup that
            ' throws skips this block entirely.
            Try
                ' For example, with CompanyId 3, EmployeeId 45 and user name svc, the long message
                ' ends with "Parameters: CompanyId=3, EmployeeId=45, APIUserName=svc".
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactGeneralSettings: Mail Contact general settings are fetched successfully.",
                              "GetMailContactGeneralSettings: Mail Contact general settings are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                              ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            Return list
        Else
            ' The rejection is audited and then always followed by the throw below, regardless of
            ' whether InsertAuditLog succeeded.
            Try
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactGeneralSettings: Error in getting mail contact general settings." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              "GetMailContactGeneralSettings: Error in getting mail contact general settings." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mail contact general settings
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mail contact general settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailContactGeneralSettings(ByVal OrganizationId As Integer,
                                                   ByVal Name As String,
                                                   ByVal ExternalEmail As String,
                                                   ByVal MCGS As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContact) As ResponseArguments
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' The contact is located by ExternalEmail and updated from MCGS. The literal False is
            ' passed as the fifth argument, the same value AddMailContact sends in its flag
            ' position.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.SetMailContactGeneralSettings(OrganizationId,
                                                                                                             MPHeader.CompanyId,
                                                                                                             ExternalEmail,
                                                                                                             MCGS,
                                                                                                             False,
                                                                                                             AuditAccount)
        Else
            ' As with every write method here, only the rejection produces an audit entry in this
            ' class.
            Try
                ' The rejection is logged with EventItem.Update, the same item
                ' SetMailContactMailFlowSettings uses for its own rejection.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.Update, ("SetMailContactGeneralSettings: Error in updating mail contact general settings. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ("SetMailContactGeneralSettings: Error in updating mail contact general settings. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' Callers must handle this exception rather than inspect ResponseArguments for
            ' credential errors.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to Get Mail Contact Mailflow Settings
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>MailContactMailflowSettings</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mail Contact Mailflow Settings")>
    <SoapHeader("MPHeader")>
    Public Function GetMailContactMailFlowSettings(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContactMailflowSettings
        ' The gate is evaluated once per call, and nothing is cached between requests in this
        ' method.
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' Returns a MailContactMailflowSettings object, the type
            ' SetMailContactMailFlowSettings accepts as MCMF, keyed by the same OrganizationId and
            ' ExternalEmail pair.
            Dim list As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContactMailflowSettings = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailContactMailFlowSettings(OrganizationId, MPHeader.CompanyId, ExternalEmail)
            Try
                ' The success entry is written after the fetch. The CompanyId recorded here is the
                ' one that scoped the lookup, because both come from MPHeader.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactMailFlowSettings: Mail Contact Mailflow settings are fetched successfully.", "GetMailContactMailFlowSettings: Mail Contact Mailflow settings are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            ' The settings object is returned exactly as produced by the business call.
            Return list

        Else
            Try
                ' The failure entry stays under EventGroup.Exchange with EventItem.View, like the
                ' other read-method rejections in this class.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetMailContactMailFlowSettings: Error in getting mail contact Mailflow settings." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              "GetMailContactMailFlowSettings: Error in getting mail contact Mailflow settings." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mail contact mailflow settings
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mail contact mailflow settings")>
    <SoapHeader("MPHeader")>
    Public Function SetMailContactMailFlowSettings(ByVal OrganizationId As Integer, ByVal ExternalEmail As String,
                                                   ByVal MCMF As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.MailContactMailflowSettings) As ResponseArguments
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' Unlike the general-settings setter, no boolean flag is passed. The call receives the
            ' identifiers, the settings object and AuditAccount, and its ResponseArguments is
            ' returned as is.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.SetMailContactMailFlowSettings(OrganizationId, MPHeader.CompanyId, ExternalEmail, MCMF, AuditAccount)
        Else
            Try
                ' Rejections are logged with EventItem.Update and ResponseType.Others, with no
                ' caller details, because the header may be missing.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.Update, ("SetMailContactMailFlowSettings: Error in updating mail contact mailflow settings. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ("SetMailContactMailFlowSettings: Error in updating mail contact mailflow settings. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' The same exception is raised for a missing header and for a failed Validate.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to get available mailcontact accept and reject list
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>list of string</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get available mailcontact accept and reject list")>
    <SoapHeader("MPHeader")>
    Public Function GetAvailableMailContactAcceptRejectList(ByVal OrganizationId As Integer) As String()
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' Only the organization and company are passed and no ExternalEmail is taken, so the
            ' result does not depend on any particular contact.
            Dim list As List(Of String) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetAvailableMailContactAcceptRejectList(OrganizationId, MPHeader.CompanyId)
            Try
                ' Logged as a View under EventGroup.Exchange, with the usual CompanyId, EmployeeId
                ' and APIUserName suffix.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetAvailableMailContactAcceptRejectList: Mail Contact accept and reject lists are fetched successfully.",
                              "GetAvailableMailContactAcceptRejectList: Mail Contact accept and reject lists are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                              ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            ' The List of String is copied into a String array to match the declared return type
            ' of the web method.
            Return list.ToArray
        Else
            Try
                ' The failure text names both accept and reject lists, mirroring the success
                ' message of this method.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.View, "GetAvailableMailContactAcceptRejectList: Error in getting mail contact accept and reject lists." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              "GetAvailableMailContactAcceptRejectList: Error in getting mail contact accept and reject lists." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' No partial list is ever returned on rejection. The method either returns the full
            ' array or throws.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to enable mail contact
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to enable mail contact")>
    <SoapHeader("MPHeader")>
    Public Function EnableMailContact(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As ResponseArguments
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' EnableMailContact and DisableMailContact share UpdateMailContactStatus and differ
            ' only in the status argument: True here, False in DisableMailContact.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.UpdateMailContactStatus(OrganizationId,
                                                                                                 MPHeader.CompanyId,
                                                                                                 ExternalEmail,
                                                                                                 True,
                                                                                                 AuditAccount)
        Else
            Try
                ' The rejection is logged with EventItem.Enable, so it can be told apart from a
                ' refused disable in the audit log.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.Enable, ("EnableMailContact: Error in enabling mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ("EnableMailContact: Error in enabling mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."),
                              ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' The exception message does not mention enabling. Only the audit entry records which
            ' operation was refused.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to disable mail contact
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to disable mail contact")>
    <SoapHeader("MPHeader")>
    Public Function DisableMailContact(ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As ResponseArguments
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' The False status argument is the only difference from the call made by
            ' EnableMailContact.
            Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.UpdateMailContactStatus(OrganizationId,
                                                                                                 MPHeader.CompanyId,
                                                                                                 ExternalEmail,
                                                                                                 False,
                                                                                                 AuditAccount)
        Else
            Try
                ' Logged with EventItem.Disable. The message text is built the same way as in the
                ' other rejection entries.
                InsertAuditLog(DateTime.Now(), EventGroup.Exchange, EventItem.Disable, "DisableMailContact: Error in disabling mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                               "DisableMailContact: Error in disabling mail contact. Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                               ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to get distribution lists
    ''' </summary>
    ''' <param name="OrganizationId"></param>
    ''' <returns>list of DistributionList</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get distribution lists")>
    <SoapHeader("MPHeader")>
    Public Function GetGroupListing(ByVal OrganizationId As Integer) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.DistributionList()
        If IsNothing(MPHeader) = False AndAlso Validate() Then
            ' Both string arguments are String.Empty on every request, so the SOAP caller can set
            ' neither of them. Only OrganizationId and the header's CompanyId vary.
            Dim list As List(Of BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.DistributionList) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetGroupListing(OrganizationId, MPHeader.CompanyId, String.Empty, String.Empty)
            Try
                ' This method audits under EventGroup.DistributionList, not Exchange, in both its
                ' success and its failure branches.
                InsertAuditLog(DateTime.Now(), EventGroup.DistributionList, EventItem.View, "GetGroupListing: distribution lists are fetched successfully.",
                              "GetGroupListing: distribution lists are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                              ResponseType.APIMessage, AuditAccount)
            Catch ex As Exception

            End Try
            ' The List of DistributionList is converted to an array for the SOAP return type.
            Return list.ToArray
        Else
            Try
                ' The failure entry pairs EventGroup.DistributionList with EventItem.View,
                ' matching the success entry above.
                InsertAuditLog(DateTime.Now(), EventGroup.DistributionList, EventItem.View, "GetGroupListing: Error in getting distribution lists." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                             "GetGroupListing: Error in getting distribution lists." & " Parameters: Reason=" & ResponseCodes.APIInvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.",
                             ResponseType.Others, AuditAccount)
            Catch ex As Exception

            End Try
            ' As elsewhere in this class, a refused request ends in this exception, after the
            ' audit attempt has completed or been swallowed.
            Throw New AuthenticationException(ResponseCodes.APIInvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region
End Class
