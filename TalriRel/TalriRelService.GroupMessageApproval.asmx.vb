Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Public Web-Methods"

    ''' <summary>
    ''' Lists the SendAs entries available on a group, identified by OrganizationId and GroupEmail,
    ''' and returns them as a string array. The SOAP header supplies the company and the caller
    ''' details used in the audit entry.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get available group SendAs")>
    <SoapHeader("MPHeader")>
    Public Function GetGroupAvailableSendAs(OrganizationId As Integer, GroupEmail As String) As String()
        ' AndAlso short-circuits, so Validate is called only when a header was actually sent.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The company comes from the authenticated header, not from the request parameters.
            Dim AccessList As List(Of String) = ExchangeManagement.GetGroupAvailableSendAs(OrganizationId, MPHeader.CompanyId, GroupEmail)
            ' The success audit entry is written after the fetch, and any logging failure is
            ' swallowed so the caller still gets the result.
            Try
                ' The title is fixed text. The description appends CompanyId, EmployeeId and
                ' UserName, which can be read here because this branch runs only when MPHeader is
                ' set.
                Dim _AuditTitle As String = "GetGroupAvailableSendAs: available group SendAs are fetched successfully."
                Dim _AuditDescription As String = "GetGroupAvailableSendAs: available group SendAs are fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' The entry is written as Info under Domains/Groups, with AuditAccount from this
                ' service class passed through.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Domains, Constants.EventItem.Groups, _AuditTitle, _AuditDescription, Constants.ResponseType.Info, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The conversion matches the array return type, and an empty list from the fetch gives
            ' the client an empty array.
            Return AccessList.ToArray
        Else
            ' The failed attempt is logged before the throw, and a logging failure is swallowed so
            ' the caller always sees the AuthenticationException below.
            Try
                ' Both texts are identical and read nothing from MPHeader, since this branch also
                ' runs when the header is missing.
                Dim _AuditTitle As String = "GetGroupAvailableSendAs: Error in getting available group SendAs. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim _AuditDescription As String = "GetGroupAvailableSendAs: Error in getting available group SendAs. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                ' Filed as a Warning under the same Domains/Groups event used by the success entry
                ' above.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Domains, Constants.EventItem.Groups, _AuditTitle, _AuditDescription, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' ASMX returns this to the client as a SOAP fault. The message starts with the
            ' InvalidAuth code followed by ", ".
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Returns the group's message approval settings object exactly as ExchangeManagement builds
    ''' it, for ASMX to serialize into the SOAP response.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get group MessageApproval settings")>
    <SoapHeader("MPHeader")>
    Public Function GetGroupMessageApprovalSettings(OrganizationId As Integer, GroupEmail As String) As ExchangeManagement.MessageApprovalSettings
        ' Same header check and short-circuit as in GetGroupAvailableSendAs.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The fetch happens before any logging, so if it throws, the exception reaches the
            ' client and no Info entry is written.
            Dim MAS As ExchangeManagement.MessageApprovalSettings = ExchangeManagement.GetGroupMessageApprovalSettings(OrganizationId, MPHeader.CompanyId, GroupEmail)
            Try
                Dim _AuditTitle As String = "GetGroupMessageApprovalSettings: Group MessageApproval settings are fetched successfully."
                ' Carries the same caller fields as the SendAs success entry, so both getters can
                ' be traced in the audit log the same way.
                Dim _AuditDescription As String = "GetGroupMessageApprovalSettings: Group MessageApproval settings are fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Domains, Constants.EventItem.Groups, _AuditTitle, _AuditDescription, Constants.ResponseType.Info, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The settings object is returned unchanged, because the audit step only reads the
            ' header.
            Return MAS
        Else
            Try
                ' Only fixed text and the InvalidAuth code are logged, because MPHeader can be
                ' Nothing on this path.
                Dim _AuditTitle As String = "GetGroupMessageApprovalSettings: Error in getting Group MessageApproval settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim _AuditDescription As String = "GetGroupMessageApprovalSettings: Error in getting Group MessageApproval settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Domains, Constants.EventItem.Groups, _AuditTitle, _AuditDescription, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Same message as the other two methods here: the InvalidAuth code, a comma and space,
            ' then fixed text.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Applies the supplied settings to the group and returns the ResponseArguments from
    ''' ExchangeManagement unchanged.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update group MessageApproval settings")>
    <SoapHeader("MPHeader")>
    Public Function SetGroupMessageApprovalSettings(OrganizationId As Integer, GroupEmail As String, MAS As ExchangeManagement.MessageApprovalSettings) As BusinessObjects.ResponseArguments
        ' MAS is handed to the update call without any check in this method, and the company again
        ' comes from the header.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Unlike the getters, this method writes no success audit entry itself. AuditAccount
            ' is passed on to the update call instead.
            Return ExchangeManagement.SetGroupMessageApprovalSettings(OrganizationId, MPHeader.CompanyId, GroupEmail, MAS, AuditAccount)
        Else
            Try
                ' As in the getters, the title and description repeat the same text and read
                ' nothing from MPHeader.
                Dim _AuditTitle As String = "SetGroupMessageApprovalSettings: Error in updating group MessageApproval settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                Dim _AuditDescription As String = "SetGroupMessageApprovalSettings: Error in updating group MessageApproval settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & " Invalid API credentials or client IP or API status is disabled."
                ' This failure entry is filed under Exchange/DistributionList, while the getters
                ' file theirs under Domains/Groups.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Exchange, Constants.EventItem.DistributionList, _AuditTitle, _AuditDescription, Constants.ResponseType.Warning, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Identical to the getters' auth failure message, so a client can handle rejections
            ' from all three methods with one rule.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAuth.ToString() & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
