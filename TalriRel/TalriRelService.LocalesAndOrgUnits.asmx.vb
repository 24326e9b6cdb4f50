' Exposes SOAP web methods that give API clients lookup lists (locales, time zones, the calling
' company's languages, ISO currencies) and let them list, create, update and remove hosted
' organizational units. Every method first requires the MPHeader SOAP header to be present and
' Validate() to pass. If either fails, the method writes an error audit entry and throws
' AuthenticationException. The org-unit methods add a second check through ValidateCustomerCompany
' or ValidateADOrgCompany before touching data. Successful calls write an audit entry with the
' caller's CompanyId, EmployeeId and UserName from the header, and any failure of the audit write
' is caught so it never changes what the caller receives.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Tenant User Operations"
    ''' <summary>
    ''' Returns the locale list from LocaleInfo.GetLocales; the lookup takes no company or header
    ''' argument.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Web Method to get list of locales")>
    <SoapHeader("MPHeader")>
    Public Function GetLocales() As BusinessObjects.Hosting.LocaleInfo()
        ' AndAlso short-circuits, so Validate() is never reached when the client sent no MPHeader
        ' header. Both cases fall into the same Else branch, and the caller cannot tell them
        ' apart.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim Result As BusinessObjects.Hosting.LocaleInfo()
            ' The list is fetched before the audit try block. If the lookup throws, the exception
            ' reaches the client as a SOAP fault and no success entry is written.
            Result = BusinessObjects.Hosting.LocaleInfo.GetLocales().ToArray()
            ' The audit write sits in an empty catch, so a logging failure cannot turn a result
            ' that was already fetched into an error.
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetLocales: List of locales fetched successfully.", "GetLocales: List of locales fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return Result
        Else
            ' The failure entry uses the same text for both summary and detail. It includes no
            ' header fields, since MPHeader may be Nothing on this path.
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetLocales: Error in getting List of locales. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetLocales: Error in getting List of locales. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Thrown after the audit attempt, so the failure is logged before the client sees it.
            ' The message starts with the AuthenticationFailed enum name, followed by a fixed
            ' explanation.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Follows the same guard, fetch, audit and return order as GetLocales.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Web Method to get list of time zones")>
    <SoapHeader("MPHeader")>
    Public Function GetTimeZones() As BusinessObjects.TalriRelTimeZone()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The time zones come from TalriRelTimeZone.GetAvailableTimeZones with no arguments,
            ' so no company scoping happens in this method.
            Dim Result = BusinessObjects.TalriRelTimeZone.GetAvailableTimeZones().ToArray()
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetTimeZones: List of time zones fetched successfully.", "GetTimeZones: List of time zones fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return Result
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetTimeZones: Error in getting List of time zones. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetTimeZones: Error in getting List of time zones. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Unlike the other lookups, this one is scoped to a company.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Web Method to get list of available languages")>
    <SoapHeader("MPHeader")>
    Public Function GetCompanyLanguages() As BusinessObjects.TalriRelLanguage()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The company comes from the validated MPHeader.CompanyId rather than from a
            ' parameter, so this method offers no way to request another company's languages.
            Dim Result = BusinessObjects.TalriRelLanguage.GetCompanyLanguages(MPHeader.CompanyId).ToArray()
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetCompanyLanguages: List of available languages fetched successfully.", "GetCompanyLanguages: List of available languages fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return Result
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetCompanyLanguages: Error in getting List of available languages. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetCompanyLanguages: Error in getting List of available languages. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Currency lookup with the same guard and audit order as the other lookup methods.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of ISO Currencies ")>
    <SoapHeader("MPHeader")>
    Public Function GetISOCurrencies() As BusinessObjects.Hosting.SaaSHosting.CurrencyInfo()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' ToArray turns the returned sequence into an array, the type this web method declares
            ' and serializes.
            Dim Result = BusinessObjects.Hosting.SaaSHosting.CurrencyInfo.GetCurrencies().ToArray()
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetISOCurrencies: List of ISO Currencies fetched successfully.", "GetISOCurrencies: List of ISO Currencies fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return Result
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.ISO, "GetISOCurrencies: Error in getting List of ISO Currencies. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetISOCurrencies: Error in getting List of ISO Currencies. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#Region "Hosted Organizational Units"
    ''' <summary>
    ''' Lists org units for one customer, filtered by PlanId and ServiceTypeId; the customer must
    ''' pass ValidateCustomerCompany first.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Hosted Organizational Units")>
    <SoapHeader("MPHeader")>
    Public Function GetOrganizationalUnits(ByVal CustomerId As Integer, ByVal PlanId As Integer, ByVal ServiceTypeId As Integer) As BusinessObjects.Hosting.SaaSHosting.OrganizationalUnit()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The ownership check runs before the query. A failed check surfaces as a plain
            ' Exception carrying the check's ResponseMessage, not as an AuthenticationException.
            ' The create, update and remove methods instead return the failed ResponseArguments.
            Dim CCResp = ValidateCustomerCompany(CustomerId)
            If Not CCResp.ResponseStatus = True Then
                Throw New Exception(CCResp.ResponseMessage)
            End If
            ' The customer, plan and service type come straight from the request, and the fourth
            ' argument is always the constant False.
            Dim Result = BusinessObjects.Hosting.SaaSHosting.OrganizationalUnit.GetOrganizationalUnits(CustomerId, PlanId, ServiceTypeId, False).ToArray()
            Try
                ' Org-unit audit entries use an event group made by casting the literal 84 to
                ' Constants.EventGroup, instead of the API member used by the lookup methods
                ' above.
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.ISO, "GetOrganizationalUnits: List of Hosted Organizational Units fetched successfully.", "GetOrganizationalUnits: List of Hosted Organizational Units fetched successfully. Parameters: CustomerId=" & CustomerId & ", ServiceTypeId=" & ServiceTypeId & ", PlanId=" & PlanId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return Result
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.ISO, "GetOrganizationalUnits: Error in getting List of Hosted Organizational Units. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetOrganizationalUnits: Error in getting List of Hosted Organizational Units. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Searches org units by name, customer id, customer name, customer company name and domain,
    ''' always passing the caller's MPHeader.CompanyId along.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Hosted Organizational Units")>
    <SoapHeader("MPHeader")>
    Public Function GetOrgUnits(ByVal OrgName As String, ByVal CustomerId As Integer, ByVal CustomerName As String, ByVal CustomerCompanyName As String, ByVal DomainName As String) As BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The customer check runs only for a positive CustomerId. With CustomerId = 12,
            ' ValidateCustomerCompany(12) must succeed before the search. With CustomerId = 0 the
            ' check is skipped, and the query receives 0 alongside the text filters and
            ' MPHeader.CompanyId.
            If Not CustomerId.IsNull AndAlso CustomerId > 0 Then
                Dim CCResp = ValidateCustomerCompany(CustomerId)
                If Not CCResp.ResponseStatus = True Then
                    Throw New Exception(CCResp.ResponseMessage)
                End If
            End If

            ' Arguments are passed in the order OrgName, CustomerId, the caller's CompanyId,
            ' CustomerName, CustomerCompanyName, DomainName. The company id sits between the
            ' request values, so keep this order if the signature changes.
            Dim Result = BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail.GetOrganizationalUnits(OrgName, CustomerId, MPHeader.CompanyId, CustomerName, CustomerCompanyName, DomainName).ToArray()
            Try

                ' The entry uses the GetOrganizationalUnits prefix, the same as the method above.
                ' In the log, the two differ only by the parameters recorded: OrgName and
                ' DomainName here, PlanId and ServiceTypeId there. CustomerName and
                ' CustomerCompanyName are not recorded.
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.ISO, "GetOrganizationalUnits: List of Hosted Organizational Units fetched successfully.", "GetOrganizationalUnits: List of Hosted Organizational Units fetched successfully. Parameters: CustomerId=" & CustomerId & ", OrgName=" & OrgName & ", DomainName=" & DomainName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return CType(Result, BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail())
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.ISO, "GetOrganizationalUnits: Error in getting List of Hosted Organizational Units. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "GetOrganizationalUnits: Error in getting List of Hosted Organizational Units. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Creates an org unit from a client-supplied OrganizationalUnitDetail, and checks ownership
    ''' against the CustomerId inside that object.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Create Hosted Organizational Unit")>
    <SoapHeader("MPHeader")>
    Public Function CreateOrganizationalUnit(ByVal OU As BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail) As BusinessObjects.ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' OU is dereferenced here, outside any try block. A request without an OU body
            ' therefore ends in a NullReferenceException fault rather than a returned
            ' ResponseArguments.
            Dim CCResp = ValidateCustomerCompany(OU.CustomerId)
            If Not CCResp.ResponseStatus = True Then
                ' A failed ownership check goes back to the caller unchanged, with no audit entry
                ' written.
                Return CCResp
            End If
            Dim RespArgs As BusinessObjects.ResponseArguments
            ' Once past the checks, exceptions from the create call become a returned
            ' ResponseArguments below, so this method reports failures through its return value
            ' instead of a SOAP fault.
            Try
                RespArgs = BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail.CreateOrganizationalUnit(OU)
                Try
                    ' Written whenever CreateOrganizationalUnit returns without throwing, whatever
                    ' ResponseStatus the returned arguments carry. OU is read through the
                    ' OrganizationalUnit type to get OrganizationName.
                    SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Add, "CreateOrganizationalUnit: Hosted Organizational Unit created successfully.", "CreateOrganizationalUnit: Hosted Organizational Unit created successfully. Parameters: CustomerId=" & OU.CustomerId & ", OrgName=" & CType(OU, BusinessObjects.Hosting.SaaSHosting.OrganizationalUnit).OrganizationName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Carries the operation name, the Exception response code, the exception's message
                ' and a False status. No audit entry records this failure.
                RespArgs = New BusinessObjects.ResponseArguments("CreateOrganizationalUnit", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return RespArgs
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Add, "CreateOrganizationalUnit: Error in creating Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "CreateOrganizationalUnit: Error in creating Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Updates an org unit. Unlike create, ownership is checked by the organization's id rather
    ''' than by its customer.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Update Hosted Organizational Unit")>
    <SoapHeader("MPHeader")>
    Public Function UpdateOrganizationalUnit(ByVal OU As BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail) As BusinessObjects.ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' OrganizationId is read through the OrganizationalUnit type and passed to
            ' ValidateADOrgCompany, so the check depends on the organization being changed.
            ' OU.CustomerId is not checked on this path.
            Dim CCResp = ValidateADOrgCompany(CType(OU, BusinessObjects.Hosting.SaaSHosting.OrganizationalUnit).OrganizationId)
            If Not CCResp.ResponseStatus = True Then
                Return CCResp
            End If
            Dim RespArgs As BusinessObjects.ResponseArguments
            Try
                ' Same handling as create: a success audit entry whenever the call returns without
                ' throwing, and an exception turns into a ResponseArguments with the Exception
                ' code and a False status.
                RespArgs = BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail.UpdateOrganizationalUnit(OU)
                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Edit, "UpdateOrganizationalUnit: Hosted Organizational Unit updated successfully.", "UpdateOrganizationalUnit: Hosted Organizational Unit updated successfully. Parameters: CustomerId=" & OU.CustomerId & ", OrgName=" & CType(OU, BusinessObjects.Hosting.SaaSHosting.OrganizationalUnit).OrganizationName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                RespArgs = New BusinessObjects.ResponseArguments("UpdateOrganizationalUnit", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return RespArgs
        Else
            Try
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Edit, "UpdateOrganizationalUnit: Error in updating Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "UpdateOrganizationalUnit: Error in updating Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Removes an org unit by its hosted organization id once ValidateADOrgCompany accepts that id.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Remove Hosted Organizational Unit")>
    <SoapHeader("MPHeader")>
    Public Function RemoveOrganizationalUnit(ByVal HostedOrganizationId As Integer) As BusinessObjects.ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The id is checked before the removal call. An id that fails the check returns that
            ' check's ResponseArguments, and RemoveOrganizationalUnit is never called.
            Dim CCResp = ValidateADOrgCompany(HostedOrganizationId)
            If Not CCResp.ResponseStatus = True Then
                Return CCResp
            End If
            Dim RespArgs As BusinessObjects.ResponseArguments
            Try
                ' Whatever RemoveOrganizationalUnit returns is passed back to the caller
                ' unchanged, and only a thrown exception is converted below.
                RespArgs = BusinessObjects.Hosting.SaaSHosting.OrganizationalUnitDetail.RemoveOrganizationalUnit(HostedOrganizationId)
                Try
                    ' Only the id is logged; the entry has no organization or customer name.
                    SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Delete, "RemoveOrganizationalUnit: Hosted Organizational Unit removed successfully.", "RemoveOrganizationalUnit: Hosted Organizational Unit removed successfully. Parameters: OrgId=" & HostedOrganizationId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Constants.ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Exceptions from the removal call leave no audit entry; the caller sees only the
                ' Exception code and message with a False status.
                RespArgs = New BusinessObjects.ResponseArguments("RemoveOrganizationalUnit", BusinessObjects.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return RespArgs
        Else
            Try
                ' The failure entry uses the Delete event item, the same as the success entry, so
                ' both outcomes of a removal attempt are logged under one item.
                SystemSettings.InsertAuditLog(DateTime.Now, CType(84, Constants.EventGroup), Constants.EventItem.Delete, "RemoveOrganizationalUnit: Error in removing Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", "RemoveOrganizationalUnit: Error in removing Hosted Organizational Unit. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + " Invalid API credentials or client IP or API status is disabled.", Constants.ResponseType.Error, Me.AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationFailed.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
