' Takes subscription requests for several kinds of hosting product over SOAP and hands each
' request to the posted object's own subscribe method. Every web method follows the same path. It
' checks the MPHeader SOAP header and calls Validate, then loads the company settings for the
' header's company. It overwrites the company and sales agent on the posted object from the header
' and passes the employee, the billing switch and a combined invoice-email flag to the object.
' CRM, SharePoint, Exchange and Skype4B objects go through SubscribeSaaSHosting, and add-on, misc,
' VPS and SSL objects go through SubscribeHosting. After the subscribe call returns, an audit
' entry is attempted inside a Try that discards logging failures. When the header is absent or
' fails validation, an error audit entry is attempted and an AuthenticationException is thrown
' instead of returning a response.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Communication
Imports RendaVik.TalriRel.BusinessObjects.Support
Imports RendaVik.TalriRel.BusinessObjects.CloudPanel.CpanelIntegration
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.RDS
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.StorageStreams
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.O365DataModel
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects.Hosting.Licensing
Imports Google.Authenticator
Imports VPSHosting = RendaVik.TalriRel.BusinessObjects.Hosting.VPSHosting
Imports CRMHosting = RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting.CRMHosting


Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService


#Region " Web Services for Service Invoicing "


#Region " Service: Add-on Hosting "


    ''' <summary>
    ''' The SoapHeader attribute fills MPHeader from the incoming request header before the body
    ''' runs. EnableSession gives the method access to ASP.NET session state. Each method in this
    ''' class carries the same pair of attributes.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Addon to existing Hosting service")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeAddOnHosting(ByVal hosting As AddOnHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        ' AndAlso short-circuits, so Validate runs only when a header was sent. A missing header
        ' and a False result from Validate both fall through to the error branch and end in the
        ' thrown exception.
        If Not MPHeader Is Nothing AndAlso Validate() Then

            '   Declarations
            Dim response As ResponseArguments

            ' Settings are looked up by the header's company, not by any company on the posted
            ' object. The billing and invoice-email switches therefore come from the authenticated
            ' caller.
            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' Replaces whatever CompanyId and SalesAgentId the client posted, tying the
            ' subscription to the authenticated company and employee before the subscribe call
            ' reads them.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' The third argument is the company switch And the caller's flag, so it is True only
            ' when both are True. For example, company True with SendInvoiceEmail False gives
            ' False. A caller can suppress the invoice email but cannot force it. An exception
            ' thrown here propagates with no audit entry.
            response = hosting.SubscribeHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)

            ' insert audit log success
            Try
                ' Logging sits in its own Try with an empty Catch, so a failed audit write cannot
                ' replace the response already obtained. The entry is tagged Success whenever the
                ' subscribe call returned, whatever the response carries.
                Dim event_title As String = "SubscribeAddOnHosting: Subscribe Addon to existing Hosting service was successfully."
                ' HostingId is read after the subscribe call, so the log records the value the
                ' object holds once subscription has run. The & operator converts the numeric
                ' header fields to text.
                Dim event_description As String = "SubscribeAddOnHosting: Subscribe Addon to existing Hosting service was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=AddOnHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' DateTime.Now stamps the entry with server local time. The event group and item
                ' identify the add-on subscription so it can be filtered apart from the other
                ' products.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.AddOnHosting, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                ' Title and description carry identical text: the ValidateError code name and its
                ' message from GetMessage. MPHeader may be Nothing in this branch, so no request
                ' parameters are read or logged.
                Dim event_title As String = "SubscribeAddOnHosting: Error in subscribing Addon to existing Hosting service. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeAddOnHosting: Error in subscribing Addon to existing Hosting service. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."


                ' Uses the same event group and item as the success path and differs only in
                ' ResponseType.Error.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.AddOnHosting, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Thrown only after the logging attempt, so a rejected call still leaves an audit
            ' entry whenever the log write works. ASP.NET returns the unhandled exception to the
            ' client as a SOAP fault whose message joins the code name and its text with a comma.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If


    End Function


#End Region


