' Exposes distribution-group management as SOAP web methods on the shared TalriRelService class.
' The methods create and remove groups, list and change members, manage a group's extra email
' addresses, and read or update advanced and SendAs settings. Every method uses the same gate: the
' MPHeader SOAP header must be present and Validate() must return True. Only then is the call
' forwarded to the matching ExchangeManagement routine, with the company taken from the header.
' Read methods write a success audit entry after fetching, while every rejected call writes a
' failure audit entry and then throws AuthenticationException.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services

Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement
Imports Utility = RendaVik.TalriRel.Utility

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "  E X C H A N G E   M G M T  "


    ''' <summary>
    ''' Adds a distribution group to the given organization. The company passed down is always
    ''' MPHeader.CompanyId, never a value from the request body or DL. AuditAccount is handed to the
    ''' business layer, and this method writes no audit entry of its own when it succeeds.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to add distribution list/group")> _
    <SoapHeader("MPHeader")> _
    Public Function CreateGroup(ByVal OrganizationId As Integer, _
                       ByVal DL As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.DistributionList) As ResponseArguments
        ' The checks are nested, so Validate() runs only when the header was actually sent. A
        ' request without the header goes straight to the rejection path below and never reaches
        ' validation.
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The ResponseArguments from the business layer is returned unchanged. An
                ' exception thrown there propagates to the caller and skips both the audit write
                ' and the rejection code below.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.CreateGroup(OrganizationId, MPHeader.CompanyId, DL, AuditAccount)
            End If
        End If
        ' Reached only when the header is missing or Validate() returned False. The audit write
        ' sits in a Try with an empty Catch, so a logging failure cannot replace the
        ' authentication error thrown next.
        Try
            Dim ResponseReason As String = "CreateGroup: Error in adding distribution list/group. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' Reason and text are the same string here. Rejections from this method are filed as a
            ' distribution-list addition with a Fail result.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataAddition, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        ' ASMX returns this exception to the client as a SOAP fault. Its message is the
        ' InvalidCredentials code text followed by a fixed explanation, and every method in this
        ' class throws the same message.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function


    ''' <summary>
    ''' Removes the group identified by EmailAddress within the given organization, using the
    ''' header's company, and returns the business layer's ResponseArguments.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove distribution list/group")> _
    <SoapHeader("MPHeader")> _
    Public Function RemoveGroup(OrganizationId As Integer, EmailAddress As String) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' Besides the organization and company, the only key passed down is the group's
                ' email address. No success audit is written here.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveGroup(OrganizationId, MPHeader.CompanyId, EmailAddress, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "RemoveMailContact: Error in removing mail contact. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' Rejections are filed under DListDataDelete, the same event item that
            ' RemoveGroupMember and RemoveGroupEmail use for their rejections.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataDelete, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Returns the members of the group with the given email address as a plain string array.
    ''' Unlike the write methods, this method records a success audit entry itself.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get group members")> _
    <SoapHeader("MPHeader")> _
    Public Function GetGroupMembers(OrganizationId As Integer, EmailAddress As String) As String()
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The fetch runs before any audit write, so if it throws, no success entry is
                ' logged and the exception reaches the caller.
                Dim ResponsePassword As List(Of String) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetGroupMembers(OrganizationId, MPHeader.CompanyId, EmailAddress)

                ' The success entry keeps ResponseReason short and puts CompanyId, EmployeeId and
                ' APIUserName from the header into ResponseText. This lets the log tie the read to
                ' the API user who made it.
                Try
                    Dim ResponseReason As String = "GetGroupMembers: group members are fetched successfully."
                    Dim ResponseText As String = "GetGroupMembers: group members are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseText, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The list is converted only to match the declared String() return type. The audit
                ' write above cannot block this return, because its errors are swallowed.
                Return ResponsePassword.ToArray()
            End If
        End If

        ' Failure logging mirrors the success path and uses the DListDataView item, so successful
        ' and rejected reads of members share one event item.
        Try
            Dim ResponseReason As String = "GetGroupMembers: Error in getting group members. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Adds MemberEmail to the group identified by GroupEmail. Both addresses are passed down
    ''' unchanged, together with the header's company and the audit account.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to add group member")> _
    <SoapHeader("MPHeader")> _
    Public Function AddGroupMember(OrganizationId As Integer, GroupEmail As String, MemberEmail As String) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The result is returned as is, and no audit entry is written in this method when
                ' the header and validation pass.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.AddGroupMember(OrganizationId, MPHeader.CompanyId, GroupEmail, MemberEmail, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "AddGroupMember: Error in adding group member. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' Rejected member additions share the DListDataAddition item with rejected CreateGroup
            ' and AddGroupEmail calls, and are told apart only by the reason text.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataAddition, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Removes MemberEmail from the group identified by GroupEmail, following the same header,
    ''' validation and delegation order as AddGroupMember.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove group member")> _
    <SoapHeader("MPHeader")> _
    Public Function RemoveGroupMember(OrganizationId As Integer, GroupEmail As String, MemberEmail As String) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveGroupMember(OrganizationId, MPHeader.CompanyId, GroupEmail, MemberEmail, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "RemoveGroupMember: Error in removing group member. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' Filed under DListDataDelete with a Fail result, and distinguished from other removal
            ' rejections only by its reason text.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataDelete, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Lists addresses that can be offered as members. The lookup is keyed by organization and
    ''' DistributionListType rather than by a particular group.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get available group members")> _
    <SoapHeader("MPHeader")> _
    Public Function GetAvailableGroupMembers(OrganizationId As Integer, DistListType As Utility.Constants.DistributionListType) As String()
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The enum value is passed straight through, and this method does not check the
                ' requested type before the call.
                Dim ResponsePassword As List(Of String) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetAvailableGroupMembers(OrganizationId, MPHeader.CompanyId, DistListType)

                ' A success audit with the caller's header details is written after the fetch. Any
                ' error from it is swallowed so the list is still returned.
                Try
                    Dim ResponseReason As String = "GetAvailableGroupMembers: available group members are fetched successfully."
                    Dim ResponseText As String = "GetAvailableGroupMembers: available group members are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseText, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Converted to an array to match the declared return type, as in GetGroupMembers.
                Return ResponsePassword.ToArray()
            End If
        End If
        Try
            Dim ResponseReason As String = "GetAvailableGroupMembers: Error in getting available group members. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Returns the additional email addresses of the group as GroupEmailAddress objects. The list
    ''' is returned directly, with no conversion to an array.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get group emails")> _
    <SoapHeader("MPHeader")> _
    Public Function GetGroupEmails(OrganizationId As Integer, GroupEmail As String) As List(Of GroupEmailAddress)
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The company comes from the header, so the same GroupEmail looked up under
                ' another company's credentials is resolved within that company instead.
                Dim ResponsePassword As List(Of GroupEmailAddress) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetGroupEmails(OrganizationId, MPHeader.CompanyId, GroupEmail)

                Try
                    Dim ResponseReason As String = "GetGroupEmails: group emails are fetched successfully."
                    Dim ResponseText As String = "GetGroupEmails: group emails are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseText, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Whatever the business layer returned, including an empty list, is handed back
                ' after the success audit attempt.
                Return ResponsePassword
            End If
        End If

        Try
            Dim ResponseReason As String = "GetGroupEmails: Error in getting group emails. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Adds the address described by ObjEmail to the group identified by GroupEmail. ObjEmail is
    ''' passed to the business layer without being inspected here.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to add group email")> _
    <SoapHeader("MPHeader")> _
    Public Function AddGroupEmail(OrganizationId As Integer, GroupEmail As String, ObjEmail As GroupEmailAddress) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The result comes straight from the business layer, and no success audit is
                ' written in this method.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.AddGroupEmail(OrganizationId, MPHeader.CompanyId, GroupEmail, ObjEmail, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "AddGroupEmail: Error in adding group email. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataAddition, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Removes EmailAddress from the extra addresses of the group identified by GroupEmail. It
    ''' pairs with AddGroupEmail and follows the same gate.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove group email")> _
    <SoapHeader("MPHeader")> _
    Public Function RemoveGroupEmail(OrganizationId As Integer, GroupEmail As String, EmailAddress As String) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' Only the two addresses, the organization, the header's company and the audit
                ' account are passed down.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveGroupEmail(OrganizationId, MPHeader.CompanyId, GroupEmail, EmailAddress, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "RemoveGroupEmail: Error in removing group email. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataDelete, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Returns the group's advanced settings as one GroupAdvancedSettings object after the header
    ''' and validation checks.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get group advanced settings")> _
    <SoapHeader("MPHeader")> _
    Public Function GetGroupAdvancedSettings(OrganizationId As Integer, GroupEmail As String) As GroupAdvancedSettings
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The settings are fetched before auditing, so a failed fetch leaves only the
                ' exception and no success entry.
                Dim ResponseAdvanced As GroupAdvancedSettings = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetGroupAdvancedSettings(OrganizationId, MPHeader.CompanyId, GroupEmail)

                Try
                    Dim ResponseReason As String = "GetGroupAdvancedSettings: Group advanced settings are fetched successfully."
                    Dim ResponseText As String = "GetGroupAdvancedSettings: Group advanced settings are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseText, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The object is returned exactly as the business layer produced it, including
                ' Nothing if that is what came back.
                Return ResponseAdvanced
            End If
        End If

        Try
            Dim ResponseReason As String = "GetGroupAdvancedSettings: Error in getting Group advanced settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Applies the settings in GAS to the group identified by GroupEmail. GAS is forwarded as a
    ''' whole, and this method does not merge it with the current settings.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update group advanced settings")> _
    <SoapHeader("MPHeader")> _
    Public Function SetGroupAdvancedSettings(OrganizationId As Integer, GroupEmail As String, GAS As GroupAdvancedSettings) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.SetGroupAdvancedSettings(OrganizationId, MPHeader.CompanyId, GroupEmail, GAS, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "SetGroupAdvancedSettings: Error in updating group advanced settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' This rejection is filed under the Mailbox event group with DListDataModification,
            ' not under DistributionList. Audit queries filtered to the DistributionList group
            ' therefore do not include it.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.Mailbox, Utility.Constants.EventItem.DListDataModification, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Returns the group's SendAs entries as a string array, fetched by group email within the
    ''' header's company.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to get group SendAs settings")> _
    <SoapHeader("MPHeader")> _
    Public Function GetGroupSendAsSettings(OrganizationId As Integer, GroupEmail As String) As String()
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The list from the business layer is used directly, and the success audit follows
                ' the fetch.
                Dim ResponsePassword As List(Of String) = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetGroupSendAsSettings(OrganizationId, MPHeader.CompanyId, GroupEmail)

                Try
                    Dim ResponseReason As String = "GetGroupSendAsSettings: Group SendAs settings are fetched successfully."
                    Dim ResponseText As String = "GetGroupSendAsSettings: Group SendAs settings are fetched successfully." & " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseText, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Converted to an array for the declared String() return type.
                Return ResponsePassword.ToArray()
            End If
        End If

        Try
            Dim ResponseReason As String = "GetGroupSendAsSettings: Error in getting Group SendAs settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.DistributionList, Utility.Constants.EventItem.DListDataView, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

    ''' <summary>
    ''' Replaces or updates the group's SendAs entries from the SendAs list, which is passed to the
    ''' business layer as given. An empty list is forwarded unchanged.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update group SendAs settings")> _
    <SoapHeader("MPHeader")> _
    Public Function SetGroupSendAsSettings(OrganizationId As Integer, GroupEmail As String, SendAs As List(Of String)) As ResponseArguments
        If Not MPHeader Is Nothing Then
            If Validate() Then
                ' The business layer's ResponseArguments is returned directly, with no success
                ' audit here.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.SetGroupSendAsSettings(OrganizationId, MPHeader.CompanyId, GroupEmail, SendAs, AuditAccount)
            End If
        End If
        Try
            Dim ResponseReason As String = "SetGroupSendAsSettings: Error in updating group SendAs settings. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & " Invalid API credentials or client IP or API status is disabled."
            ' Like SetGroupAdvancedSettings, this rejection is filed under the Mailbox event group
            ' with DListDataModification, so it sits apart from the other rejections in this
            ' class.
            SystemSettings.InsertAuditLog(Date.Now(), Utility.Constants.EventGroup.Mailbox, Utility.Constants.EventItem.DListDataModification, ResponseReason, ResponseReason, Utility.Constants.ResponseType.Fail, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")

    End Function

#End Region

End Class
