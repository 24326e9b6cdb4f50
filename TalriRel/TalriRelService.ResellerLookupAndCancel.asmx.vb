Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.RemoteServer.SPAMFilters
Imports RendaVik.TalriRel.DataModels
Imports O365Client.O365DataSync
Imports RendaVik.O365.DataModels
Imports RendaVik.TalriRel.Utility.Extensions
Imports System.Web
Imports System.Web.Script.Serialization
Imports computils_clientv2
Imports Google.Authenticator

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService
#Region "Reseller Customer Functionalities"
    ''' <summary>
    ''' Returns the reseller customers of the calling company, but only when the caller is company
    ''' 1; any other company gets an InvalidOperationException rather than an empty array. A missing
    ''' header and a failed Validate both end in the same AuthenticationException.
    ''' </summary>
    <WebMethod(Description:="Web Method to get all reseller customers of current company", EnableSession:=True), SoapHeader("MPHeader")>
    Public Function GetAllResellers() As BusinessObjects.Customer()
        ' AndAlso short-circuits, so Validate runs only when a header was sent and can rely on
        ' MPHeader not being Nothing.
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' Company 1 is the only account allowed to list resellers; every other CompanyId falls
            ' to the Else branch and throws without writing an audit entry.
            If MPHeader.CompanyId = 1 Then
                ' The company id is passed as text, and the reseller customer type narrows the
                ' result; the list becomes an array for the SOAP response.
                Dim ResponseArgs As BusinessObjects.Customer() = BusinessObjects.Customer.GetAllResellers(MPHeader.CompanyId.ToString(), BusinessObjects.Constants.CustomerTypes.Reseller).ToArray()
                'Audit Log
                Try
                    ' The log write sits in its own Try with an empty Catch, so a failure to log
                    ' never blocks the fetched data; every method below repeats this pattern.
                    Dim subject As String = $"GetAllResellers: All Reseller customers of current company are fetched successfully."
                    Dim description As String = $"GetAllResellers: All Reseller customers of current company are fetched successfully. Parameters: CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                    SystemSettings.InsertAuditLog(Date.Now, EventGroup.About, EventItem.GetAllResellers, subject, description, ResponseType.Success, AuditAccount)
                Catch ex As Exception
                End Try
                ' Reached only after the audit attempt, so the array is returned whether or not
                ' logging succeeded.
                Return ResponseArgs
            Else
                ' The message starts with the response code name, then a comma and readable text,
                ' so clients can split off the code; it is thrown, not returned.
                Throw New InvalidOperationException(BusinessObjects.Constants.ResponseCodes.GetAllReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString() + ", GetAllReseller functionality is not supported for reseller account, only provider can get/fetch reseller(s).")
            End If

        Else
            'Audit Log
            Try
                ' Failure path for a missing header or a failed Validate; the entry carries no
                ' company or employee ids because the header may be Nothing here.
                Dim subject As String = $"GetAllResellers: Error in getting all reseller customers of current company. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim description As String = $"GetAllResellers: Error in getting all reseller customers of current company. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.About, EventItem.GetAllResellers, subject, description, ResponseType.Failure, AuditAccount)
            Catch ex As Exception
            End Try
            ' In an ASMX web method an unhandled exception reaches the client as a SOAP fault,
            ' with the API_Credentials_Invalid code name leading the message.
            Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function
    ''' <summary>
    ''' Looks up one reseller by login and password, restricted to company 1 like GetAllResellers.
    ''' Both inputs are cleaned first, so the lookup and the audit entry see the same values.
    ''' </summary>
    <WebMethod(Description:="Web Method to get reseller customer by its Credentials", EnableSession:=True), SoapHeader("MPHeader")>
    Public Function GetResellerByCredentials(Login As String, Password As String) As BusinessObjects.ResellerCustomer
        ' Login goes through Sanitize while Password goes through SanitizeHtml, so the two inputs
        ' are cleaned by different rules; changing either changes what the stored credentials must
        ' match.
        Login = RendaVik.TalriRel.Utility.Utility.Sanitize(Login)
        Password = RendaVik.TalriRel.Utility.Utility.SanitizeHtml(Password)
        If Not MPHeader Is Nothing AndAlso Validate() Then

            ' Non-provider companies are refused here with a failure entry logged before the
            ' throw, unlike GetAllResellers, which throws without logging.
            If MPHeader.CompanyId = 1 Then
                ' The caller's CompanyId is passed alongside the credentials, so the lookup runs
                ' in the context of company 1.
                Dim ResponseArgs As BusinessObjects.ResellerCustomer = BusinessObjects.ResellerCustomer.GetResellerByCredentials(Login, Password, MPHeader.CompanyId)
                'Audit Log
                Try
                    ' Only Login is written to the audit text; the password appears in neither log
                    ' field.
                    Dim subject As String = $"GetResellerByCredentials: Reseller customer fetched successfully. Parameters: Login={Login}"
                    Dim description As String = $"GetResellerByCredentials: Reseller customer fetched successfully. Parameters: Login={Login}, CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                    SystemSettings.InsertAuditLog(Date.Now, EventGroup.About, EventItem.GetResellerByCredentials, subject, description, ResponseType.Success, AuditAccount)
                Catch ex As Exception
                End Try
                Return ResponseArgs
            Else
                'Audit Log
                Try
                    ' The refusal reuses the GetAllReseller response code, so clients see the same
                    ' code from both reseller lookups.
                    Dim subject As String = $"GetResellerByCredentials: Error in getting reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.GetAllReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString()} GetResellerByCredentials functionality is not supported for reseller account, only provider can fetch reseller(s)."
                    Dim description As String = $"GetResellerByCredentials: Error in getting reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.GetAllReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString()} GetResellerByCredentials functionality is not supported for reseller account, only provider can fetch reseller(s)., CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                    SystemSettings.InsertAuditLog(Date.Now, EventGroup.About, EventItem.GetResellerByCredentials, subject, description, ResponseType.Failure, AuditAccount)
                Catch ex As Exception
                End Try
                ' Thrown only after the failure entry has been attempted.
                Throw New InvalidOperationException(BusinessObjects.Constants.ResponseCodes.GetAllReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString() + "GetResellerByCredentials functionality is not supported for reseller account, only provider can fetch reseller(s).")
            End If

        Else
            'Audit Log
            Try
                Dim subject As String = $"GetResellerByCredentials: Error in getting reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim description As String = $"GetResellerByCredentials: Error in getting reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.About, EventItem.GetResellerByCredentials, subject, description, ResponseType.Failure, AuditAccount)
            Catch ex As Exception
            End Try
            ' Same AuthenticationException shape as GetAllResellers, raised after the failure
            ' entry is attempted.
            Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Cancels a reseller customer for company 1. Unlike the lookups, a refused company receives a
    ''' ResponseArguments carrying the CancelReseller code instead of an exception; only a bad
    ''' header or a failed Validate throws. The cancellation runs only after the id passes the
    ''' numeric check and ValidateCustomerCompany.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to Cancel/Delete a reseller customer given customerId"), SoapHeader("MPHeader")>
    Public Function CancelReseller(CustomerId As Integer) As BusinessObjects.ResponseArguments
        If Not MPHeader Is Nothing AndAlso Validate() Then
            If MPHeader.CompanyId = 1 Then
                ' This title is used only in the bad-id response; the refusal branch builds its
                ' ResponseArguments with its own title text.
                Dim actionTypeTitle As String = "cancel reseller customer"

                'Validations
                CustomerId = IIf(String.IsNullOrEmpty(CustomerId), "0", CustomerId)
                ' A failed numeric check is answered with an Incorrect_Id ResponseArguments and a
                ' failure audit entry, not an exception.
                If Not CustomerId.IsNumeric Then

                    'Audit Log
                    Try
                        Dim subject As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.Incorrect_Id.ToString()} Incorrect customerid was provided."
                        Dim description As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.Incorrect_Id.ToString()} Incorrect customerid was provided, CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                        SystemSettings.InsertAuditLog(Date.Now, EventGroup.ResellerCustomer, EventItem.Reseller_Customer_Updated, subject, description, ResponseType.Failure, AuditAccount)
                    Catch ex As Exception

                    End Try

                    Return New BusinessObjects.ResponseArguments(actionTypeTitle, BusinessObjects.Constants.ResponseCodes.Incorrect_Id, "Incorrect customerid was provided")
                End If

                Dim ValidationResponseArgs As BusinessObjects.ResponseArguments = Nothing

                ' ValidateCustomerCompany decides whether this caller may cancel the id. When
                ' ResponseStatus is False, its ResponseArguments is returned unchanged and no
                ' audit entry is written here.
                ValidationResponseArgs = ValidateCustomerCompany(CustomerId)

                If Not ValidationResponseArgs.ResponseStatus Then
                    Return ValidationResponseArgs
                Else
                    ' The header's employee id is passed with the company id, so the cancellation
                    ' is attributed to the API user.
                    Dim ResponseArgs As BusinessObjects.ResponseArguments = BusinessObjects.ResellerCustomer.CancelResellerCustomer(CustomerId, MPHeader.EmployeeId, MPHeader.CompanyId)
                    'Audit Log
                    Try
                        ' The entry is marked Success once CancelResellerCustomer returns without
                        ' throwing; the ResponseArgs it produced are handed back as they are.
                        Dim subject As String = $"CancelReseller: Reseller customer is cancelled successfully. Parameters: CustomerId={CustomerId} Incorrect customerid was provided."
                        Dim description As String = $"CancelReseller: Reseller customer is cancelled successfully. Parameters: CustomerId={CustomerId} Incorrect customerid was provided, CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                        SystemSettings.InsertAuditLog(Date.Now, EventGroup.ResellerCustomer, EventItem.Reseller_Customer_Updated, subject, description, ResponseType.Success, AuditAccount)
                    Catch ex As Exception

                    End Try
                    Return ResponseArgs
                End If

            Else
                'Audit Log
                Try
                    Dim subject As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.CancelReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString()} CancelReseller functionality is not supported for reseller account, only provider can update reseller(s)."
                    Dim description As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.CancelReseller_Functionalitly_Not_Supported_For_Reseller_Account.ToString()} CancelReseller functionality is not supported for reseller account, only provider can update reseller(s)., CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                    SystemSettings.InsertAuditLog(Date.Now, EventGroup.ResellerCustomer, EventItem.Reseller_Customer_Updated, subject, description, ResponseType.Failure, AuditAccount)
                Catch ex As Exception
                End Try
                ' Returned, not thrown, so a refused company gets a normal SOAP response carrying
                ' this code.
                Dim ResponseArgs As BusinessObjects.ResponseArguments = New BusinessObjects.ResponseArguments("Cancel Reseller Customer Event", BusinessObjects.Constants.ResponseCodes.CancelReseller_Functionalitly_Not_Supported_For_Reseller_Account, "CancelReseller functionality is not supported for reseller account, only provider can update reseller(s).")
                Return ResponseArgs
            End If

        Else
            'Audit Log
            Try
                Dim subject As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim description As String = $"CancelReseller: Error in cancelling reseller customer. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.ResellerCustomer, EventItem.Reseller_Customer_Updated, subject, description, ResponseType.Failure, AuditAccount)
            Catch ex As Exception
            End Try
            ' Only this credential path throws in CancelReseller; both other refusals return a
            ' ResponseArguments.
            Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

    ''' <summary>
    ''' Starts a reinit through SPAMFilters.Common, using only the supplied security key. The method
    ''' has no SoapHeader attribute and no Validate call, so MPHeader is not bound from the request
    ''' here and may be Nothing.
    ''' </summary>
    <WebMethod(Description:="Web Method to initiate reinit on OSS server")>
    Public Function InitiateReinitOnOSSServer(SecurityKey As String) As String
        ' The key is sanitized before it is passed on, so the downstream call receives the cleaned
        ' text.
        SecurityKey = RendaVik.TalriRel.Utility.Utility.Sanitize(SecurityKey)
        ' Any exception from the reinit is caught and its message returned as the string result.
        ' Callers get a text answer in both outcomes rather than a SOAP fault.
        Try
            SPAMFilters.Common.InitiateReinitOnOSSServer(SecurityKey)
            'Audit Log
            Try
                Dim subject As String = $"InitiateReinitOnOSSServer: Initiated Reinit On OSS Server successfully."
                ' The null-conditional operators keep a missing header from throwing; with no
                ' header, each of those fields renders as empty text in the description.
                Dim description As String = $"InitiateReinitOnOSSServer: Initiated Reinit On OSS Server successfully. Parameters: CompanyId={MPHeader?.CompanyId}, EmployeeId={MPHeader?.EmployeeId}, APIUserName={MPHeader?.UserName}"
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.Settings, EventItem.InitiateReinitOnOSSServer, subject, description, ResponseType.Success, AuditAccount)
            Catch ex As Exception
            End Try

            ' On success the resource string EGN0000011 is returned; an exception thrown by the
            ' reinit instead yields its message below.
            Return Resources.Content.EGN0000011
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the settings of the caller's own company. There is no company-1 restriction, so any
    ''' account that passes Validate may call it.
    ''' </summary>
    <WebMethod(Description:="Web Method to get current company settings", EnableSession:=True), SoapHeader("MPHeader")>
    Public Function GetCompanySettings() As BusinessObjects.CompanySettings
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The header's CompanyId selects which company's settings are read.
            Dim ResponseArgs As BusinessObjects.CompanySettings = BusinessObjects.CompanySettings.GetCompanySettings(MPHeader.CompanyId)
            'Audit Log
            Try
                Dim subject As String = $"GetCompanySettings: Company settings fetched successfully."
                Dim description As String = $"GetCompanySettings: Company settings fetched successfully. Parameters: CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.CompanySettings, EventItem.CurrentCompany, subject, description, ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            ' Returned after the audit attempt, whether or not the log write succeeded.
            Return ResponseArgs
        Else
            'Audit Log
            Try
                Dim subject As String = $"GetCompanySettings: Error in getting company settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim description As String = $"GetCompanySettings: Error in getting company settings. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.CompanySettings, EventItem.CurrentCompany, subject, description, ResponseType.Failure, AuditAccount)
            Catch ex As Exception
            End Try
            ' Same credential fault as the reseller methods, logged under
            ' CompanySettings/CurrentCompany.
            Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#Region "Miscellaneous"

    ''' <summary>
    ''' Lists the service types available or authorized for the caller's company. It follows the
    ''' same header check and audit pattern as GetCompanySettings and shares its
    ''' CompanySettings/CurrentCompany event tags.
    ''' </summary>
    <WebMethod(Description:="Web Method to get Available or Authorized service types for current company", EnableSession:=True), SoapHeader("MPHeader")>
    Public Function GetAvailableServices() As BusinessObjects.EnumIntegerExtension()
        If Not MPHeader Is Nothing AndAlso Validate() Then
            ' The list from CompanySettings is converted to an array for SOAP serialization,
            ' scoped by the header's CompanyId.
            Dim ResponseArgs As BusinessObjects.EnumIntegerExtension() = BusinessObjects.CompanySettings.GetAvailableServices(MPHeader.CompanyId).ToArray()
            'Audit Log
            Try
                Dim subject As String = $"GetAvailableServices: Available or Authorized service types for current Company fetched successfully."
                Dim description As String = $"GetAvailableServices: Available or Authorized service types for current Company fetched successfully. Parameters: CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.CompanySettings, EventItem.CurrentCompany, subject, description, ResponseType.Success, AuditAccount)
            Catch ex As Exception

            End Try
            Return ResponseArgs
        Else
            'Audit Log
            Try
                Dim subject As String = $"GetAvailableServices: Error in getting Available or Authorized service types for current company. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim description As String = $"GetAvailableServices: Error in getting Available or Authorized service types for current company. Parameters: Reason={BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, EventGroup.CompanySettings, EventItem.CurrentCompany, subject, description, ResponseType.Failure, AuditAccount)
            Catch ex As Exception
            End Try
            ' Raised after the failure entry is attempted; no company check applies to this
            ' method.
            Throw New AuthenticationException($"{BusinessObjects.Constants.ResponseCodes.API_Credentials_Invalid.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

End Class
