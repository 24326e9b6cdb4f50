Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Configuration
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.BusinessObjects
Imports Newtonsoft
Imports RendaVik.O365.DataModels.Constants
Imports RendaVik.TalriRel.DataModels.AD
Imports obout_Editor
Imports RendaVik.TalriRel.DataModels

Partial Public Class Helper


#Region "Common"

#Region "TalriRel.Web.UI Functions"


    ''' <summary>
    ''' Builds one ListItem per GroupActions member that has a label. The text is the localized
    ''' label and the value is the member's number as text. A new enum member appears only if it
    ''' gets a Case here or a resource key equal to its name.
    ''' </summary>
    Public Shared Function GetOffice365GroupActionTypes() As List(Of ListItem)

        ' A new list is built on each call, so a caller can bind it, sort it or add entries
        ' without changing what other callers receive. It is returned empty rather than Nothing
        ' when no member qualifies.
        Dim lstGroupActions As New List(Of ListItem)

        ' Starting at Nothing is only a placeholder: the value is replaced on the next statement.
        ' The Nothing check below guards against that result from GetValues, alongside the
        ' empty-array case.
        Dim arrActionTypeList As Array = Nothing
        ' Enum.GetValues returns members sorted by their numeric value, so the drop-down follows
        ' that order, not the order of the Case lines below.
        arrActionTypeList = [Enum].GetValues(GetType(GroupActions))

        ' For an enum with no members, the loop is skipped and an empty list is returned.
        If Not arrActionTypeList Is Nothing AndAlso arrActionTypeList.Length > 0 Then
            ' The loop variable turns each boxed enum value into its numeric text, for example "1"
            ' rather than the member name. Keeping it as text lets the same variable become the
            ' ListItem value later. The Case labels and CInt below turn it back into a number.
            For Each oActionType As String In arrActionTypeList
                ' Every branch of the Select Case assigns this variable, so the empty start value
                ' only serves as a default. The check after the Select treats an empty label the
                ' same as a missing one, and both keep the action out of the list.
                Dim strActionName As String = ""
                ' Each Case compares the text with an Integer label, so the text is converted to a
                ' number first, and "19" matches Case 19. A value with no matching Case goes to
                ' the name-based lookup in Case Else. That lookup leaves the action out unless a
                ' resource has the member's name as its key, so deleting a Case here can silently
                ' hide an item.
                Select Case oActionType
                    ' These cases exist because their resource keys differ from the enum member
                    ' names. Any value not listed falls through to the name-based lookup in Case
                    ' Else.
                    Case 1
                        ' Each Case reads a strongly typed property of Resources.Content. It draws
                        ' on the same resource set that Case Else queries through ResourceManager,
                        ' so both paths give labels in the current UI culture. A renamed or
                        ' deleted resource key breaks the build at its Case. It does not quietly
                        ' drop the item as the Case Else path would.
                        strActionName = Resources.Content.strAddUser
                    Case 2
                        strActionName = Resources.Content.strSetUserGeneralDetails
                    Case 3
                        strActionName = Resources.Content.strSetUserRoles
                    Case 4
                        strActionName = Resources.Content.strSetUserSignInStatus
                    Case 5
                        strActionName = Resources.Content.strSetUserPassword
                    Case 6
                        strActionName = Resources.Content.strSetUserLicenses
                    Case 7
                        strActionName = Resources.Content.strRemoveUser
                    Case 8
                        strActionName = Resources.Content.strPurgeRemovedUser
                    Case 9
                        strActionName = Resources.Content.strRestoreUser
                    Case 10
                        strActionName = Resources.Content.strAddMailbox
                    Case 11
                        strActionName = Resources.Content.strSetMailboxSettings
                    Case 12
                        strActionName = Resources.Content.strSetArchiveEnabledDisable
                    Case 13
                        strActionName = Resources.Content.strSetMailboxArchiveQuota
                    Case 14
                        strActionName = Resources.Content.strSetCASMailboxSettings
                    Case 15
                        strActionName = Resources.Content.strSetMailboxRegionalSettings
                    Case 16
                        strActionName = Resources.Content.strSetMailboxDelegates
                    Case 17
                        strActionName = Resources.Content.strSetBookingOptions

                    Case 18
                        strActionName = Resources.Content.strSyncTenantDomainsLicensesPoliciesAndRoles
                    Case 19
                        strActionName = Resources.Content.strAddGroup
                    Case 20
                        strActionName = Resources.Content.strSetGroupGeneralSettings
                    Case 21
                        strActionName = Resources.Content.strSetGroupMembers
                    ' Where a Case sits in this block does not affect list order. Only the enum
                    ' value decides it.
                    Case 88
                        strActionName = Resources.Content.StrSetTeamMembers
                    Case 22
                        strActionName = Resources.Content.strSetGroupOwners
                    Case 23
                        strActionName = Resources.Content.strSetGroupMailDeliverySettings
                    Case 24
                        strActionName = Resources.Content.strSetGroupMessageApprovalSettings
                    Case 25
                        strActionName = Resources.Content.strSetGroupDelegation
                    Case 26
                        strActionName = Resources.Content.strSetGroupEmailOptions
                    Case 27
                        strActionName = Resources.Content.strSyncTenantLicenses
                    Case 28
                        strActionName = Resources.Content.strSyncUsersFromBackend
                    Case 67
                        strActionName = Resources.Content.strSyncUserFromO365
                    Case 29
                        strActionName = Resources.Content.strSyncMailboxesFromBackend
                    Case 31
                        strActionName = Resources.Content.strSyncContactsFromBackend
                    Case 32
                        strActionName = Resources.Content.strSyncGroupsFromBackend
                    Case 33
                        strActionName = Resources.Content.strSetMailboxUMSettings
                    Case 34
                        strActionName = Resources.Content.strSyncMailbox
                    Case 35
                        strActionName = Resources.Content.strRemoveMailbox
                    Case 36
                        strActionName = Resources.Content.strSyncSfBUser
                    Case 37
                        strActionName = Resources.Content.strSetSfBUserSettings
                    Case 38
                        strActionName = Resources.Content.strAddGroupMember
                    Case 39
                        strActionName = Resources.Content.strRemoveGroupMember
                    Case 41
                        ' Cases 40 to 45 read resource keys that have no str prefix. The key named
                        ' in each Case is the only link between a value and its label, so the key
                        ' and the enum member name need not match on this path.
                        strActionName = Resources.Content.BulkDeleteGroupJobText
                    Case 42
                        strActionName = Resources.Content.UserMemberOf
                    Case 40
                        strActionName = Resources.Content.RemoveContact
                    Case 30
                        strActionName = Resources.Content.SyncSFBUsersFromBackend
                    Case 43
                        strActionName = Resources.Content.SetMailboxAutomaticReply
                    Case 44
                        strActionName = Resources.Content.SetMailboxCalendarPermission
                    Case 45
                        strActionName = Resources.Content.RemoveMailboxCalendarPermission
                    Case 46
                        ' These labels are passed through Replace to strip a {0} placeholder,
                        ' leaving only the words around it. A template "X {0}" becomes "X " with
                        ' its trailing space kept. The same Replace runs again when the item is
                        ' added, so a label without a placeholder passes through both calls
                        ' unchanged.
                        strActionName = Resources.Content.StrUserGroupOperationAutoReplySettings.Replace("{0}", String.Empty)
                    Case 47
                        strActionName = Resources.Content.StrUserGroupOperationCalendarPermissions.Replace("{0}", String.Empty)

                    Case 48
                        ' Cases 48 to 60 and 66 follow the same template pattern. Case 66 sits
                        ' after 58 in the code, but its item lands between 65 and 67 in the list
                        ' because list order follows the value.
                        strActionName = Resources.Content.StrUserGroupOperationAddEmailAliases.Replace("{0}", String.Empty)
                    Case 49
                        strActionName = Resources.Content.StrUserGroupOperationSetEmailForwarding.Replace("{0}", String.Empty)
                    Case 50
                        strActionName = Resources.Content.StrUserGroupOperationSetGeneralInfo.Replace("{0}", String.Empty)
                    Case 51
                        strActionName = Resources.Content.StrUserGroupOperationGrantPermissions.Replace("{0}", String.Empty)
                    Case 52
                        strActionName = Resources.Content.StrUserGroupOperationSetGroupMembership.Replace("{0}", String.Empty)
                    Case 53
                        strActionName = Resources.Content.StrUserGroupOperationSetLitigationHold.Replace("{0}", String.Empty)
                    Case 54
                        strActionName = Resources.Content.StrUserGroupOperationMailboxGeneralSettings.Replace("{0}", String.Empty)
                    Case 55
                        strActionName = Resources.Content.StrUserGroupOperationSetPermissionsAndLicenses.Replace("{0}", String.Empty)
                    Case 56
                        strActionName = Resources.Content.StrUserGroupOperationRemovePermissions.Replace("{0}", String.Empty)
                    Case 57
                        strActionName = Resources.Content.StrUserGroupOperationUnifiedMessaging.Replace("{0}", String.Empty)
                    Case 58
                        strActionName = Resources.Content.StrUserGroupOperationArchiveSettings.Replace("{0}", String.Empty)
                    Case 66
                        strActionName = Resources.Content.strUserGroupOperationUpdatePassword.Replace("{0}", String.Empty)
                    Case 59
                        strActionName = Resources.Content.StrUpdateUser.Replace("{0}", String.Empty)
                    Case 60
                        strActionName = Resources.Content.StrSetPasswordNeverExpires.Replace("{0}", String.Empty)

                    Case 63
                        ' Cases 63, 65 and 68 also strip a placeholder. If the label has none,
                        ' Replace returns it unchanged, so the call is harmless either way.
                        strActionName = Resources.Content.strSyncTenantLicensesWithDelay.Replace("{0}", String.Empty)
                    Case 65
                        strActionName = Resources.Content.strAddTenantDomain.Replace("{0}", String.Empty)
                    Case 68
                        strActionName = Resources.Content.StrUpdateSfBUserPolicies.Replace("{0}", String.Empty)

                    ' Plain labels with no placeholder, so no Replace is needed.
                    Case 75
                        strActionName = Resources.Content.SuspendCSPSub

                    Case 69
                        ' Values 69, 76 and 77 are not consecutive, so these add, update and
                        ' remove labels do not sit together in the list. In ascending value order
                        ' they come out as 69, then 70, 74 and 75 in between, then 76 and 77, with
                        ' 78 after them.
                        strActionName = Resources.Content.strAddSPUser
                    Case 76
                        strActionName = Resources.Content.strUpdateSPUser
                    Case 77
                        strActionName = Resources.Content.strRemoveSPUser

                    Case 70
                        strActionName = Resources.Content.strAddSPGroup
                    Case 74
                        strActionName = Resources.Content.strUpdateSPGroup
                    Case 78
                        strActionName = Resources.Content.strRemoveSPGroup

                    Case 81
                        ' Cases 81 to 84 are consecutive, so these four report labels appear
                        ' together in the list, after 78 and before 88. Any members with values 79
                        ' or 80 would sit between them and 78, if they get a label through Case
                        ' Else.
                        strActionName = Resources.Content.strGenerateUsersReport
                    Case 82
                        strActionName = Resources.Content.strGenerateMailboxPermissionsReport
                    Case 83
                        strActionName = Resources.Content.strGenerateMailboxFeaturesReport
                    Case 84
                        strActionName = Resources.Content.strGenerateGroupsReport

                    ' This branch is the only path that can assign Nothing, which happens when
                    ' GetString finds no resource for the member name. The check after the Select
                    ' covers that result as well as an empty label.
                    Case Else
                        ' Uses the enum member name as the resource key, for example a member
                        ' named Foo is looked up under "Foo". If no resource has that key,
                        ' GetString returns Nothing and the check below leaves the action out of
                        ' the list.
                        strActionName = Resources.Content.ResourceManager.GetString([Enum].GetName(GetType(GroupActions), CInt(oActionType)))
                End Select

                ' Skips actions whose label is missing or empty, so unlabeled enum members never
                ' reach the drop-down.
                If strActionName <> Nothing And strActionName <> "" Then
                    ' The text goes through Replace again because labels from Case Else were never
                    ' stripped above. For labels already stripped in their Case, this call changes
                    ' nothing. The value is the numeric text from the loop, so a selected item's
                    ' Value can be turned back into a GroupActions member with CInt, then mapped
                    ' with Enum.ToObject or a cast.
                    lstGroupActions.Add(New ListItem(strActionName.Replace("{0}", String.Empty), oActionType))
                End If
            Next
        End If

        ' Items come back in ascending enum value, holding only members that ended up with a
        ' non-empty label. An empty list means either the enum had no members or none of them got
        ' a label, and callers cannot tell these cases apart from the result.
        Return lstGroupActions
    End Function

#End Region

#End Region


End Class
