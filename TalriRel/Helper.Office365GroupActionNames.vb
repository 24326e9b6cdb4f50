' Builds a list of localized display names for the members of the GroupActions enumeration. The
' single shared function walks every enum value and maps it to a text from the Resources.Content
' strings. When no mapping exists, it falls back to the member's own identifier, and it drops
' blank or "none" entries. No state is kept between calls, so each call rebuilds the list from the
' enum and whatever resource texts are resolved at that moment.
Imports System.Web
Imports System.Web.UI
Imports System.Net.Mail
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.BusinessObjects
Imports System.ComponentModel.DataAnnotations
Imports System.Security.Cryptography
Imports RendaVik.O365.DataModels
Imports RendaVik.O365.DataModels.Constants
Imports RendaVik.TalriRel.RemoteServer
Imports System.Web.Optimization
Imports System.Text.RegularExpressions.Regex

Partial Public Class Helper

    ''' <summary>
    ''' Returns one label per GroupActions value that passes the filter at the end of the loop, in
    ''' the order Enum.GetValues yields them. That order is sorted by underlying value. The result
    ''' is never Nothing: if the enum has no members, the result is an empty list. Labels are not
    ''' de-duplicated, so two actions whose resources hold the same text both appear.
    ''' </summary>
    Public Shared Function GetOffice365GroupActionTypeslstOfString() As List(Of String)
        ' Created up front so the function returns an empty list rather than Nothing when nothing
        ' is added.
        Dim grpActionTypes = New List(Of String)()
        Dim actionTypes As Array = Nothing
        ' GetValues gives the defined values boxed in an Array, one element per member name.
        actionTypes = System.Enum.GetValues(GetType(GroupActions))
        ' The guard only changes the outcome for an empty enumeration, where the loop is skipped
        ' and the empty list from above is returned.
        If Not actionTypes Is Nothing AndAlso actionTypes.Length > 0 Then
            ' Under late-bound conversion each boxed enum value becomes its numeric text, not its
            ' member name. The Case comparisons below therefore match that text numerically
            ' against each member, and CInt in Case Else can parse it back to an Integer.
            For Each action As String In actionTypes
                ' Reset on each pass. An unmatched value always takes the Case Else branch, so no
                ' label carries over from the previous iteration.
                Dim actionName As String = ""
                ' Cases are tested top to bottom and the first match wins. A member not listed
                ' here, including any newly added one, reaches Case Else and shows its identifier
                ' instead of a localized text.
                Select Case action
                    Case GroupActions.AddUser
                        actionName = Resources.Content.strAddUser
                    Case GroupActions.SetUserGeneralDetails
                        actionName = Resources.Content.strSetUserGeneralDetails
                    Case GroupActions.SetUserRoles
                        actionName = Resources.Content.strSetUserRoles
                    Case GroupActions.SetUserSignInStatus
                        actionName = Resources.Content.strSetUserSignInStatus
                    Case GroupActions.SetUserPassword
                        actionName = Resources.Content.strSetUserPassword
                    Case GroupActions.SetUserLicenses
                        actionName = Resources.Content.strSetUserLicenses
                    Case GroupActions.RemoveUser
                        actionName = Resources.Content.strRemoveUser
                    Case GroupActions.PurgeRemovedUser
                        actionName = Resources.Content.strPurgeRemovedUser
                    Case GroupActions.RestoreUser
                        actionName = Resources.Content.strRestoreUser
                    Case GroupActions.AddMailbox
                        actionName = Resources.Content.strAddMailbox
                    Case GroupActions.SetMailboxSettings
                        actionName = Resources.Content.strSetMailboxSettings
                    Case GroupActions.SetArchiveEnabledDisable
                        actionName = Resources.Content.strSetArchiveEnabledDisable
                    Case GroupActions.SetMailboxArchiveQuota
                        actionName = Resources.Content.strSetMailboxArchiveQuota
                    Case GroupActions.SetCASMailboxSettings
                        actionName = Resources.Content.strSetCASMailboxSettings
                    Case GroupActions.SetMailboxRegionalSettings
                        actionName = Resources.Content.strSetMailboxRegionalSettings
                    Case GroupActions.SetMailboxDelegates
                        actionName = Resources.Content.strSetMailboxDelegates
                    Case GroupActions.SetBookingOptions
                        actionName = Resources.Content.strSetBookingOptions
                    Case GroupActions.SynchronizeTenantDomainsLicensesPoliciesAndRoles
                        actionName = Resources.Content.strSyncTenantDomainsLicensesPoliciesAndRoles
                    Case GroupActions.AddGroup
                        actionName = Resources.Content.strAddGroup
                    Case GroupActions.SetGroupGeneralSettings
                        actionName = Resources.Content.strSetGroupGeneralSettings
                    Case GroupActions.SetGroupMembers
                        actionName = Resources.Content.strSetGroupMembers
                    Case GroupActions.SetTeamMembers
                        actionName = Resources.Content.StrSetTeamMembers
                    Case GroupActions.SetGroupOwners
                        actionName = Resources.Content.strSetGroupOwners
                    Case GroupActions.SetGroupMailDeliverySettings
                        actionName = Resources.Content.strSetGroupMailDeliverySettings
                    Case GroupActions.SetGroupMessageApprovalSettings
                        actionName = Resources.Content.strSetGroupMessageApprovalSettings
                    Case GroupActions.SetGroupDelegation
                        actionName = Resources.Content.strSetGroupDelegation
                    Case GroupActions.SetGroupEmailOptions
                        actionName = Resources.Content.strSetGroupEmailOptions
                    Case GroupActions.SynchronizeTenantLicenses
                        actionName = Resources.Content.strSyncTenantLicenses
                    Case GroupActions.SynchronizeUsersFromBackend
                        actionName = Resources.Content.strSyncUsersFromBackend
                    Case GroupActions.SynchronizeUserFromO365
                        actionName = Resources.Content.strSyncUserFromO365
                    Case GroupActions.SynchronizeMailboxesFromBackend
                        actionName = Resources.Content.strSyncMailboxesFromBackend
                    Case GroupActions.SynchronizeContactsFromBackend
                        actionName = Resources.Content.strSyncContactsFromBackend
                    Case GroupActions.SynchronizeGroupsFromBackend
                        actionName = Resources.Content.strSyncGroupsFromBackend
                    Case GroupActions.SetMailboxUMSettings
                        actionName = Resources.Content.strSetMailboxUMSettings
                    Case GroupActions.SynchronizeMailbox
                        actionName = Resources.Content.strSyncMailbox
                    Case GroupActions.RemoveMailbox
                        actionName = Resources.Content.strRemoveMailbox
                    Case GroupActions.SynchronizeSfBUser
                        actionName = Resources.Content.strSyncSfBUser
                    Case GroupActions.SetSfBUserSettings
                        actionName = Resources.Content.strSetSfBUserSettings
                    Case GroupActions.AddGroupMember
                        actionName = Resources.Content.strAddGroupMember
                    Case GroupActions.RemoveGroupMember
                        actionName = Resources.Content.strRemoveGroupMember
                    Case GroupActions.BulkDeleteGroup
                        actionName = Resources.Content.BulkDeleteGroupJobText
                    Case GroupActions.UserMemberOf
                        actionName = Resources.Content.UserMemberOf
                    Case GroupActions.RemoveContact
                        actionName = Resources.Content.RemoveContact
                    Case GroupActions.SynchronizeSfBUsersFromBackend
                        actionName = Resources.Content.SyncSFBUsersFromBackend
                    Case GroupActions.SetMailboxAutomaticReply
                        actionName = Resources.Content.SetMailboxAutomaticReply
                    Case GroupActions.SetMailboxCalendarPermission
                        actionName = Resources.Content.SetMailboxCalendarPermission
                    Case GroupActions.RemoveMailboxCalendarPermission
                        actionName = Resources.Content.RemoveMailboxCalendarPermission
                    Case GroupActions.UserGroupOperationAutoReplySettings
                        ' From here down, the resources are format templates, and removing the {0}
                        ' placeholder leaves a bare label. If a template read "Set {0} options",
                        ' the entry would become "Set  options": the doubled space is kept because
                        ' nothing trims the result. A template that resolved to Nothing would make
                        ' Replace throw here, unlike the plain assignments above, which just pass
                        ' Nothing on to the filter.
                        actionName = Resources.Content.StrUserGroupOperationAutoReplySettings.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationCalendarPermissions
                        actionName = Resources.Content.StrUserGroupOperationCalendarPermissions.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationAddEmailAliases
                        actionName = Resources.Content.StrUserGroupOperationAddEmailAliases.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationSetEmailForwarding
                        actionName = Resources.Content.StrUserGroupOperationSetEmailForwarding.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationSetGeneralInfo
                        actionName = Resources.Content.StrUserGroupOperationSetGeneralInfo.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationGrantPermissions
                        actionName = Resources.Content.StrUserGroupOperationGrantPermissions.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationSetGroupMembership
                        actionName = Resources.Content.StrUserGroupOperationSetGroupMembership.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationSetLitigationHold
                        actionName = Resources.Content.StrUserGroupOperationSetLitigationHold.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationMailboxGeneralSettings
                        actionName = Resources.Content.StrUserGroupOperationMailboxGeneralSettings.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationSetPermissionsAndLicenses
                        actionName = Resources.Content.StrUserGroupOperationSetPermissionsAndLicenses.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationRemovePermissions
                        actionName = Resources.Content.StrUserGroupOperationRemovePermissions.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationUnifiedMessaging
                        actionName = Resources.Content.StrUserGroupOperationUnifiedMessaging.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationArchiveSettings
                        actionName = Resources.Content.StrUserGroupOperationArchiveSettings.Replace("{0}", String.Empty)
                    Case GroupActions.UserGroupOperationUpdatePassword
                        actionName = Resources.Content.strUserGroupOperationUpdatePassword.Replace("{0}", String.Empty)
                    Case GroupActions.UpdateUser
                        actionName = Resources.Content.StrUpdateUser.Replace("{0}", String.Empty)
                    Case GroupActions.SetPasswordNeverExpires
                        actionName = Resources.Content.StrSetPasswordNeverExpires.Replace("{0}", String.Empty)
                    Case GroupActions.SynchronizeTenantLicensesWithDelay
                        actionName = Resources.Content.strSyncTenantLicensesWithDelay.Replace("{0}", String.Empty)
                    Case GroupActions.AddTenantDomain
                        actionName = Resources.Content.strAddTenantDomain.Replace("{0}", String.Empty)
                    Case GroupActions.UpdateSfBUserPolicies
                        actionName = Resources.Content.StrUpdateSfBUserPolicies.Replace("{0}", String.Empty)
                    Case Else
                        ' Fallback for values without a resource mapping. CInt turns the numeric
                        ' text back into an Integer, and GetName returns the matching member's
                        ' identifier. For example, a member named None with value 0 would give
                        ' "None", which the filter below then discards.
                        actionName = [Enum].GetName(GetType(GroupActions), CInt(action))
                End Select

                ' Skips empty labels and any label equal to "none" in any letter case. In VB
                ' string comparison Nothing equals "", so a resource that returns Nothing is
                ' skipped as well. AndAlso stops ToLower from being called on it.
                If actionName <> "" AndAlso actionName.ToLower() <> "none" Then
                    grpActionTypes.Add(actionName)
                End If
            Next
        End If
        ' The list holds the surviving labels in enum order.
        Return grpActionTypes
    End Function

End Class
