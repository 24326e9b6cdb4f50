' Exposes SOAP web methods that list Active Directory users of hosted organizations and that add,
' update, remove, enable or disable, unlock and change passwords for them. Each method first
' checks the MPHeader SOAP header with Validate against the current request context. When the
' header is absent or fails validation, the method writes a Failure audit entry and throws
' AuthenticationException instead of returning a result. Every method except GetOrgUsers then asks
' ValidateADOrgCompany, ValidateADUserCompany or ValidateCustomerCompany whether the target
' belongs to the caller's company, and only then delegates the work to ActiveDirectoryUser. After
' each call that completes, a Success audit entry is written with the header's CompanyId,
' EmployeeId and UserName; every audit write sits in its own empty Catch, so a logging failure
' never changes what the client receives.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.IO
Imports System.Xml.Serialization
Imports System.Linq
Imports System.Collections.Generic
Imports Constants = RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports BOs = RendaVik.TalriRel.BusinessObjects
Imports DMs = RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.BusinessObjects.Organizations
Imports RendaVik.TalriRel.BusinessObjects.Services.Exchange
Imports ExInstallers = RendaVik.TalriRel.BusinessObjects.ExchangeInstallers
Imports MiscTools = RendaVik.TalriRel.Utility.MiscTools
Imports Newtonsoft.Json

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "SaaS Web Methods"

