Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web.Script.Services

Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports O365 = RendaVik.O365

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exposes SOAP operations on the hosting web service that place subscription orders (domain
    ''' names, O365 CSP hosting, mixed batches) and read subscriptions and their assigned resources
    ''' for the calling company. Every operation first needs an MPHeader SOAP header and a passing
    ''' Validate(). The header's CompanyId and EmployeeId then scope the work. Order methods read
    ''' the company settings to decide billing and invoice email. O365 orders fill in an empty
    ''' agreement template id from the package's CSP partner profile before the order goes to the
    ''' hosting business objects. Each path writes an audit entry: a success entry after the work
    ''' returns, or a failure entry before an AuthenticationException is thrown.
    ''' </summary>
    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Web Method to Subscribe Domain RegistrationService")>
    Public Function SubscribeDomainService(ByVal hosting As DomainNameService, ByVal SendInvoiceEmail As Boolean) As ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when the header was sent. If either
        ' check fails, control goes to the Else branch, which logs and throws instead of returning
        ' a response.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim co = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' Company and sales agent come from the authenticated header and overwrite whatever
            ' the caller put on the object, so the order is booked to the caller's own company and
            ' employee.
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId
            ' The email flag is the non-short-circuit Boolean And of the company setting and the
            ' caller's flag, so mail goes out only when both are True. For example,
            ' SendBillingInvoiceEmail True with SendInvoiceEmail False gives False. If
            ' SubscribeHosting throws, the exception propagates and no audit entry is written.
            Dim response As ResponseArguments = hosting.SubscribeHosting(MPHeader.EmployeeId, co.IsBillingOn, co.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' The success entry is written whenever SubscribeHosting returns, without looking at
            ' the returned ResponseArguments. The empty Catch keeps a logging failure from
            ' replacing the response.
            Try
                Dim title As String = "SubscribeDomainService: Subscribe Domain Names service was successfully."
                Dim resp As String = "SubscribeDomainService: Subscribe Domain Names service was successfully. Parameters: HostingId=" & hosting.HostingId & ", ServiceType=" & "DomainNameService" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIServiceLog, EventItem.SubscribeDomainServiceWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            ' The entry is attempted before the throw so a rejected call leaves an audit record,
            ' while the caller only sees the exception. The empty Catch makes sure a logging error
            ' cannot hide the authentication error.
            Try
                Dim tit As String = "SubscribeDomainService: Error in subscribing Domain Names service." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "SubscribeDomainService: Error in subscribing Domain Names service." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIServiceLog, EventItem.SubscribeDomainServiceWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            ' The message joins the response code and its text with a comma. ASMX turns this
            ' unhandled exception into a SOAP fault for the client.
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function


    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Web Method to Subscribe O365 CSP Hosting")>
    Public Function SubscribeO365CSPHosting(ByVal hosting As BusinessObjects.Hosting.SaaSHosting.O365Hosting, ByVal SendInvoiceEmail As Boolean) As ResponseArguments
        ' Same header gate and header-based scoping as the domain order; the extra step is
        ' resolving the agreement template before subscribing.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim co = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            hosting.CompanyId = MPHeader.CompanyId
            hosting.SalesAgentId = MPHeader.EmployeeId
            ' A template id sent by the caller is kept as is. The lookup runs only when the id is
            ' Nothing or an empty string.
            If String.IsNullOrEmpty(hosting.MSAgreementTemplateId) Then
                Dim CountryId, PartnerProfileID, locale As Integer, isResellerPackage As Boolean
                ' The package's product row supplies the country id, CSP partner profile id,
                ' locale id and reseller flag. This block sits outside the Try, so a missing row
                ' or a DBNull column makes CInt or CBool throw, and the request ends before
                ' anything is subscribed.
                Using reader = Products.GetProduct(hosting.PackageId, hosting.CompanyId)
                    reader.Read()
                    CountryId = CInt(reader("CountryID"))
                    PartnerProfileID = CInt(reader("PartnerProfileID"))
                    locale = CInt(reader("LocaleID"))
                    isResellerPackage = CBool(reader("ResellerPackage"))
                    reader.Close()
                End Using
                ' Reseller packages and packages whose partner profile id is 0 or less skip the
                ' lookup, so their template stays empty unless the caller supplied one.
                If (Not isResellerPackage) AndAlso PartnerProfileID > 0 Then
                    Try
                        Dim CSPProfile = BusinessObjects.O365.CSP.CSPOperations.GetCSPProfile(PartnerProfileID)
                        Dim locale_code As String, country_code As String
                        ' The locale and country ids are turned into the culture string and the
                        ' two-letter ISO country code that GetMicrosoftAgreements takes together
                        ' with the CSP profile.
                        Using reader = SystemSettings.GetLocale(locale)
                            reader.Read()
                            locale_code = CStr(reader("Culture"))
                            reader.Close()
                        End Using
                        Using reader = SystemSettings.GetCountry(CountryId)
                            reader.Read()
                            country_code = CStr(reader("Country_ISO_2"))
                            reader.Close()
                        End Using
                        Dim MSAgreementsMetaData As New List(Of O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData)(BusinessObjects.O365.CSP.CSPOperations.GetMicrosoftAgreements(CSPProfile, locale_code, country_code))
                        ' Find returns the first entry whose type is MicrosoftCustomerAgreement;
                        ' agreements of other types in the list are ignored.
                        Dim SelectedMSAgreement = MSAgreementsMetaData.Find(Function(a) a.AgreementType = O365.DataModels.Entities.CSP.Customer.Agreements.AgreementType.MicrosoftCustomerAgreement)
                        hosting.MSAgreementTemplateId = SelectedMSAgreement.TemplateId
                    Catch ex As Exception
                        ' No agreement found: the template stays empty, and the order is refused as not accepted.
                    End Try
                End If
            End If
            ' SubscribeSaaSHosting receives the order after the template step, with billing and
            ' the combined invoice email flag decided as in the domain order.
            Dim response As ResponseArguments = hosting.SubscribeSaaSHosting(MPHeader.EmployeeId, co.IsBillingOn, co.SendBillingInvoiceEmail And SendInvoiceEmail)
            ' Audited under the APIO365Hosting group. As with the domain order, the success entry
            ' does not depend on what the returned response says.
            Try
                Dim title As String = "SubscribeO365Hosting: Subscribe O365 Hosting was successfull."
                Dim resp As String = "SubscribeO365Hosting: Subscribe O365 Hosting was successfull." & " Parameters: HostingId=" & hosting.HostingId & ", ServiceType=" & "O365Hosting" & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIO365Hosting, EventItem.SubscribeSaaSHostingWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            Try
                Dim tit As String = "SubscribeO365Hosting: Error in subscribing O365 Hosting." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "SubscribeO365Hosting: Error in subscribing O365 Hosting." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIO365Hosting, EventItem.SubscribeSaaSHostingWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function

    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Subscribe Multipel Hosting services in a batch")>
    Public Function SubscribeMultiple(ByVal HostingRequests() As ServiceHostingBase, ByVal CustomerId As Integer, ByVal PaymentGroupId As Integer, ByVal SendInvoiceEmail As Boolean) As ResponseArguments()
        ' Batch variant: the header gate is the same, and the customer and payment group come as
        ' parameters and apply to every request in the array.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim co = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            ' The list holds the same request objects as the array. Setting the template through
            ' O365Hosting therefore changes the very item that is later sent to SubscribeMultiple.
            Dim hostingList As New List(Of ServiceHostingBase)(HostingRequests)
            ' Comparing GetType for equality matches only objects whose runtime type is exactly
            ' O365Hosting, not subclasses. Find takes the first match, so in a batch with two O365
            ' orders only the first gets its template resolved here.
            If hostingList.Exists(Function(s) s.GetType = GetType(SaaSHosting.O365Hosting)) Then
                Dim O365Hosting = hostingList.Find(Function(s) s.GetType = GetType(SaaSHosting.O365Hosting))
                If String.IsNullOrEmpty(CType(O365Hosting, SaaSHosting.O365Hosting).MSAgreementTemplateId) Then
                    Dim CountryId, PartnerProfileID, locale As Integer, isResellerPackage As Boolean
                    ' Same product and CSP lookup as in SubscribeO365CSPHosting. It works through
                    ' casts because the list is typed as ServiceHostingBase, and a failure reading
                    ' the product row again ends the whole batch before any item is subscribed.
                    Using reader = Products.GetProduct(O365Hosting.PackageId, O365Hosting.CompanyId)
                        reader.Read()
                        CountryId = CInt(reader("CountryID"))
                        PartnerProfileID = CInt(reader("PartnerProfileID"))
                        locale = CInt(reader("LocaleID"))
                        isResellerPackage = CBool(reader("ResellerPackage"))
                        reader.Close()
                    End Using
                    If (Not isResellerPackage) AndAlso PartnerProfileID > 0 Then
                        Try
                            Dim CSPProfile = BusinessObjects.O365.CSP.CSPOperations.GetCSPProfile(PartnerProfileID)
                            Dim locale_code As String, country_code As String
                            Using reader = SystemSettings.GetLocale(locale)
                                reader.Read()
                                locale_code = CStr(reader("Culture"))
                                reader.Close()
                            End Using
                            Using reader = SystemSettings.GetCountry(CountryId)
                                reader.Read()
                                country_code = CStr(reader("Country_ISO_2"))
                                reader.Close()
                            End Using
                            Dim MSAgreementsMetaData As New List(Of O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData)(BusinessObjects.O365.CSP.CSPOperations.GetMicrosoftAgreements(CSPProfile, locale_code, country_code))
                            Dim SelectedMSAgreement = MSAgreementsMetaData.Find(Function(a) a.AgreementType = O365.DataModels.Entities.CSP.Customer.Agreements.AgreementType.MicrosoftCustomerAgreement)
                            CType(O365Hosting, SaaSHosting.O365Hosting).MSAgreementTemplateId = SelectedMSAgreement.TemplateId
                        Catch ex As Exception
                            ' No agreement found: the template stays empty, and the order is refused as not accepted.
                        End Try

                    End If
                End If
            End If
            ' Rebuilds the array from the list; it holds the same references in the same order as
            ' the caller's array.
            HostingRequests = hostingList.ToArray
            ' The company id for the batch comes from the header, not from the items. The returned
            ' sequence is copied into an array for the SOAP reply, and the invoice email rule is
            ' the same And of company setting and caller flag.
            Dim response() As ResponseArguments = ServiceHostingBase.SubscribeMultiple(HostingRequests, MPHeader.EmployeeId, CustomerId, MPHeader.CompanyId, PaymentGroupId, co.IsBillingOn, co.SendBillingInvoiceEmail And SendInvoiceEmail).ToArray
            ' One audit entry covers the whole batch and records no hosting ids. It is written
            ' whether or not the individual responses report success.
            Try
                Dim title As String = "SubscribeMultiple: Subscribe multiple hosting services was successfully."
                Dim resp As String = "SubscribeMultiple: Subscribe multiple hosting services was successfully." & " Parameters: ServiceType=SubscribeMultiple, CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APISubscribeMultipleHosting, EventItem.SubscribeSaaSHostingWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            Try
                Dim tit As String = "SubscribeMultiple: Error in subscribing multiple hosting services." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "SubscribeMultiple: Error in subscribing multiple hosting services." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APISubscribeMultipleHosting, EventItem.SubscribeSaaSHostingWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function


    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Get list of all subscriptions of current company")>
    Public Function GetAllSubscriptions() As SubscriptionInfo()
        ' Same header gate as the order methods; a read-only call still leaves an audit entry on
        ' success and on rejection.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' A new SubscriptionCriteria with its default values acts as the filter, and the
            ' company comes from the header rather than from any parameter.
            Dim response() As SubscriptionInfo = SubscriptionInfo.GetAllSubscriptions(MPHeader.CompanyId, New SubscriptionCriteria).ToArray
            Try
                Dim title As String = "GetAllSubscriptions: list of all subscriptions of current company fetched successfully."
                Dim resp As String = "GetAllSubscriptions: list of all subscriptions of current company fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            Try
                Dim tit As String = "GetAllSubscriptions: Error in getting list of all subscriptions of current company." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "GetAllSubscriptions: Error in getting list of all subscriptions of current company." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function

    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Get list of all subscriptions filtered by given subscription critaria")>
    Public Function GetSubscriptionsByCriteria(ByVal SC As SubscriptionCriteria) As SubscriptionInfo()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' IIf evaluates both branches, so a new criteria object is built on every call, and
            ' its Object result is converted back to SubscriptionCriteria. A Nothing filter
            ' therefore gives the same query as GetAllSubscriptions.
            SC = IIf(SC Is Nothing, New SubscriptionCriteria(), SC)
            Dim response() As SubscriptionInfo = SubscriptionInfo.GetAllSubscriptions(MPHeader.CompanyId, SC).ToArray
            Try
                Dim title As String = "GetSubscriptionsByCriteria: list of all subscriptions filtered by given subscription critaria fetched successfully."
                Dim resp As String = "GetSubscriptionsByCriteria: list of all subscriptions filtered by given subscription critariay fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Logged with the same event group and item as GetAllSubscriptions, so only the
                ' message text tells the two calls apart in the audit log.
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            Try
                Dim tit As String = "GetSubscriptionsByCriteria: Error in getting list of all subscriptions filtered by given subscription critaria." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "GetSubscriptionsByCriteria: Error in getting list of all subscriptions filtered by given subscription critaria." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function

    <SoapHeader("MPHeader"), WebMethod(EnableSession:=True, Description:="Get list of all subscription resources by given package type and the subscription identifier")>
    Public Function GetSubscriptionAssignedResources(ByVal PackageType As String, ByVal HostingId As String) As ResourceInfo()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' PackageType and HostingId are passed through unchanged as strings; the company scope
            ' still comes from the header's CompanyId.
            Dim response() As ResourceInfo = SubscriptionInfo.GetSubscriptionAssignedResources(MPHeader.CompanyId, PackageType, HostingId).ToArray
            Try
                Dim title As String = "GetSubscriptionAssignedResources: list of all subscription resources by given subscription fetched successfully."
                Dim resp As String = "GetSubscriptionAssignedResources: list of all subscriptions resources by given subscription fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' Resource lookups reuse the GetAllSubscriptionsWS event item, so they share audit
                ' classification with the subscription listings.
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, title, resp, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try
            Return response
        Else
            Try
                Dim tit As String = "GetSubscriptionAssignedResources: Error in getting list of all subscriptions resources by given subscription identifier." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                Dim resp As String = "GetSubscriptionAssignedResources: Error in getting list of all subscriptions resources by given subscription identifier." & " Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " " & ResponseMessages.InvalidCredentials
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIGetSubscriptions, EventItem.GetAllSubscriptionsWS, tit, resp, ResponseType.Failed, AuditAccount)
            Catch ex As Exception
            End Try
            ' Like every operation here, a rejected call ends in an AuthenticationException rather
            ' than an empty array, so clients must handle the SOAP fault.
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", " & ResponseMessages.InvalidCredentials)
        End If
    End Function

End Class
