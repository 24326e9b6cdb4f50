Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Linq
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.DataModels
Imports System.Web.Security
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels

Partial Public Class TalriRelService
    Inherits WebService

#Region "Hosting Plan"
    ''' <summary>
    ''' EnableSession gives this call access to ASP.NET session state.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get List of Service Plans defined for current company and service type")>
    <SoapHeader("MPHeader")>
    Public Function GetPlansList(ServiceTypeId As Integer, ResellerPlans As Boolean) As RendaVik.TalriRel.BusinessObjects.Hosting.HostingPlan()
        ' AndAlso matters here: Validate runs only when the SOAP header arrived. A missing header
        ' and a failed Validate both fall to the Else branch.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Company 1 bypasses every service check below and goes straight to the plan lookup.
            ' Every other company must have the matching service enabled in its settings first.
            If MPHeader.CompanyId <> 1 Then
                ' Settings are loaded once for the header's company before the Select, and each
                ' Case reads a single enablement flag from this object. Only the flag that matches
                ' the requested type decides the outcome.
                Dim _CS As BusinessObjects.CompanySettings = BusinessObjects.CompanySettings.GetCompanySettings(MPHeader.CompanyId)
                ' DirectCast does no range check, so any integer is accepted. A ServiceTypeId with
                ' no Case here skips the enablement check and still reaches the lookup, so a new
                ' service type needs its own Case to be gated.
                Select Case DirectCast(ServiceTypeId, BusinessObjects.Hosting.Constants.ServiceTypes)
                    ' Example: company 5 requests CRM plans while IsCrmExtensionEnabled is False,
                    ' so the refusal below is logged, the exception is thrown, and the plan lookup
                    ' after End Select never runs. With the flag True, the Case does nothing and
                    ' the lookup proceeds.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.CRM
                        ' Every Case follows the same pattern: log the refusal, then throw. A Case
                        ' without the Throw would fall through to the plan lookup and return plans
                        ' for a disabled service.
                        If Not _CS.IsCrmExtensionEnabled Then
                            ' Refusal entries in this Select are written with
                            ' ResponseType.Success, while the credential failure at the end of the
                            ' method uses Warning. Anyone filtering the audit log by response type
                            ' will find refusals under Success.
                            Try
                                ' The audit write sits in an empty Try so a logging failure can
                                ' never replace the exception thrown below, and the caller always
                                ' gets the service-disabled error. The first text is the short
                                ' message; the second adds the caller's company, employee and API
                                ' user.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " CRM Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " CRM Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' Thrown from a web method, this reaches the client as a SOAP fault
                            ' carrying the message text, and no plans are returned.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "CRM Extension is not enabled")
                        End If
                    ' Domain plans depend on IsDomainHostingEnabled and follow the same
                    ' log-then-throw shape as the CRM Case.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.DomainHosting
                        ' A company whose flag is set skips this block, leaves the Select and
                        ' continues to the plan lookup, and this holds for every Case here.
                        If Not _CS.IsDomainHostingEnabled Then
                            Try
                                ' The title and description spell the service name differently,
                                ' and the thrown message below uses a third wording, so a search
                                ' for one exact text will not match all three.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Domain Registeration/Trasnfer service is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Domain Registration/Trasnfer service is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                                      Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' The message joins the DefaultError code straight onto the reason
                            ' with no comma or space, unlike the credential failure at the end of
                            ' the method, which inserts ", " after the code.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "Domain Registration/Transfer is not enabled")
                        End If
                    ' Exchange plans depend on IsExchangeExtensionEnabled.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.Exchange
                        ' None of the Cases look at ResellerPlans, so a disabled service is
                        ' refused for reseller and non-reseller requests alike.
                        If Not _CS.IsExchangeExtensionEnabled Then
                            ' Each refusal entry reads the caller's CompanyId, EmployeeId and
                            ' UserName from MPHeader, which is possible because the outer If has
                            ' already required the header to be present.
                            Try
                                ' EventGroup.API with EventItem.GetPlans is the event pair used by
                                ' every entry in this method, so refusals, successes and
                                ' credential failures all land under one event.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                             "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                             BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Exchange Extension is not enabled",
                                             "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                             BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Exchange Extension is not enabled" &
                                             ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' The same exception type is thrown for a disabled service as for bad
                            ' credentials, so a client can tell these outcomes apart only by the
                            ' message text, which is where the service name appears.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "Exchange Extension is not enabled")
                        End If
                    ' Example: a Skype4B request from a company with IsLyncExtensionEnabled False
                    ' is logged with the wording below and then refused.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.Skype4B
                        ' Skype4B is gated by the Lync extension flag in the company settings.
                        If Not _CS.IsLyncExtensionEnabled Then
                            ' The texts for this Case mention PaymentGroup alongside company and
                            ' service type, and no other Case's texts do.
                            Try
                                ' Logged under the same API/GetPlans event and Success type as the
                                ' other refusals, despite the different wording.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Skype4B Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company, PaymentGroup and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Skype4B Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' Thrown only when IsLyncExtensionEnabled is False. The reason names
                            ' Skype4B, not Lync, in both the log and the message.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "Skype4B Extension is not enabled")
                        End If
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.MiscProducts
                        ' MiscProducts is gated by IsMiscProductEnabled, and the messages call it
                        ' the Non-Hosting service.
                        If Not _CS.IsMiscProductEnabled Then
                            ' As in every Case, the log write comes before the throw, so the
                            ' refusal is recorded even though the caller gets no result.
                            Try
                                ' The description ends with CompanyId, EmployeeId and APIUserName,
                                ' the same tail used by every refusal entry and by the success
                                ' entry.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Non-Hosting service is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Non-Hosting service is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' The thrown reason and the logged reason both call this the
                            ' Non-Hosting service, in the same words.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "Non-Hosting service is not enabled")
                        End If
                    ' Example: a SharedHosting request with IsWebHostingEnabled True leaves this
                    ' Case untouched and goes on to the lookup with the same ServiceTypeId.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.SharedHosting
                        ' SharedHosting is gated by the web hosting flag.
                        If Not _CS.IsWebHostingEnabled Then
                            ' The logged texts name SharedHosting/web Extension, while the thrown
                            ' message below names Shared/Web Hosting service.
                            Try
                                ' The title and description both use the same SharedHosting/web
                                ' wording, so the texts within this one entry agree.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SharedHosting/web Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SharedHosting/web Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' A client only ever sees this wording, and the SharedHosting/web
                            ' wording exists only in the audit log.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "Shared/Web Hosting service is not enabled")
                        End If
                    ' SharePoint plans depend on IsSharepointExtensionEnabled.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.Sharepoint
                        ' Only this Case reads IsSharepointExtensionEnabled, and every other flag
                        ' on _CS is ignored for a SharePoint request.
                        If Not _CS.IsSharepointExtensionEnabled Then
                            Try
                                ' Only the description carries caller details. The title holds
                                ' just the code and reason, as in every refusal entry here.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SharePoint Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SharePoint Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' The thrown text repeats the logged reason but carries no caller
                            ' fields, which appear only in the audit description.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "SharePoint Extension is not enabled")
                        End If
                    ' SSL plans depend on IsSSLEnabled.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.SSL
                        ' A False IsSSLEnabled ends the call in this Case, before the lookup.
                        If Not _CS.IsSSLEnabled Then
                            Try
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SSL service is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " SSL service is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' The SSL reason is worded the same in the log and in the thrown
                            ' message.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "SSL service is not enabled")
                        End If
                    ' VPS plans depend on IsVpsExtensionEnabled.
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.VPS
                        If Not _CS.IsVpsExtensionEnabled Then
                            Try
                                ' The title, description and thrown message all use the same
                                ' VPS/Hyper-V text, so this refusal can be matched between the log
                                ' and the client.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " VPS/Hyper-V Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " VPS/Hyper-V Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "VPS/Hyper-V Extension is not enabled")
                        End If
                    Case BusinessObjects.Hosting.Constants.ServiceTypes.O365CSP
                        ' O365CSP is gated by the O365 hosting flag.
                        If Not _CS.IsO365HostingEnabled Then
                            ' Example: a company with IsO365HostingEnabled False asking for
                            ' O365CSP plans gets an entry whose description ends with its
                            ' CompanyId, EmployeeId and API user name, followed by the exception
                            ' below.
                            Try
                                ' The O365 CSP reason is worded identically in the title, the
                                ' description and the thrown message.
                                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " O365 CSP Extension is not enabled",
                                               "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" &
                                               BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " O365 CSP Extension is not enabled" &
                                               ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                            Catch ex As Exception
                            End Try
                            ' This is the last gated Case. Once End Select is passed, only the
                            ' lookup and its success entry remain, and no later step checks
                            ' service enablement again.
                            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & "O365 CSP Extension is not enabled")
                        End If
                End Select
            End If
            ' The company comes from the authenticated header, not from a parameter, so a caller
            ' can only list plans of its own company. ResellerPlans is passed through unchanged.
            Dim lst As List(Of RendaVik.TalriRel.BusinessObjects.Hosting.HostingPlan) = RendaVik.TalriRel.BusinessObjects.Hosting.HostingPlan.GetPlansList(MPHeader.CompanyId, ServiceTypeId, ResellerPlans)
            ' Unlike the refusal entries, this description records ServiceTypeId. For example,
            ' type 3 requested by company 12 gives "Parameters: ServiceTypeId=3, CompanyId=12"
            ' followed by the employee and API user.
            Try
                ' This entry is written only after the lookup returned, so a lookup that throws
                ' leaves no success entry. A failure while logging is swallowed and the plans are
                ' still returned.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                               "GetPlansList: List of Service Plans defined for current company and service type fetched successfully.",
                               "GetPlansList: List of Service Plans defined for current company and service type fetched successfully. Parameters: ServiceTypeId=" & ServiceTypeId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName,
                               Utility.Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The list is copied into an array, which is the declared return type. An empty list
            ' yields an empty array.
            Return lst.ToArray()
        Else
            ' Filed as Warning with the DefaultError code, under the same API/GetPlans event as
            ' every other entry in this method, with identical title and description.
            Try
                ' Only fixed text is logged here because MPHeader may be Nothing on this path.
                ' Reading CompanyId or UserName would throw a NullReferenceException before the
                ' intended exception below.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.GetPlans,
                           "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Invalid API credentials or client IP or API status is disabled.",
                           "GetPlansList: Error in getting List of Service Plans defined for current company and service type. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & " Invalid API credentials or client IP or API status is disabled.",
                           Utility.Constants.ResponseType.Warning, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' A missing header and rejected credentials both end in this same exception, so the
            ' client cannot tell which check failed.
            Throw New Hosting.AuthenticationException(BusinessObjects.Constants.ResponseCodes.DefaultError.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