#Region "Hosting"


    ''' <summary>
    ''' Returns the users that match the organization, customer, domain, display-name and UPN
    ''' filters. Unlike the other methods here, it makes no separate ownership call; instead it
    ''' passes the header's CompanyId to GetUsersList together with the caller's filters.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Hosted users List for given customer, organization, domain suffix, display name and UP name")>
    <SoapHeader("MPHeader")>
    Public Function GetOrgUsers(OrgName As String, CustomerId As Integer, CustomerName As String, CustomerCompanyName As String, DomainName As String, DisplayName As String, UPName As String) As BOs.Hosting.SaaSHosting.ActiveDirectoryUser()
        ' AndAlso short-circuits, so Validate runs only when the request carried the header; a
        ' missing header leaves MPHeader as Nothing and takes the same Else path as a header that
        ' fails validation.
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            ' The lookup sits outside any Try, so an exception it raises reaches the client as a
            ' SOAP fault rather than being swallowed. ToArray produces the fixed array type that
            ' the method declares.
            Dim userList As BOs.Hosting.SaaSHosting.ActiveDirectoryUser() = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.GetUsersList(OrgName, CustomerId, MPHeader.CompanyId, CustomerName, CustomerCompanyName, DomainName, DisplayName, UPName).ToArray()
            ' This block only records success; its empty Catch keeps a failed audit write from
            ' discarding the list that has already been fetched.
            Try
                Dim Message As String = "GetActiveDirectoryUsers: List of Hosted users List for given customer, organization, domain suffix, display name and UP name fetched successfully."
                Dim Description As String = "GetActiveDirectoryUsers: List of Hosted users List for given customer, organization, domain suffix, display name and UP name fetched successfully. Parameters: CustomerId=" & CustomerId & ", CustomerName=" & CustomerName & ", OrgName=" & OrgName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUserList, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
            Catch ex As Exception

            End Try
            ' The list goes back as it was fetched; an empty array is returned as is, with the
            ' same Success audit entry.
            Return userList
        Else
            ' The Failure entry records only the InvalidAuthentication reason code and the same
            ' text in Message and Description, not the request parameters or the header's
            ' identity.
            Try
                Dim Message As String = "GetActiveDirectoryUsers: Error in getting List of Hosted users List for given customer, organization, domain suffix, display name and UP name. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetActiveDirectoryUsers: Error in getting List of Hosted users List for given customer, organization, domain suffix, display name and UP name. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUserList, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            ' Authentication failures are raised as an exception rather than returned, so SOAP
            ' clients see a fault whose message begins with the InvalidAuthentication code name.
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Creates a user in a hosted organization once the organization is confirmed to belong to the
    ''' caller's company; the result of ActiveDirectoryUser.AddUser is returned to the client.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to add Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function AddADUser(ADUser As BOs.Hosting.SaaSHosting.ActiveDirectoryUser) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            ' Ownership of the target organization is checked before anything is written. Reading
            ' ADUser.HostedOrgId here means a Nothing ADUser raises NullReferenceException outside
            ' any Try.
            Dim response As BOs.ResponseArguments = ValidateADOrgCompany(ADUser.HostedOrgId)
            ' A failed ownership check returns the validator's own response unchanged and writes
            ' no audit entry.
            If response.ResponseStatus = False Then
                Return response
            End If
            ' From here on, exceptions from AddUser are turned into a failure response instead of
            ' a SOAP fault.
            Try
                ' AddUser's response replaces the validation response. The Success audit below is
                ' written whenever AddUser returns without throwing, whatever ResponseStatus it
                ' carries.
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.AddUser(ADUser)
                Try
                    Dim Message As String = "AddADUser: User added successfully."
                    Dim Description As String = "AddADUser: User added successfully. Parameters: CustomerId=" & ADUser.CustomerId & ", UserName=" & ADUser.UserDisplayName & ", UPN=" & ADUser.UserPrincipalName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Example: if AddUser throws with message "X", the client gets a ResponseArguments
                ' with method name AddADUser, code Exception, message "X" and status False, and no
                ' audit entry is written.
                response = New BOs.ResponseArguments("AddADUser", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            ' This is either AddUser's own response or the one built from its exception.
            Return response
        Else
            Try
                Dim Message As String = "AddADUser: Error in adding AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "AddADUser: Error in adding AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Updates an existing user. Both the hosted organization and the user id must pass the company
    ''' checks before ActiveDirectoryUser.UpdateUser runs.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to update Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function UpdateADUser(ADUser As BOs.Hosting.SaaSHosting.ActiveDirectoryUser) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            ' The organization is checked first; when it fails, ValidateADUserCompany is never
            ' called and the organization check's response is returned.
            Dim response As BOs.ResponseArguments = ValidateADOrgCompany(ADUser.HostedOrgId)
            If response.ResponseStatus = False Then
                Return response
            End If
            ' UserId is checked separately from HostedOrgId, so a request whose organization
            ' passes still stops here if the user id fails.
            response = ValidateADUserCompany(ADUser.UserId)
            If response.ResponseStatus = False Then
                Return response
            End If
            Try
                ' This is logged under ModifyADUser, the same event item that ChangePassword,
                ' EnableDisableUser and UnlockUser use, so only the method name at the start of
                ' Message and Description tells these entries apart.
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.UpdateUser(ADUser)
                Try
                    Dim Message As String = "UpdateADUser: User updated successfully."
                    Dim Description As String = "UpdateADUser: User updated successfully. Parameters: CustomerId=" & ADUser.CustomerId & ", UserName=" & ADUser.UserDisplayName & ", UPN=" & ADUser.UserPrincipalName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' As in AddADUser, an exception from the update becomes a False response named
                ' UpdateADUser with code Exception.
                response = New BOs.ResponseArguments("UpdateADUser", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return response
        Else
            Try
                Dim Message As String = "UpdateADUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "UpdateADUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Only the user id is checked here; HostedOrgId on the passed object is not validated, and the
    ''' whole ADUser object is passed on to ActiveDirectoryUser.ChangePassword.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to update password for Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function ChangePassword(ADUser As BOs.Hosting.SaaSHosting.ActiveDirectoryUser) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            ' A Nothing ADUser fails at this property read with NullReferenceException, before any
            ' Try.
            Dim response As BOs.ResponseArguments = ValidateADUserCompany(ADUser.UserId)
            If response.ResponseStatus = False Then
                Return response
            End If
            Try
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.ChangePassword(ADUser)
                Try
                    Dim Message As String = "ChangePassword: password updated successfully."
                    ' The audit Description records the user id and the caller's identity, and
                    ' nothing else from the submitted object.
                    Dim Description As String = "ChangePassword: password updated successfully. Parameters: UserId=" & ADUser.UserId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                response = New BOs.ResponseArguments("ChangePassword", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return response
        Else
            Try
                Dim Message As String = "ChangePassword: Error in updating AD user password. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "ChangePassword: Error in updating AD user password. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Takes only the numeric user id, checks it against the caller's company, and then removes the
    ''' user; the audit entry uses the RemoveADUser event item.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to remove Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function RemoveUser(ADUserId As Integer) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            Dim response As BOs.ResponseArguments = ValidateADUserCompany(ADUserId)
            If response.ResponseStatus = False Then
                Return response
            End If
            Try
                ' An exception here becomes a False response named RemoveUser, and the Success
                ' audit is skipped.
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.RemoveUser(ADUserId)
                Try
                    Dim Message As String = "RemoveUser: User removed successfully."
                    Dim Description As String = "RemoveUser: User removed successfully. Parameters: UserId=" & ADUserId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.RemoveADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                response = New BOs.ResponseArguments("RemoveUser", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return response
        Else
            Try
                Dim Message As String = "RemoveUser: Error in removing AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "RemoveUser: Error in removing AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.RemoveADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Passes the Disable flag through unchanged to ActiveDirectoryUser.EnableDisableUser once the
    ''' user id passes the company check.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Enable/Disable Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function EnableDisableUser(ADUserId As Integer, Disable As Boolean) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            Dim response As BOs.ResponseArguments = ValidateADUserCompany(ADUserId)
            If response.ResponseStatus = False Then
                Return response
            End If
            Try
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.EnableDisableUser(ADUserId, Disable)
                Try
                    Dim Message As String = "EnableDisableUser: User updated successfully."
                    ' The Description records the user id but not the Disable value, so enable and
                    ' disable calls write identical audit text.
                    Dim Description As String = "EnableDisableUser: User updated successfully. Parameters: UserId=" & ADUserId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                response = New BOs.ResponseArguments("EnableDisableUser", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return response
        Else
            Try
                Dim Message As String = "EnableDisableUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "EnableDisableUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Follows the same flow as RemoveUser: gate on the header, check the user id, delegate to
    ''' ActiveDirectoryUser.UnlockUser, then audit under ModifyADUser.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to Unlock Active Directory User")>
    <SoapHeader("MPHeader")>
    Public Function UnlockUser(ADUserId As Integer) As BOs.ResponseArguments
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            Dim response As BOs.ResponseArguments = ValidateADUserCompany(ADUserId)
            If response.ResponseStatus = False Then
                Return response
            End If
            Try
                ' An exception from the unlock becomes a False response named UnlockUser with code
                ' Exception.
                response = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.UnlockUser(ADUserId)
                Try
                    Dim Message As String = "UnlockUser: User updated successfully."
                    Dim Description As String = "UnlockUser: User updated successfully. Parameters: UserId=" & ADUserId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                response = New BOs.ResponseArguments("UnlockUser", BOs.Constants.ResponseCodes.Exception, ex.Message, False)
            End Try
            Return response
        Else
            Try
                Dim Message As String = "UnlockUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "UnlockUser: Error in updating AD user. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ModifyADUser, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Lists users for one customer, organization and service type, after confirming that the
    ''' customer belongs to the caller's company.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Hosted users List for given customer and organization")>
    <SoapHeader("MPHeader")>
    Public Function GetActiveDirectoryUsers(CustomerId As Integer, OrganizationId As Integer, ServiceTypeId As Integer) As BOs.Hosting.SaaSHosting.ActiveDirectoryUser()
        If MPHeader IsNot Nothing AndAlso MPHeader.Validate(Me.Context) Then
            'Following code validates that the admin, to whom the company belongs, is calling the method
            Dim response As BOs.ResponseArguments = ValidateCustomerCompany(CustomerId)
            ' Because this method returns an array, a failed customer check cannot be returned as
            ' a ResponseArguments. It is thrown instead as a plain Exception carrying the
            ' validator's message, which differs from the AuthenticationException used for a bad
            ' header.
            If response.ResponseStatus = False Then
                Throw New Exception(response.ResponseMessage)
            End If
            ' Uses the three-argument GetUsersList overload rather than the filter-based one in
            ' GetOrgUsers; as there, an exception from the lookup is not caught and reaches the
            ' client as a fault.
            Dim userList As BOs.Hosting.SaaSHosting.ActiveDirectoryUser() = BOs.Hosting.SaaSHosting.ActiveDirectoryUser.GetUsersList(CustomerId, OrganizationId, ServiceTypeId).ToArray()
            Try
                Dim Message As String = "GetActiveDirectoryUsers: List of Hosted users List for given customer and organization fetched successfully."
                Dim Description As String = "GetActiveDirectoryUsers: List of Hosted users List for given customer and organization fetched successfully. Parameters: CustomerId=" & CustomerId & ", ServiceTypeId=" & ServiceTypeId & ", OrganizationId=" & OrganizationId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUserList, Message, Description, Constants.ResponseType.Success, Me.AuditAccount)
            Catch ex As Exception

            End Try
            Return userList
        Else
            Try
                Dim Message As String = "GetActiveDirectoryUsers: Error in getting List of Hosted users List for given customer and organization. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetActiveDirectoryUsers: Error in getting List of Hosted users List for given customer and organization. Parameters: Reason=" & BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.SaaSHosting, Constants.EventItem.ADUserList, Message, Description, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try
            ' Reached only when the header itself fails; a failed customer check has already
            ' thrown above, without a Failure audit entry.
            Throw New AuthenticationException(BOs.Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#End Region

#Region "Security"


#End Region

End Class
