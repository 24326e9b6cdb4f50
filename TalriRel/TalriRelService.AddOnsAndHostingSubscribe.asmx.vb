' Serves authenticated SOAP operations that list add-ons with their payment groups and billing
' cycles, return SharePoint portal templates and the Microsoft CSP customer agreement for a
' package, and subscribe web and Active Directory hosting. Every method takes the same path. The
' SOAP header must be present and Validate() must pass. The work then goes to BusinessObjects
' types using the company and employee from that header, an Information audit entry is written,
' and the result is returned. Otherwise a Warning audit entry is written and an
' AuthenticationException is thrown, and audit writes never change what the caller receives.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.CodeDom
Imports System.IO
Imports System.Web
Imports System.Web.Script.Services
Imports RendaVik.TalriRel.Utility
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.O365.DataModels

Imports System.ServiceModel
Imports System.Security
Imports System.Security.Cryptography
Imports System.Web.Security.AntiXss
Imports RendaVik.TalriRel.BusinessObjects
Imports BusinessObjects
Imports BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.O365
Imports TalriRel = RendaVik.TalriRel

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    'AddOn
    <WebMethod(EnableSession:=True, Description:="Web Method to get List of AddOns Associated with specific Package/TLDId and Payment Group")>
    <SoapHeader("MPHeader")>
    Public Function GetAddOns(PackageId As Integer, PaymentGroupId As Integer, ServiceTypeId As Integer) As BusinessObjects.Hosting.AddOnInfo()
        ' AndAlso short-circuits, so Validate() is not called at all when the request carries no
        ' header; such a call goes straight to the rejection branch.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The company comes from the header, not from a parameter, so the listing is scoped to
            ' the authenticated company. ToArray turns the list into an array the SOAP response
            ' can carry. The fetch sits outside the Try, so a lookup error reaches the caller and
            ' no audit entry is written.
            Dim list As BusinessObjects.Hosting.AddOnInfo() = BusinessObjects.Hosting.AddOnInfo.GetList(MPHeader.CompanyId, PackageId, PaymentGroupId, ServiceTypeId).ToArray

            ' Audit logging is best effort: the empty Catch swallows any failure of InsertAuditLog
            ' so the list already fetched is still returned. msg is the short text; longMsg adds
            ' the parameters and the caller's employee id and API user name.
            Try
                Dim msg As String = "GetAddOns: List of AddOns Associated with specific Package/TLDId and Payment Group fetched successfully."
                Dim longMsg As String = "GetAddOns: List of AddOns Associated with specific Package/TLDId and Payment Group fetched successfully. Parameters: PackageId=" & PackageId & ", ServiceTypeId=" & ServiceTypeId & ", PaymentGroupId=" & PaymentGroupId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CatlogAddOns, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' When the lookup yields an empty list the caller receives an empty array, and the
            ' Information entry has still been logged; an empty result is not treated as an error
            ' here.
            Return list
        Else

            ' Rejection branch: both messages carry the same text and leave out the request
            ' parameters, and the entry is logged at Warning level before the exception is raised.
            Try
                Dim msg As String = "GetAddOns: Error in getting List of AddOns Associated with specific Package/TLDId and Payment Group. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetAddOns: Error in getting List of AddOns Associated with specific Package/TLDId and Payment Group. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CatlogAddOns, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' ASMX turns this unhandled exception into a SOAP fault whose message begins with the
            ' InvalidRequest code name, which lets a client tell a credential or IP rejection
            ' apart from other faults.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Returns the payment groups linked to one add-on, using the same gate, fetch, audit and
    ''' reject sequence as GetAddOns.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of payemnt groups for given Add-On Id.")>
    <SoapHeader("MPHeader")>
    Public Function GetAddOnPaymentGroups(ByVal AddOnId As Integer) As BusinessObjects.PaymentGroup()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' AddOnId is paired with the header's CompanyId rather than a caller-supplied company,
            ' so the lookup stays within the authenticated company.
            Dim list() As BusinessObjects.PaymentGroup = BusinessObjects.Hosting.AddOnInfo.GetPaymentGroupsOfAddOn(AddOnId, MPHeader.CompanyId).ToArray

            Try
                Dim msg As String = "GetAddOnPaymentGroups: List of payment groups for given Add-On id fetched successfully."
                Dim longMsg As String = "GetAddOnPaymentGroups: List of payment groups for given Add-On id fetched successfully. Parameters: AddOnId=" & AddOnId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Logged under the PaymentGroups event group rather than CatlogAddOns, so these
                ' entries sit with other payment-group activity.
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.PaymentGroups, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Return list
        Else

            Try
                Dim msg As String = "GetAddOnPaymentGroups: Error in getting List of payment groups for given Add-On id. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetAddOnPaymentGroups: Error in getting List of payment groups for given Add-On id. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.PaymentGroups, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Although the Description speaks of payment groups, this method returns billing cycles for
    ''' one add-on within one payment group.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of payemnt groups for given Add-On Id, payment group and Company.")>
    <SoapHeader("MPHeader")>
    Public Function GetAddOnBillingCycles(ByVal AddOnId As Integer, ByVal PGID As Integer, CompanyId As Integer) As BusinessObjects.Hosting.BillingCycle()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The cycles are filtered by add-on, payment group (PGID) and the header's company.
            Dim list() As BusinessObjects.Hosting.BillingCycle = BusinessObjects.Hosting.AddOnInfo.GetBillingCycleOfAddOn(AddOnId, PGID, MPHeader.CompanyId).ToArray

            Try
                Dim msg As String = "GetAddOnBillingCycles: List of billing cycles for given Add-On Id, payment group and Company fetched successfully."
                Dim longMsg As String = "GetAddOnBillingCycles: List of billing cycles for given Add-On Id, payment group and Company fetched successfully. Parameters: AddOnId=" & AddOnId & ", PGID=" & PGID & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Billing-cycle lookups share the PaymentGroups event group with
                ' GetAddOnPaymentGroups.
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.PaymentGroups, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Return list
        Else

            Try
                Dim msg As String = "GetAddOnBillingCycles: Error in getting List of billing cycles for given Add-On Id, payment group and Company. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetAddOnBillingCycles: Error in getting List of billing cycles for given Add-On Id, payment group and Company. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.PaymentGroups, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Unlike GetAddOns, which starts from a package, this lists add-ons for an existing hosting
    ''' subscription identified by HostingId.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get List of AddOns Associated with specific Hosting/Subscription and Payment Group")>
    <SoapHeader("MPHeader")>
    Public Function GetAddOnsBySubscription(HostingId As Integer, PaymentGroupId As Integer, ServiceType As BusinessObjects.Hosting.Constants.ServiceTypes) As BusinessObjects.Hosting.AddOnInfo()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' ServiceType arrives as a typed enum, so SOAP callers send one of its member names
            ' rather than a raw number.
            Dim list As BusinessObjects.Hosting.AddOnInfo() = BusinessObjects.Hosting.AddOnInfo.GetListBySubscriptionId(MPHeader.CompanyId, HostingId, PaymentGroupId, ServiceType).ToArray

            Try
                Dim msg As String = "GetAddOnsBySubscription: List of AddOns Associated with specific Package/Subscription and Payment Group fetched successfully."
                ' ServiceType.ToString writes the enum member's name for defined values, which
                ' keeps the log readable; only an undefined value would appear as a number.
                Dim longMsg As String = "GetAddOnsBySubscription: List of AddOns Associated with specific Package/Subscription and Payment Group fetched successfully. Parameters: HostingId=" & HostingId & ", ServiceType=" & ServiceType.ToString & ", PaymentGroupId=" & PaymentGroupId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CatlogAddOns, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Return list
        Else

            Try
                Dim msg As String = "GetAddOnsBySubscription: Error in getting List of AddOns Associated with specific Package/Subscription and Payment Group. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetAddOnsBySubscription: Error in getting List of AddOns Associated with specific Package/Subscription and Payment Group. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CatlogAddOns, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    'SharePoint Agreements Services
    <WebMethod(EnableSession:=True, Description:=" Web Method to get List of SharePoint Portal Templates Associated with specific Package")>
    <SoapHeader("MPHeader")>
    Public Function GetSharePointPackageTemplates(ByVal PackageId As String) As BusinessObjects.Hosting.SaaSHosting.PortalTemplates()
        ' The credential check runs before the package check, so an unauthenticated caller gets
        ' the same rejection whatever PackageId it sends.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' PackageId arrives as a String and CInt converts it: "12" becomes 12, "12.5" rounds
            ' to 12 under banker's rounding, and "abc" throws an InvalidCastException that reaches
            ' the client before anything is logged.
            Dim authResponse As BusinessObjects.ResponseArguments = ValidatePackageCompany(CInt(PackageId))
            If Not authResponse.ResponseStatus Then
                ' A failed package check raises a plain Exception carrying the message from
                ' ValidatePackageCompany; unlike the credential rejection, no audit entry is
                ' written on this path.
                Throw New System.Exception(authResponse.ResponseMessage)
            End If
            ' Templates are looked up with the PackageId string as received; only the package
            ' check above used the integer form.
            Dim list() As BusinessObjects.Hosting.SaaSHosting.PortalTemplates = BusinessObjects.Hosting.SaaSHosting.PortalTemplates.GetPackageTemplates(PackageId).ToArray

            Try
                Dim msg As String = "GetSharePointPackageTemplates: List of SharePoint Portal Templates Associated with specific Package fetched successfully."
                Dim longMsg As String = "GetSharePointPackageTemplates: List of SharePoint Portal Templates Associated with specific Package fetched successfully. Parameters: PackageId=" & PackageId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Template lookups are logged under the SharePointOnline event group.
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.SharePointOnline, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Return list
        Else

            Try
                Dim msg As String = "GetSharePointPackageTemplates: Error in getting List of SharePoint Portal Templates Associated with specific Package. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetSharePointPackageTemplates: Error in getting List of SharePoint Portal Templates Associated with specific Package. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.SharePointOnline, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function

    'CSP Customer Agreements Services
    <WebMethod(EnableSession:=True, Description:="Web Method to get Microsoft CSP customer agreement template for specific Package")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPCustomerAgreement(ByVal PackageId As String) As BusinessObjects.Hosting.SaaSHosting.MicrosoftCSPAgreementMetaData
        ' Uses the same credential gate and package check as GetSharePointPackageTemplates, then
        ' resolves the package's partner profile, culture and country to choose among Microsoft's
        ' agreements.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            Dim authResponse As BusinessObjects.ResponseArguments = ValidatePackageCompany(CInt(PackageId))
            If Not authResponse.ResponseStatus Then
                Throw New System.Exception(authResponse.ResponseMessage)
            End If
            ' These hold values read from three successive queries; the ids stay strings and are
            ' converted back with CInt where a lookup needs an integer.
            Dim productCountryId As String
            Dim productPartnerProfileId As String
            Dim productLocaleId As String
            Dim productLocaleCulture As String
            Dim productCountry As String
            ' GetProduct receives the package id string and the header's company converted to a
            ' String.
            Using reader As SqlDataReader = RendaVik.TalriRel.DBCore.Products.GetProduct(PackageId, CStr(MPHeader.CompanyId))
                ' The result of Read is not checked, so a product row must exist: if Read returns
                ' False, reading a column raises an InvalidOperationException, and CStr on a
                ' DBNull column throws, so all three columns must hold values.
                reader.Read()
                productCountryId = CStr(reader("CountryID"))
                productPartnerProfileId = CStr(reader("PartnerProfileID"))
                productLocaleId = CStr(reader("LocaleID"))
                ' Each reader is closed before the next query opens one; End Using would also
                ' dispose it.
                reader.Close()
            End Using
            ' The product's locale id selects a culture string, which is later passed to the
            ' agreement lookup.
            Using reader As SqlDataReader = RendaVik.TalriRel.DBCore.SystemSettings.GetLocale(productLocaleId)
                reader.Read()
                productLocaleCulture = CStr(reader("Culture"))
                reader.Close()
            End Using
            ' The product's country id is converted back to an integer and resolved to the
            ' two-letter ISO code held in Country_ISO_2.
            Using reader As SqlDataReader = RendaVik.TalriRel.DBCore.SystemSettings.GetCountry(CInt(productCountryId))
                reader.Read()
                productCountry = CStr(reader("Country_ISO_2"))
                reader.Close()
            End Using

            ' Partner profile, culture and ISO country code together select the agreement set;
            ' wrapping it in a List makes Find available below.
            Dim agreements As New List(Of RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData)(BusinessObjects.O365.CSP.CSPOperations.GetMicrosoftAgreements(CInt(productPartnerProfileId), productLocaleCulture, productCountry))

            ' Find returns the first entry whose type is MicrosoftCustomerAgreement, or Nothing
            ' when none matches; entries of other agreement types are ignored.
            Dim agreement As RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData = agreements.Find(Function(a As RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData) a.AgreementType = RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementType.MicrosoftCustomerAgreement)
            ' A missing template is an error rather than an empty result, and it is thrown before
            ' the success entry is logged.
            If agreement Is Nothing Then
                Throw New System.Exception("GetCSPCustomerAgreement: Microsoft customer agreement template was not found for the package.")
            End If
            Try
                Dim msg As String = "GetCSPCustomerAgreement: Microsoft terms and conditions agreement acceptance template fetched successfully."
                Dim longMsg As String = "GetCSPCustomerAgreement: Microsoft terms and conditions agreement acceptance template fetched successfully. Parameters: PackageId=" & PackageId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CSP, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The response uses the service's own type: AgreementLink and AgreementType are
            ' flattened to strings through ToString, and TemplateId is copied as is.
            Dim returnValue As New BusinessObjects.Hosting.SaaSHosting.MicrosoftCSPAgreementMetaData With {
            .AgreementLink = agreement.AgreementLink.ToString,
            .AgreementType = agreement.AgreementType.ToString,
            .TemplateId = agreement.TemplateId
           }
            Return returnValue
        Else
            ' Credential rejection for the agreement lookup is logged under the CSP event group at
            ' Warning level.
            Try
                Dim msg As String = "GetCSPCustomerAgreement: Error in fetching Microsoft terms and conditions agreement acceptance template. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "GetCSPCustomerAgreement: Error in fetching Microsoft terms and conditions agreement acceptance template. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.CSP, Constants.EventItem.WebMethods, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''subscribe hosting services
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Shared/Web Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeWebHosting(ByVal hosting As BusinessObjects.Hosting.WebHosting, ByVal SendInvoiceEmail As Boolean) As BusinessObjects.ResponseArguments
        ' The subscription methods take the caller's hosting object but overwrite its ownership
        ' fields before passing it on.
        If Not MPHeader Is Nothing AndAlso Validate() Then

            ' Company settings are read once and supply both billing flags passed to
            ' SubscribeHosting.
            Dim cs As BusinessObjects.CompanySettings = BusinessObjects.CompanySettings.GetCompanySettings(MPHeader.CompanyId)

            ' Any CompanyId or SalesAgentId sent in the request body is replaced with the header's
            ' values, so the subscription is recorded against the authenticated company and
            ' employee.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' IsBillingOn passes straight through. The email flag uses And on two Booleans, so it
            ' is True only when both are True: a company setting of True with a caller flag of
            ' False gives False, and a company setting of False with a caller flag of True also
            ' gives False.
            Dim response As BusinessObjects.ResponseArguments = hosting.SubscribeHosting(MPHeader.EmployeeId, cs.IsBillingOn, cs.SendBillingInvoiceEmail And SendInvoiceEmail)

            Try
                Dim msg As String = "SubscribeWebHosting: Subscribe Shared/Web Hosting was successfully."
                ' HostingId is read after SubscribeHosting returns, so the log shows whatever
                ' value the object holds at that point.
                Dim longMsg As String = "SubscribeWebHosting: Subscribe Shared/Web Hosting was successfully. Parameters: HostingId=" & hosting.HostingId & ", ServiceType=WebHosting, CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.WebHosting, Constants.EventItem.Subscription, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The ResponseArguments from SubscribeHosting is returned unchanged; whatever it
            ' reports reaches the caller as data, and only the credential rejection is thrown from
            ' this method.
            Return response
        Else

            Try
                Dim msg As String = "SubscribeWebHosting: Error in subscribing Shared/Web Hosting. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "SubscribeWebHosting: Error in subscribing Shared/Web Hosting. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.WebHosting, Constants.EventItem.Subscription, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' As in the lookup methods, rejection ends in an AuthenticationException prefixed with
            ' the InvalidRequest code name.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Follows the same steps as SubscribeWebHosting for an ADHosting object, calling
    ''' SubscribeSaaSHosting and logging under the ADaaS event group.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Active Directory Hosting")>
    <SoapHeader("MPHeader")>
    Public Function SubscribeADHosting(ByVal hosting As BusinessObjects.Hosting.SaaSHosting.ADHosting, ByVal SendInvoiceEmail As Boolean) As BusinessObjects.ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then

            Dim cs As BusinessObjects.CompanySettings = BusinessObjects.CompanySettings.GetCompanySettings(MPHeader.CompanyId)

            ' Header values replace any company or sales agent in the request, as in
            ' SubscribeWebHosting.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId

            ' Uses the same combined email flag as SubscribeWebHosting: an invoice email is
            ' requested only when the company setting and the caller's SendInvoiceEmail are both
            ' True.
            Dim response As BusinessObjects.ResponseArguments = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, cs.IsBillingOn, cs.SendBillingInvoiceEmail And SendInvoiceEmail)

            Try
                Dim msg As String = "SubscribeADHosting: Subscribe Active Directory Hosting was successfully."
                Dim longMsg As String = "SubscribeADHosting: Subscribe Active Directory Hosting was successfully. Parameters: HostingId=" & hosting.HostingId & ", ServiceType=ActiveDirectory, CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.ADaaS, Constants.EventItem.Subscription, msg, longMsg, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            ' The SaaS subscription response is handed back unchanged, after the best-effort audit
            ' entry.
            Return response
        Else

            Try
                Dim msg As String = "SubscribeADHosting: Error in subscribing Active Directory Hosting. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim longMsg As String = "SubscribeADHosting: Error in subscribing Active Directory Hosting. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & " Invalid API credentials or client IP or API status is disabled."
                TalriRel.DBCore.SystemSettings.InsertAuditLog(System.DateTime.Now, Constants.EventGroup.ADaaS, Constants.EventItem.Subscription, msg, longMsg, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidRequest.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

End Class