#Region " Service: CRMHosting "


    ''' <summary>
    ''' Follows the same flow as the add-on method, but routes the CRM object through
    ''' SubscribeSaaSHosting and audits it under the CRM event group.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe CRM Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeCRMHosting(ByVal hosting As CRMHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        ' No settings are loaded and the posted object is not touched until the header has passed
        ' validation.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments

            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' Header values overwrite the posted company and agent, so a client cannot subscribe
            ' on behalf of another company by filling these fields.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' The invoice flag combines as in the other methods. For example, company switch False
            ' with SendInvoiceEmail True still yields False, so the settings can veto the email.
            response = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeCRMHosting: Subscribe CRM Hosting was successfully."
                ' ServiceType is a fixed literal and is not read from the object, so each method's
                ' log names its own product.
                Dim event_description As String = "SubscribeCRMHosting: Subscribe CRM Hosting was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=CRMHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' A logging failure is swallowed, and the response from SubscribeSaaSHosting is
                ' still returned below.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.CRM, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                ' The error branch builds its text only from ResponseCodes and GetMessage, never
                ' from the possibly null header.
                Dim event_title As String = "SubscribeCRMHosting: Error in subscribing CRM Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeCRMHosting: Error in subscribing CRM Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.CRM, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The same exception type and message are used by every method here, so clients cannot
            ' tell which product call was rejected from the fault alone.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If

    End Function


#End Region

#Region " Web Service: SharePointHosting "

    ''' <summary>
    ''' SharePoint subscriptions share the SaaS path with CRM, Exchange and Skype4B, which differ
    ''' only in object type, log text and event group.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe SharePoint Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeSharePointHosting(ByVal hosting As Hosting.SaaSHosting.SharePointHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments

            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' Company and sales agent are set before the subscribe call because
            ' SubscribeSaaSHosting receives only the employee id and the two flags, not the
            ' company.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' Both flags are read from the settings loaded just above, so a settings change takes
            ' effect on the next call without any caching in this method.
            response = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeSharePointHosting: Subscribe SharePoint Hosting was successfully."
                ' The description lists HostingId, company, employee and API user name, giving
                ' enough to trace a subscription back to the caller who made it.
                Dim event_description As String = "SubscribeSharePointHosting: Subscribe SharePoint Hosting was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=SharePointHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' The SharePoint event group separates these entries from the other SaaS products.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SharePoint, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                ' The parameters section holds only the failure reason, because nothing about the
                ' request is trusted before validation.
                Dim event_title As String = "SubscribeSharePointHosting: Error in subscribing SharePoint Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeSharePointHosting: Error in subscribing SharePoint Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."


                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SharePoint, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Throwing here means the method has no return value on this path, and clients must
            ' handle the fault rather than inspect a ResponseArguments.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If

    End Function


#End Region

#Region " Web Service: ExchangeHosting "


    ''' <summary>
    ''' Exchange subscriptions take the SaaS path, and the object's own type decides what
    ''' SubscribeSaaSHosting does with it.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Exchange Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeExchangeHosting(ByVal hosting As Hosting.SaaSHosting.ExchangeHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments

            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' The header's employee becomes the sales agent, so the API user is recorded as the
            ' seller of the service.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' An exception from SubscribeSaaSHosting skips the success log and reaches the client
            ' as a fault, with no error audit entry written by this method.
            response = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeExchangeHosting: Subscribe Exchange Hosting was successfully."
                Dim event_description As String = "SubscribeExchangeHosting: Subscribe Exchange Hosting was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=ExchangeHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' Audited under the ExchangeServer event group with the Subscription item.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.ExchangeServer, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else

            '   Throw Authentication Exception
            ' insert audit log error
            Try
                Dim event_title As String = "SubscribeExchangeHosting: Error in subscribing Exchange Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeExchangeHosting: Error in subscribing Exchange Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                ' The error entry's group matches the success entry, so both outcomes of this
                ' method appear under one group.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.ExchangeServer, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Raised after the audit attempt, whether or not the audit write succeeded.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If


    End Function

#End Region

#Region " Web Service: Skype4Business "

    ''' <summary>
    ''' Exposed to clients as SubscribeLyncHosting while its description and log text say Skype4B,
    ''' so callers must use the method name.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Skype4B Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeLyncHosting(ByVal hosting As Hosting.SaaSHosting.LyncHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments

            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' As elsewhere, the posted CompanyId and SalesAgentId are discarded in favour of the
            ' header's values.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' Same three arguments as the other SaaS methods, and the combined invoice flag
            ' follows the same both-must-be-True rule.
            response = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeLyncHosting: Subscribe Skype4B Hosting was successfully."
                Dim event_description As String = "SubscribeLyncHosting: Subscribe Skype4B Hosting was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=LyncHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' Logged under the Lync event group, matching the method name rather than the
                ' Skype4B wording in the text.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Lync, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                Dim event_title As String = "SubscribeLyncHosting: Error in subscribing Skype4B Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeLyncHosting: Error in subscribing Skype4B Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                ' Failure to write this error entry is ignored, and the exception below is still
                ' thrown.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Lync, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If

    End Function

#End Region

#Region " Web Service: MiscHosting "

    ''' <summary>
    ''' Miscellaneous products use the plain SubscribeHosting path rather than the SaaS one.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Misc Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeMiscHosting(ByVal hosting As MiscHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments


        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments
            ' Settings are fetched before the posted object is modified, and both steps happen
            ' only after validation.
            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)

            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId
            ' The subscribe call gets the employee, the company billing switch and the combined
            ' invoice flag. For example, True And True gives True, and any False gives False.
            response = hosting.SubscribeHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeMiscHosting: Subscribe Misc. product was successfully."
                Dim event_description As String = "SubscribeMiscHosting: Subscribe Misc.p  product was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=MiscHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' Entries land in the MiscHosting event group with the Subscription item.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.MiscHosting, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                Dim event_title As String = "SubscribeMiscHosting: Error in subscribing Misc. Product. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeMiscHosting: Error in subscribing Misc. Product. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.MiscHosting, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            ' Same fault as the other methods, built from ValidateError and its message.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If

    End Function


#End Region


#Region " Web Service: Hyper-V Hosting "

    ''' <summary>
    ''' Hyper-V subscriptions go through VPSHosting.SubscribeHosting, and this method also fixes the
    ''' price flag on the object.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Web Method to Subscribe Hyper-V Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeVPSHosting(ByVal hosting As VPSHosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments

        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments
            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)

            hosting.CompanyId = MPHeader.CompanyId
            ' PriceFreezed is forced True on each VPS subscription made here, overriding any value
            ' the client posted, before SubscribeHosting reads the object.
            hosting.PriceFreezed = True
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId
            ' Runs after all header-derived fields and the price flag are set, so the subscribe
            ' call sees the final state of the object.
            response = hosting.SubscribeHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeVPSHosting: Subscribe VPS Hosting was successfully."
                Dim event_description As String = "SubscribeVPSHosting: Subscribe VPS Hosting was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=VPSHosting" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' Logged under the HyperV event group even though the text and ServiceType say
                ' VPS.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.HyperV, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                Dim event_title As String = "SubscribeVPSHosting: Error in subscribing VPS Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeVPSHosting: Error in subscribing VPS Hosting. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                ' The error entry uses the HyperV group, matching the success entry.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.HyperV, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If

    End Function

#End Region


#Region " Service: SSLService "


    ''' <summary>
    ''' SSL certificates are subscribed through SubscribeHosting like add-on and misc hosting, with
    ''' no extra fields set.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe SSL Service")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeSSLService(ByVal hosting As SSLService, ByVal SendInvoiceEmail As Boolean) As ResponseArguments

        If Not MPHeader Is Nothing AndAlso Validate() Then
            '   Declarations
            Dim response As ResponseArguments

            Dim settings As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId
            ' The SSL object receives the same employee and flag arguments as the other non-SaaS
            ' services.
            response = hosting.SubscribeHosting(MPHeader.EmployeeId, settings.IsBillingOn, settings.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' insert audit log success
            Try
                Dim event_title As String = "SubscribeSSLService: Subscribe SSL service was successfully."
                Dim event_description As String = "SubscribeSSLService: Subscribe SSL service was successfully. Parameters: " &
                                            "HostingId=" & hosting.HostingId &
                                            ", ServiceType=SSLService" &
                                            ", CompanyId=" & MPHeader.CompanyId &
                                            ", EmployeeId=" & MPHeader.EmployeeId &
                                            ", APIUserName=" & MPHeader.UserName
                ' The SSL event group keeps certificate subscriptions separate in the audit log.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SSL, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            Return response
        Else
            '   Throw Authentication Exception
            ' insert audit log error
            Try
                Dim event_title As String = "SubscribeSSLService: Error in subscribing SSL service. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."
                Dim event_description As String = "SubscribeSSLService: Error in subscribing SSL service. Parameters: " +
                                            "Reason=" + ResponseCodes.ValidateError.ToString() + " " + GetMessage(ResponseCodes.ValidateError) + "."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SSL, Constants.EventItem.Subscription, event_title, event_description, Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try

            ' Ends the call with the authentication fault, so no SSL subscription is attempted
            ' without a validated header.
            Throw New AuthenticationException(ResponseCodes.ValidateError.ToString() + ", " + GetMessage(ResponseCodes.ValidateError))

        End If


    End Function


#End Region
#End Region

End Class
