' Builds the display text for queued Office 365 jobs and resolves the current session's access
' templates. GetO365CommandText gets a resource template from GetO365JobResourceText, fills its
' numbered placeholders with HTML-encoded, bolded values taken from a pipe-separated parameter
' string, and returns a ready-to-render HTML fragment. CustomerAccessTemplates builds an
' AccessTemplates object once per ASP.NET session, chooses how by reading the EmployeeId and
' CompanyId session values, and caches it under the session key "AccessTemplates".
' GetEffectivePermission combines a template flag with an employee flag so that the template acts
' as the upper limit.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports RendaVik
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.RemoteServer
Imports System.Text
Imports RendaVik.TalriRel.Utility
Imports System.Web.Script.Serialization
Imports System.Net.Http
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels.ResponseModels.Common.Sharepoint
Imports RendaVik.O365.DataModels.SharePoint
Imports RendaVik.TalriRel.DBCore.Helper
Imports RendaVik.TalriRel.DataModels

Partial Public Class Helper
    ''' <summary>
    ''' Maps each job action to its localized description template in Resources.Content. The case
    ''' names and the resource names don't always match, so each explicit case fixes which resource
    ''' an action uses. Actions with no explicit case fall through to a lookup by the enum member's
    ''' name.
    ''' </summary>
    Public Shared Function GetO365JobResourceText(ActionType As O365.DataModels.Constants.GroupActions) As String
        Dim CommandText As String = ""
        Select Case ActionType
            Case O365.DataModels.Constants.GroupActions.AddUser
                CommandText = Resources.Content.strAddUserParameters
            Case O365.DataModels.Constants.GroupActions.SetUserGeneralDetails
                CommandText = Resources.Content.strSetUserGeneralDetailsParameters
            Case O365.DataModels.Constants.GroupActions.SetUserRoles
                CommandText = Resources.Content.strSetUserRolesParameters
            Case O365.DataModels.Constants.GroupActions.SetUserSignInStatus
                CommandText = Resources.Content.strSetUserSignInStatusParameters
            Case O365.DataModels.Constants.GroupActions.SetUserPassword
                CommandText = Resources.Content.strSetUserPasswordParameters
            Case O365.DataModels.Constants.GroupActions.SetUserLicenses
                CommandText = Resources.Content.strSetUserLicensesParameters
            Case O365.DataModels.Constants.GroupActions.RemoveUser
                CommandText = Resources.Content.strRemoveUserParameters
            Case O365.DataModels.Constants.GroupActions.PurgeRemovedUser
                CommandText = Resources.Content.strPurgeRemovedUserParameters
            Case O365.DataModels.Constants.GroupActions.RestoreUser
                CommandText = Resources.Content.strRestoreUserParameters
            Case O365.DataModels.Constants.GroupActions.AddMailbox
                CommandText = Resources.Content.strAddMailboxParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxSettings
                CommandText = Resources.Content.strSetMailboxSettingsParameters
            Case O365.DataModels.Constants.GroupActions.SetArchiveEnabledDisable
                CommandText = Resources.Content.strSetArchiveEnabledDisableParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxArchiveQuota
                CommandText = Resources.Content.strSetMailboxArchiveQuotaParameters
            Case O365.DataModels.Constants.GroupActions.SetCASMailboxSettings
                CommandText = Resources.Content.strSetCASMailboxSettingsParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxRegionalSettings
                CommandText = Resources.Content.strSetMailboxRegionalSettingsParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxDelegates
                CommandText = Resources.Content.strSetMailboxDelegatesParameters
            Case O365.DataModels.Constants.GroupActions.SetBookingOptions
                CommandText = Resources.Content.strSetBookingOptionsParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeTenantDomainsLicensesPoliciesAndRoles
                CommandText = Resources.Content.strSyncTenantDomainsLicensesPoliciesAndRolesParameters
            Case O365.DataModels.Constants.GroupActions.AddGroup
                CommandText = Resources.Content.strAddGroupParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupGeneralSettings
                CommandText = Resources.Content.strSetGroupGeneralSettingsParameter
            Case O365.DataModels.Constants.GroupActions.SetGroupMembers
                CommandText = Resources.Content.strSetGroupMembersParameters
            Case O365.DataModels.Constants.GroupActions.SetTeamMembers
                CommandText = Resources.Content.strSetTeamMembersParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupOwners
                CommandText = Resources.Content.strSetGroupOwnersParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupMailDeliverySettings
                CommandText = Resources.Content.strSetGroupMailDeliverySettingsParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupMessageApprovalSettings
                CommandText = Resources.Content.strSetGroupMessageApprovalSettingsParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupDelegation
                CommandText = Resources.Content.strSetGroupDelegationParameters
            Case O365.DataModels.Constants.GroupActions.SetGroupEmailOptions
                CommandText = Resources.Content.strSetGroupEmailOptionsParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeTenantLicenses
                CommandText = Resources.Content.strSyncTenantLicensesParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeUsersFromBackend
                CommandText = Resources.Content.strSyncUsersFromBackendParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeMailboxesFromBackend
                CommandText = Resources.Content.strSyncMailboxesFromBackendParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeContactsFromBackend
                CommandText = Resources.Content.strSyncContactsFromBackendParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeGroupsFromBackend
                CommandText = Resources.Content.strSyncgroupsfromO365
            Case O365.DataModels.Constants.GroupActions.SetMailboxUMSettings
                CommandText = Resources.Content.strSetMailboxUMSettingsParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeMailbox
                CommandText = Resources.Content.strSyncMailboxParameters
            Case O365.DataModels.Constants.GroupActions.RemoveMailbox
                CommandText = Resources.Content.strRemoveMailboxParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeSfBUser
                CommandText = Resources.Content.strSyncSfBUserParameters
            Case O365.DataModels.Constants.GroupActions.SetSfBUserSettings
                CommandText = Resources.Content.strSetSfBUserSettingsParameters
            Case O365.DataModels.Constants.GroupActions.AddGroupMember
                CommandText = Resources.Content.strAddGroupMemberParameters
            Case O365.DataModels.Constants.GroupActions.RemoveGroupMember
                CommandText = Resources.Content.strRemoveGroupMemberParameters
            Case O365.DataModels.Constants.GroupActions.BulkDeleteGroup
                CommandText = Resources.Content.BulkDeleteGroupJobTextParameters
            Case O365.DataModels.Constants.GroupActions.UserMemberOf
                CommandText = Resources.Content.UserMemberOfParameters
            Case O365.DataModels.Constants.GroupActions.RemoveContact
                CommandText = Resources.Content.RemoveContactParameters
            Case O365.DataModels.Constants.GroupActions.SynchronizeSfBUsersFromBackend
                CommandText = Resources.Content.strSFBUsersFromBackendParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxAutomaticReply
                CommandText = Resources.Content.SetMailboxAutomaticReplyParameters
            Case O365.DataModels.Constants.GroupActions.SetMailboxCalendarPermission
                CommandText = Resources.Content.SetMailboxCalendarPermissionParameters
            Case O365.DataModels.Constants.GroupActions.RemoveMailboxCalendarPermission
                CommandText = Resources.Content.RemoveMailboxCalendarPermissionParameters
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationAutoReplySettings
                CommandText = Resources.Content.StrUserGroupOperationAutoReplySettings
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationCalendarPermissions
                CommandText = Resources.Content.StrUserGroupOperationCalendarPermissions
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationAddEmailAliases
                CommandText = Resources.Content.StrUserGroupOperationAddEmailAliases
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationSetEmailForwarding
                CommandText = Resources.Content.StrUserGroupOperationSetEmailForwarding
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationSetGeneralInfo
                CommandText = Resources.Content.StrUserGroupOperationSetGeneralInfo
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationGrantPermissions
                CommandText = Resources.Content.StrUserGroupOperationGrantPermissions
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationSetGroupMembership
                CommandText = Resources.Content.StrUserGroupOperationSetGroupMembership
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationSetLitigationHold
                CommandText = Resources.Content.StrUserGroupOperationSetLitigationHold
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationMailboxGeneralSettings
                CommandText = Resources.Content.StrUserGroupOperationMailboxGeneralSettings
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationSetPermissionsAndLicenses
                CommandText = Resources.Content.StrUserGroupOperationSetPermissionsAndLicenses
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationRemovePermissions
                CommandText = Resources.Content.StrUserGroupOperationRemovePermissions
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationUnifiedMessaging
                CommandText = Resources.Content.StrUserGroupOperationUnifiedMessaging
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationArchiveSettings
                CommandText = Resources.Content.StrUserGroupOperationArchiveSettings
            Case O365.DataModels.Constants.GroupActions.UserGroupOperationUpdatePassword
                CommandText = Resources.Content.strUserGroupOperationUpdatePassword
            Case O365.DataModels.Constants.GroupActions.UpdateUser
                CommandText = Resources.Content.StrUpdateUser
            Case O365.DataModels.Constants.GroupActions.SetPasswordNeverExpires
                CommandText = Resources.Content.StrSetPasswordNeverExpires
            Case O365.DataModels.Constants.GroupActions.SynchronizeTenantLicensesWithDelay
                CommandText = Resources.Content.strSyncTenantLicensesWithDelay
            Case O365.DataModels.Constants.GroupActions.AddTenantDomain
                CommandText = Resources.Content.strAddTenantDomain
            Case O365.DataModels.Constants.GroupActions.SynchronizeUserFromO365
                CommandText = Resources.Content.strSyncUserFromO365Parameters
            Case O365.DataModels.Constants.GroupActions.UpdateSfBUserPolicies
                CommandText = Resources.Content.StrUpdateSfBUserPolicies
            Case O365.DataModels.Constants.GroupActions.SuspendCSPSub
                CommandText = Resources.Content.SuspendCSPSub
            Case O365.DataModels.Constants.GroupActions.AddSPUser
                CommandText = Resources.Content.AddSPUser
            Case O365.DataModels.Constants.GroupActions.AddSPGroup
                CommandText = Resources.Content.AddSPGroup
            Case O365.DataModels.Constants.GroupActions.UpdateSPGroup
                CommandText = Resources.Content.UpdateSPGroup
            Case O365.DataModels.Constants.GroupActions.UpdateSPSite
                CommandText = Resources.Content.UpdateSPSite
            Case O365.DataModels.Constants.GroupActions.AddSPSite
                CommandText = Resources.Content.AddSPSite
            Case O365.DataModels.Constants.GroupActions.RemoveSPSite
                CommandText = Resources.Content.RemoveSPSite
            Case O365.DataModels.Constants.GroupActions.UpdateSPUser
                CommandText = Resources.Content.UpdateSPUser
            Case O365.DataModels.Constants.GroupActions.RemoveSPUser
                CommandText = Resources.Content.RemoveSPUser
            Case O365.DataModels.Constants.GroupActions.RemoveSPGroup
                CommandText = Resources.Content.RemoveSPGroup
            Case O365.DataModels.Constants.GroupActions.SynchronizeSingleSPSite
                CommandText = Resources.Content.SyncSingleSPSite
            Case O365.DataModels.Constants.GroupActions.AddTeam
                CommandText = Resources.Content.AddTeam
            Case O365.DataModels.Constants.GroupActions.SetTeamUsers
                CommandText = Resources.Content.SetTeamUsers
            Case O365.DataModels.Constants.GroupActions.RemoveTeam
                CommandText = Resources.Content.RemoveTeam
            Case O365.DataModels.Constants.GroupActions.UpdateTeam
                CommandText = Resources.Content.UpdateTeam
            Case O365.DataModels.Constants.GroupActions.AddChannel
                CommandText = Resources.Content.AddChannel
            Case O365.DataModels.Constants.GroupActions.SetChannelUsers
                CommandText = Resources.Content.SetChannelUsers
            ' Unlisted actions need a resource whose name is exactly ActionType.ToString(), for
            ' example "SetUserPassword". ResourceManager.GetString returns Nothing when no such
            ' resource exists, and GetO365CommandText turns that into an exception.
            Case Else
                CommandText = Resources.Content.ResourceManager.GetString(ActionType.ToString())
        End Select

        Return CommandText
    End Function

    ''' <summary>
    ''' Produces the HTML text shown for a job. Parameters holds the values for the template's {0},
    ''' {1}, … placeholders, in order and separated by "|". The result contains markup (&lt;b&gt;,
    ''' &lt;wbr&gt;), so it should be rendered as HTML, not encoded again.
    ''' </summary>
    Public Shared Function GetO365CommandText(ActionType As O365.DataModels.Constants.GroupActions, Parameters As String) As String
        Dim CommandText As String = ""
        Try
            ' Any exception from the resource lookup is swallowed here. CommandText then stays "",
            ' and the check below reports it as a missing resource.
            CommandText = GetO365JobResourceText(ActionType)
        Catch
        End Try
        ' In VB, comparing a String with Nothing is also true for an empty string. A resource that
        ' is absent, a resource that is empty, and a lookup that failed all raise the same "not
        ' found" exception.
        If CommandText = Nothing Then
            Throw New Exception("Resource string for " & ActionType.ToString & " is not found")
        End If

        ' Parameters are inserted only when the template contains a brace. Templates with no
        ' placeholder are returned without the parameter values. When this branch runs, Parameters
        ' must not be Nothing, or the Trim call throws.
        If CommandText.Trim.Contains("{") Then
            If Parameters.Trim.Length > 0 Then
                Dim Pc As Integer = 0
                ' The split on "|" has no escaping, so a value that itself contains "|" becomes
                ' two values and shifts every placeholder after it by one.
                Dim StrArr() As String = Parameters.Trim.Split("|")
                For Each Str As String In StrArr
                    ' Each value is HTML-encoded before it is wrapped in <b>, so text from the job
                    ' can't add markup of its own. String.Replace replaces every occurrence of the
                    ' placeholder. Example: template "Add {0} to {1}" with "a<b|Sales" gives "Add
                    ' <b>a&lt;b</b> to <b>Sales</b>".
                    CommandText = CommandText.Replace("{" & Pc.ToString & "}", "<b>" & HttpUtility.HtmlEncode(Str) & "</b>")
                    Pc = Pc + 1
                Next
                ' After the loop, Pc equals the number of values supplied. Only the placeholder
                ' with that index is removed. For example, three values clear "{3}", while a "{4}"
                ' or any higher placeholder stays in the text.
                CommandText = CommandText.Trim.Replace("{" & Pc.ToString & "}", "")
            Else
                ' Reached when the template has a brace but Parameters is blank after trimming.
                ' The untrimmed parameter string is appended in bold after the template, with its
                ' placeholders left as they are.
                CommandText = CommandText & " <b>" & HttpUtility.HtmlEncode(Parameters) & "</b>"
            End If
        End If
        ' Clears every literal "[]" pair from the text, including any inside the encoded values.
        CommandText = CommandText.Replace("[]", "")
        ' Runs after encoding and adds a <wbr> break opportunity after every "@", so long e-mail
        ' addresses can wrap. This is also why the result must be treated as HTML.
        CommandText = CommandText.Replace("@", "@<wbr>")
        Return CommandText
    End Function

    ''' <summary>
    ''' Returns the AccessTemplates for the current user. The object is built on first access and
    ''' cached in session state, so later calls in the same session reuse it. Changes to the
    ''' underlying settings are seen only after the "AccessTemplates" session entry is cleared.
    ''' Requires HttpContext.Current and a session, so it only works inside a request.
    ''' </summary>
    Public Shared ReadOnly Property CustomerAccessTemplates As AccessTemplates
        Get
            Dim Templates As AccessTemplates = Nothing
            ' The session value doubles as a cache. Only a non-Nothing cached object stops the
            ' rebuild.
            If HttpContext.Current.Session("AccessTemplates") Is Nothing Then
                ' EmployeeId "-1" is tested first, so this branch wins even when CompanyId is "1".
                ' Its templates come from the session's customer, with False as the third argument
                ' and the session's IsContactOfCustomer flag. OverrideEmployeePermissions is not
                ' applied here.
                If HttpContext.Current.Session("EmployeeId") = "-1" Then
                    Templates = New AccessTemplates(HttpContext.Current.Session("CompanyId"), HttpContext.Current.Session("CustomerId"), False, HttpContext.Current.Session("IsContactOfCustomer"))
                    HttpContext.Current.Session("AccessTemplates") = Templates
                ElseIf HttpContext.Current.Session("CompanyId") <> "1" Then
                    ' Branch for a CompanyId other than "1". The second argument comes from
                    ' SystemSettings.GetResellerClientId rather than from session values, and the
                    ' fourth argument is fixed at 0.
                    Dim ResellerClientId As String = RendaVik.TalriRel.DBCore.SystemSettings.GetResellerClientId(HttpContext.Current.Session("CompanyId"))
                    Templates = New AccessTemplates(HttpContext.Current.Session("CompanyId"), ResellerClientId, True, 0)
                    ' Overrides are applied before the object is cached, so every later read in
                    ' the session sees the adjusted templates.
                    OverrideEmployeePermissions(Templates)
                    HttpContext.Current.Session("AccessTemplates") = Templates
                    If Not Templates Is Nothing Then
                        If Not HttpContext.Current.Session("BillingEnabled") Is Nothing Then
                            ' Session module flags can only be switched off here, never on.
                            ' BillingEnabled becomes False when it is currently true but the
                            ' reseller template disables the billing module. A template that
                            ' enables the module leaves a False flag unchanged. The next block
                            ' does the same for HelpDeskEnabled.
                            If Templates.EnableResellerBillingModule = False And CBool(HttpContext.Current.Session("BillingEnabled")) Then
                                HttpContext.Current.Session("BillingEnabled") = False
                            End If
                        End If
                        If Not HttpContext.Current.Session("HelpDeskEnabled") Is Nothing Then
                            If Templates.EnableResellerHelpDeskModule = False And CBool(HttpContext.Current.Session("HelpDeskEnabled")) Then
                                HttpContext.Current.Session("HelpDeskEnabled") = False
                            End If
                        End If
                    End If
                ElseIf HttpContext.Current.Session("CompanyId") = "1" Then
                    ' CompanyId "1" gets templates built from the literal "1" and an empty second
                    ' argument, with the same employee overrides as the branch above.
                    Templates = New AccessTemplates("1", String.Empty, True, 0)
                    OverrideEmployeePermissions(Templates)
                    HttpContext.Current.Session("AccessTemplates") = Templates
                End If
            Else
                ' Cached path. The session value is returned as stored, with no rebuild and no
                ' overrides applied again.
                Templates = HttpContext.Current.Session("AccessTemplates")
            End If
            ' Returns Nothing when no branch matched, for example a CompanyId that is Nothing. In
            ' that case nothing is cached, so the next call tries again.
            Return Templates
        End Get
    End Property

    ' Checks AccessTemplatePermission equals True else return false.
    Private Shared Function GetEffectivePermission(ByVal AccessTemplatePermission As Boolean, ByVal EmployeePermission As Boolean) As Boolean
        ' Works as a logical AND: (False, True) gives False, (True, False) gives False, and (True,
        ' True) gives True. An employee flag can narrow what the template allows but never widen
        ' it.
        If Not AccessTemplatePermission Then
            Return False
        Else
            Return EmployeePermission
        End If
    End Function
End Class
