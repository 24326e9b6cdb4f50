' Serves a SOAP and script web API that returns hosting plans, a customer's tax settings, country
' and state lists, and a country looked up from an IP address. The SOAP methods read caller
' credentials from the MPHeader SOAP header and gate all work on Me.Validate. GetCountryByIP has
' no SOAP header, so it builds that header from its own arguments before the same check. Each SOAP
' method writes one audit entry on success and one on credential failure, inside an empty
' Try/Catch so a logging error never changes the result or the exception. A credential failure
' ends in an AuthenticationException carrying the InvalidCredentials code.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Linq
Imports System.Collections.Generic
Imports System.Web.Security
Imports System.Web.HttpContext
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports System.Web.Script.Services
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports System.Net

    Partial Public Class TalriRelService
        Inherits System.Web.Services.WebService
#Region " API For WHMCS "

        ''' <summary>
        ''' Returns the plans for one service type and payment group, but only after the caller's
        ''' credentials pass and, for companies other than 1, the matching product feature is
        ''' enabled in that company's settings.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Web Method to get List of Service Plans defined for current company and service type")>
        <SoapHeader("MPHeader")>
        Public Function GetPlansByPaymentGroup(ByVal ServiceTypeId As Integer, ByVal PaymentGroupId As String, ByVal ResellerPlans As Boolean) As BusinessObjects.Hosting.HostingPlan()
            ' PaymentGroupId arrives as a string and is sanitized here, before CInt turns it into
            ' a number for the plan query.
            PaymentGroupId = Utility.Utility.Sanitize(PaymentGroupId)
            ' MPHeader is Nothing when the request carried no SOAP header; the AndAlso
            ' short-circuit keeps Validate from running in that case.
            If Not Me.MPHeader Is Nothing AndAlso Me.Validate Then
                ' Company 1 skips every feature check and goes straight to the plan query, so it
                ' gets plans for any service type whatever its own settings say.
                If MPHeader.CompanyId <> 1 Then
                    ' Settings are loaded once and read by whichever Case below matches the
                    ' requested service type.
                    Dim objCompanySF As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
                    ' Each Case pairs one service type with one company flag; a ServiceTypeId that
                    ' matches no Case passes with no feature check and reaches GetPlansList
                    ' unchanged.
                    Select Case ServiceTypeId
                        ' For example, company 5 asking for CRMExtension plans while
                        ' IsCrmExtensionEnabled is False gets an audit entry and then the
                        ' exception below; no plan query runs.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.CRMExtension
                            If Not objCompanySF.IsCrmExtensionEnabled Then
                                ' The audit write sits in its own empty Try/Catch, so a logging
                                ' failure cannot stop the AuthenticationException that follows.
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " CRM Extension is not enabled"
                                    ' The long message adds the company, employee and API user
                                    ' name to the short one, so the entry shows who asked for a
                                    ' disabled service.
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " CRM Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    ' This entry passes 1 as the level argument, the same value as
                                    ' a success entry, while the credential-failure branch passes
                                    ' 2.
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                ' A disabled feature is reported with the same
                                ' AuthenticationException type and InvalidCredentials code as bad
                                ' credentials, so callers cannot tell the two apart by exception
                                ' type.
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "CRM Extension is not enabled")
                            End If
                        ' Same pattern as the CRM case: the domain registration and transfer
                        ' service type needs IsDomainHostingEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.DomainRegisteration
                            If Not objCompanySF.IsDomainHostingEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Domain Registration/Transfer servcie is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Domain Registration/Transfer service is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "Domain Registration/Transfer is not enabled")
                            End If
                        ' The Exchange service type needs IsExchangeExtensionEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.Exchange
                            If Not objCompanySF.IsExchangeExtensionEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Exchange Extension is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Exchange Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "Exchange Extension is not enabled")
                            End If
                        ' The Skype4b service type is gated by the IsLyncExtensionEnabled flag.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.Skype4b
                            If Not objCompanySF.IsLyncExtensionEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Skype4B Extension is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Skype4B Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "Skype4B Extension is not enabled")
                            End If
                        ' The SharedHosting service type is gated by IsMiscProductEnabled, and its
                        ' messages call it the non-hosting service.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.SharedHosting
                            If Not objCompanySF.IsMiscProductEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Non-Hosting Extenssion is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Non-Hosting Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "Non-Hosting service is not enabled")
                            End If
                        ' The WebHosting service type is gated by IsWebHostingEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.WebHosting
                            If Not objCompanySF.IsWebHostingEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SharedHosting/web Extension is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SharedHosting/web Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "Shared/Web Hosting service is not enabled")
                            End If
                        ' The SharePointExtension service type needs IsSharepointExtensionEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.SharePointExtension
                            If Not objCompanySF.IsSharepointExtensionEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SharePoint Extension is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SharePoint Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "SharePoint Extension is not enabled")
                            End If
                        ' The SSL service type needs IsSSLEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.SSL
                            If Not objCompanySF.IsSSLEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SSL service is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " SSL service is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "SSL service is not enabled")
                            End If
                        ' The Virtualization service type is gated by IsVpsExtensionEnabled.
                        Case BusinessObjects.Hosting.Constants.ServiceTypes.Virtualization
                            If Not objCompanySF.IsVpsExtensionEnabled Then
                                Try
                                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " VPS/Hyper-V Extension is not enabled"
                                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " VPS/Hyper-V Extension is not enabled, " + "CompanyId=" + CStr(Me.MPHeader.CompanyId) + ", EmployeeId=" + CStr(Me.MPHeader.EmployeeId) + ", APIUserName=" + Me.MPHeader.UserName
                                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                                Catch ex As Exception
                                End Try
                                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + "VPS/Hyper-V Extension is not enabled")
                            End If
                    End Select
                End If
                ' CInt on the sanitized PaymentGroupId throws if the text is not numeric, for
                ' example "abc", before any success entry is logged; "7" becomes 7. The list comes
                ' back as an array because that is the declared return type of the web method.
                Dim arrPlans As BusinessObjects.Hosting.HostingPlan() = BusinessObjects.Hosting.HostingPlan.GetPlansList(MPHeader.CompanyId, ServiceTypeId, CInt(PaymentGroupId), ResellerPlans).ToArray
                Try
                    ' The success entry is written only after the plans are fetched, so a query
                    ' failure leaves no success record.
                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: List of Service Plans defined for current company, PaymentGroup and service type fetched successfully."
                    ' The long message records the requested service type and payment group along
                    ' with the caller's identity, to trace which plans were served to whom.
                    Dim strLongMsg As String = "GetPlansByPaymentGroup: List of Service Plans defined for current company, PaymentGroup and service type fetched successfully. Parameters: ServiceTypeId=" + CStr(ServiceTypeId) + ", PaymentGroupId=" + PaymentGroupId + ", CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' The array may be empty if the company has no matching plans; no error is raised
                ' for that.
                Return arrPlans
            Else
                ' Reached when the header is missing or Validate fails; this audit entry has no
                ' company or user fields because MPHeader may be Nothing here.
                Try
                    Dim strAuditMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    Dim strLongMsg As String = "GetPlansByPaymentGroup: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    ' Credential failures pass 2 as the level argument, unlike the 1 used on the
                    ' other paths.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.TestAPI, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 2, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' Thrown after the audit attempt, whether or not that attempt succeeded.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns tax settings for a customer once the caller passes Validate and
        ''' ValidateCustomerCompany accepts the customer ID for the caller's company.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Web Method to get Tax Settings for current company and given customer")>
        <SoapHeader("MPHeader")>
        Public Function GetTaxationSettings(ByVal CustomerId As Integer) As TaxationSettings
            ' Same header and credential gate as the other SOAP methods.
            If Not Me.MPHeader Is Nothing AndAlso Me.Validate Then
                ' The customer check runs before any settings are read, so a rejected customer ID
                ' never reaches GetTaxationSettings.
                Dim objResponse As ResponseArguments = ValidateCustomerCompany(CustomerId)
                If Not objResponse.ResponseStatus Then
                    ' A rejected customer raises a plain Exception with the check's own message
                    ' rather than an AuthenticationException, and no audit entry is written for
                    ' it.
                    Throw New Exception(objResponse.ResponseMessage)
                End If

                ' The lookup is keyed on both the customer and the caller's company taken from the
                ' header, not on the customer ID alone.
                Dim objTF As TaxationSettings = TaxationSettings.GetTaxationSettings(CustomerId, MPHeader.CompanyId)
                Try
                    Dim strAuditMsg As String = "GetTaxationSettings: Tax Settings for current company and given customer fetched successfully."
                    Dim strLongMsg As String = "GetTaxationSettings: Tax Settings for current company and given customer fetched successfully. Parameters: CustomerId=" + CStr(CustomerId) + ", CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                    ' Audited under the CompanySettings event group, unlike the plan and location
                    ' methods.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.CompanySettings, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' Returns whatever object the lookup produced; this method adds no check on it.
                Return objTF
            Else
                ' Credential failure path; logs with level 2 and then throws.
                Try
                    Dim strAuditMsg As String = "GetTaxationSettings: Error in getting Tax Settings for current company and given customer. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    Dim strLongMsg As String = "GetTaxationSettings: Error in getting Tax Settings for current company and given customer. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.CompanySettings, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 2, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' The exception text uses the same InvalidCredentials form as every other method
                ' in this class.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns the full country list to any caller that passes Validate; it takes no arguments
        ''' and has no company-specific filter.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Web Method to get List of Countries")>
        <SoapHeader("MPHeader")>
        Public Function GetCountries() As CountryInfo()
            If Not Me.MPHeader Is Nothing AndAlso Me.Validate Then
                ' The variable holds countries despite its name; the list is converted to an array
                ' for the SOAP response.
                Dim arrStates As CountryInfo() = CountryInfo.GetList.ToArray
                Try
                    Dim strAuditMsg As String = "GetCountries: List of Countries fetched successfully."
                    Dim strLongMsg As String = "GetCountries: List of Countries fetched successfully. Parameters: " + "CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                    ' Country and state lookups are both logged under the SubmitReceipt event
                    ' group.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.SubmitReceipt, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' The same array is returned whether or not the audit write succeeded.
                Return arrStates
            Else
                ' Failure entry with no caller details, because the header may be absent.
                Try
                    Dim strAuditMsg As String = "GetCountries: Error in getting List of Countries. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    Dim strLongMsg As String = "GetCountries: Error in getting List of Countries. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.SubmitReceipt, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 2, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' Thrown after the audit attempt on every credential failure.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Script-callable method: credentials come in as plain arguments instead of a SOAP header,
        ''' and the result is written straight to the HTTP response as JSON.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Web method to get country details by IP address")>
        <ScriptMethod(UseHttpGet:=False, ResponseFormat:=ResponseFormat.Json, XmlSerializeString:=False)>
        Public Sub GetCountryByIP(ByVal IPAddress As String, ByVal ServiceUserName As String, ByVal ServicePassword As String)
            ' Each argument is cleaned before use; the password goes through SanitizeHtml while
            ' the IP address and user name use Sanitize.
            IPAddress = Utility.Utility.Sanitize(IPAddress)
            ServiceUserName = Utility.Utility.Sanitize(ServiceUserName)
            ServicePassword = Utility.Utility.SanitizeHtml(ServicePassword)
            ' A new header is built from the arguments and assigned to MPHeader, so Validate
            ' checks these credentials the same way it checks a SOAP header.
            Dim Header As New MPAuthenticationHeader()
            Header.UserName = ServiceUserName
            Header.UserPassword = ServicePassword
            ' MPHeader must be set before Validate runs, because Validate is called with no
            ' arguments and the header is its only input here.
            MPHeader = Header
            ' The request is logged to a fixed file path before validation, so both accepted and
            ' rejected calls are recorded with the IP address.
            Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCountrybyIP", Nothing, Nothing, IPAddress, False)
            ' The Nothing test cannot fail here because the header was just assigned; only
            ' Validate decides the outcome.
            If Not Me.MPHeader Is Nothing AndAlso Me.Validate Then
                ' The lookup result is serialized as is, so whatever GetByIP returns for an
                ' unknown IP, including Nothing, is what gets serialized.
                Dim objC As CountryInfo = CountryInfo.GetByIP(IPAddress)
                ' Writing to Context.Response avoids the framework's own return-value wrapping,
                ' which is why this method is a Sub with no return value.
                Context.Response.Write(Newtonsoft.Json.JsonConvert.SerializeObject(objC))
            Else
                ' Unlike the SOAP methods, this path writes no audit entry before throwing.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Sub

        ''' <summary>
        ''' Returns the states of one country for a caller that passes Validate.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Web Method to get List of States")>
        <SoapHeader("MPHeader")>
        Public Function GetStates(ByVal CountryId As Integer) As StateInfo()
            ' Same header and credential gate as the other SOAP methods.
            If Not Me.MPHeader Is Nothing AndAlso Me.Validate Then
                ' CountryId goes to StateInfo.GetList unchecked; an ID with no states yields
                ' whatever that call returns, converted to an array.
                Dim arrStates As StateInfo() = StateInfo.GetList(CountryId).ToArray
                Try
                    Dim strAuditMsg As String = "GetStates: List of states fetched successfully."
                    Dim strLongMsg As String = "GetStates: List of states fetched successfully. Parameters: CountryId=" + CStr(CountryId) + ", CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                    ' The long message includes CountryId so the entry shows which country's
                    ' states were requested.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.SubmitReceipt, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 1, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' Returned after the audit attempt, which cannot alter it.
                Return arrStates
            Else
                ' Failure path, logged with level 2 and no caller details.
                Try
                    Dim strAuditMsg As String = "GetStates: Error in getting List of states. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    Dim strLongMsg As String = "GetStates: Error in getting List of states. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.SubmitReceipt, Utility.Constants.EventItem.APICalled, strAuditMsg, strLongMsg, 2, Me.AuditAccount)
                Catch ex As Exception
                End Try
                ' Same exception and message as every other credential failure in this class.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

#End Region

    End Class
