' Turns job action identifiers into localized display texts read from Resources.Content, with one
' reverse lookup and several forward lookups on the partial Helper class. The reverse lookup walks
' every GroupActions enum value, builds each one's display text, and returns a ListItem pairing
' the text with the value that produced the caller's text. Each forward lookup takes an integer
' action id for one product area and returns its resource text through a single Select Case,
' giving an empty string for ids it does not map. The functions are Shared, keep no state between
' calls and do not call each other, so any of them can be used alone and in any order.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json
Imports System.Web
Imports System.Security.Cryptography

Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels

Imports RendaVik.TalriRel.Utility
Imports System.Web.Script.Serialization

Partial Public Class Helper


#Region "For Office 365 Jobs"

    ''' <summary>
    ''' Finds the GroupActions value whose display text equals ItemTextP, so a text shown in the UI
    ''' can be turned back into an action id. Each enum value's text is rebuilt with the same
    ''' resource mapping used for display, then compared with the argument, and the first value that
    ''' matches ends the search.
    ''' </summary>
    Public Shared Function GetOffice365GroupActionTypesItemDetail(ItemTextP As String) As ListItem
        ' Starts as an empty ListItem, so a caller that passes a text matching no action gets an
        ' item with empty Text and Value rather than Nothing.
        Dim l As New ListItem
        ' Enum.GetValues returns the members sorted by their underlying value, so if two actions
        ' end up with the same text, the one with the lower value is found first and returned.
        Dim ValueArr = [Enum].GetValues(GetType(RendaVik.O365.DataModels.Constants.GroupActions))
        ' Without this guard an empty enum would reach the loop; with it the function falls
        ' straight through to returning the empty ListItem.
        If (Not ValueArr Is Nothing AndAlso ValueArr.Length > 0) Then
            ' Each boxed enum value is converted to a String here, and the Case Else branch passes
            ' CInt of that string back to Enum.GetName, so the loop depends on this string being
            ' the numeric form of the value.
            For Each ActionTypeId As String In ValueArr
                Dim Text As String = ""
                ' Compares the string form of the value with each GroupActions member in turn, and
                ' the first Case that matches sets Text. There is no fall-through between Cases.
                Select Case ActionTypeId
                    Case RendaVik.O365.DataModels.Constants.GroupActions.AddUser
                        Text = Resources.Content.strAddUser
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetUserGeneralDetails
                        Text = Resources.Content.strSetUserGeneralDetails
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetUserRoles
                        Text = Resources.Content.strSetUserRoles
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetUserSignInStatus
                        Text = Resources.Content.strSetUserSignInStatus
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetUserPassword
                        Text = Resources.Content.strSetUserPassword
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetUserLicenses
                        Text = Resources.Content.strSetUserLicenses
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RemoveUser
                        Text = Resources.Content.strRemoveUser
                    Case RendaVik.O365.DataModels.Constants.GroupActions.PurgeRemovedUser
                        Text = Resources.Content.strPurgeRemovedUser
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RestoreUser
                        Text = Resources.Content.strRestoreUser
                    Case RendaVik.O365.DataModels.Constants.GroupActions.AddMailbox
                        Text = Resources.Content.strAddMailbox
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxSettings
                        Text = Resources.Content.strSetMailboxSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetArchiveEnabledDisable
                        Text = Resources.Content.strSetArchiveEnabledDisable
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxArchiveQuota
                        Text = Resources.Content.strSetMailboxArchiveQuota
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetCASMailboxSettings
                        Text = Resources.Content.strSetCASMailboxSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxRegionalSettings
                        Text = Resources.Content.strSetMailboxRegionalSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxDelegates
                        Text = Resources.Content.strSetMailboxDelegates
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetBookingOptions
                        Text = Resources.Content.strSetBookingOptions
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeTenantDomainsLicensesPoliciesAndRoles
                        Text = Resources.Content.strSyncTenantDomainsLicensesPoliciesAndRoles
                    Case RendaVik.O365.DataModels.Constants.GroupActions.AddGroup
                        Text = Resources.Content.strAddGroup
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupGeneralSettings
                        Text = Resources.Content.strSetGroupGeneralSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupMembers
                        Text = Resources.Content.strSetGroupMembers
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetTeamMembers
                        Text = Resources.Content.StrSetTeamMembers
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupOwners
                        Text = Resources.Content.strSetGroupOwners
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupMailDeliverySettings
                        Text = Resources.Content.strSetGroupMailDeliverySettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupMessageApprovalSettings
                        Text = Resources.Content.strSetGroupMessageApprovalSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupDelegation
                        Text = Resources.Content.strSetGroupDelegation
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetGroupEmailOptions
                        Text = Resources.Content.strSetGroupEmailOptions
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeTenantLicenses
                        Text = Resources.Content.strSyncTenantLicenses
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeUsersFromBackend
                        Text = Resources.Content.strSyncUsersFromBackend
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeUserFromO365
                        Text = Resources.Content.strSyncUserFromO365
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeMailboxesFromBackend
                        Text = Resources.Content.strSyncMailboxesFromBackend
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeContactsFromBackend
                        Text = Resources.Content.strSyncContactsFromBackend
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeGroupsFromBackend
                        Text = Resources.Content.strSyncGroupsFromBackend
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxUMSettings
                        Text = Resources.Content.strSetMailboxUMSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeMailbox
                        Text = Resources.Content.strSyncMailbox
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RemoveMailbox
                        Text = Resources.Content.strRemoveMailbox
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeSfBUser
                        Text = Resources.Content.strSyncSfBUser
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetSfBUserSettings
                        Text = Resources.Content.strSetSfBUserSettings
                    Case RendaVik.O365.DataModels.Constants.GroupActions.AddGroupMember
                        Text = Resources.Content.strAddGroupMember
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RemoveGroupMember
                        Text = Resources.Content.strRemoveGroupMember
                    Case RendaVik.O365.DataModels.Constants.GroupActions.BulkDeleteGroup
                        Text = Resources.Content.BulkDeleteGroupJobText
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserMemberOf
                        Text = Resources.Content.UserMemberOf
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RemoveContact
                        Text = Resources.Content.RemoveContact
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeSfBUsersFromBackend
                        Text = Resources.Content.SyncSFBUsersFromBackend
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxAutomaticReply
                        Text = Resources.Content.SetMailboxAutomaticReply
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetMailboxCalendarPermission
                        Text = Resources.Content.SetMailboxCalendarPermission
                    Case RendaVik.O365.DataModels.Constants.GroupActions.RemoveMailboxCalendarPermission
                        Text = Resources.Content.RemoveMailboxCalendarPermission
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationAutoReplySettings
                        ' The user-group operation templates carry a "{0}" placeholder, and
                        ' Replace removes every occurrence of it without filling it in. A template
                        ' such as "Settings for {0}" becomes "Settings for " with the trailing
                        ' space kept, so the caller's text must include that space to match. Other
                        ' placeholders such as "{1}" would be left as they are.
                        Text = Resources.Content.StrUserGroupOperationAutoReplySettings.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationCalendarPermissions
                        Text = Resources.Content.StrUserGroupOperationCalendarPermissions.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationAddEmailAliases
                        Text = Resources.Content.StrUserGroupOperationAddEmailAliases.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationSetEmailForwarding
                        Text = Resources.Content.StrUserGroupOperationSetEmailForwarding.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationSetGeneralInfo
                        Text = Resources.Content.StrUserGroupOperationSetGeneralInfo.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationGrantPermissions
                        Text = Resources.Content.StrUserGroupOperationGrantPermissions.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationSetGroupMembership
                        Text = Resources.Content.StrUserGroupOperationSetGroupMembership.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationSetLitigationHold
                        Text = Resources.Content.StrUserGroupOperationSetLitigationHold.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationMailboxGeneralSettings
                        Text = Resources.Content.StrUserGroupOperationMailboxGeneralSettings.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationSetPermissionsAndLicenses
                        Text = Resources.Content.StrUserGroupOperationSetPermissionsAndLicenses.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationRemovePermissions
                        Text = Resources.Content.StrUserGroupOperationRemovePermissions.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationUnifiedMessaging
                        Text = Resources.Content.StrUserGroupOperationUnifiedMessaging.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationArchiveSettings
                        Text = Resources.Content.StrUserGroupOperationArchiveSettings.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UserGroupOperationUpdatePassword
                        Text = Resources.Content.strUserGroupOperationUpdatePassword.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UpdateUser
                        ' From here the single-action texts also have "{0}" removed, so they match
                        ' by the same rule as the user-group operations above, with any spaces
                        ' around the placeholder kept.
                        Text = Resources.Content.StrUpdateUser.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SetPasswordNeverExpires
                        Text = Resources.Content.StrSetPasswordNeverExpires.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.SynchronizeTenantLicensesWithDelay
                        Text = Resources.Content.strSyncTenantLicensesWithDelay.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.AddTenantDomain
                        Text = Resources.Content.strAddTenantDomain.Replace("{0}", String.Empty)
                    Case RendaVik.O365.DataModels.Constants.GroupActions.UpdateSfBUserPolicies
                        Text = Resources.Content.StrUpdateSfBUserPolicies.Replace("{0}", String.Empty)

                    ' Any GroupActions member without its own Case falls back to its enum member
                    ' name. Such actions can then only be matched when ItemTextP is exactly that
                    ' name, not a localized text.
                    Case Else
                        ' CInt turns the numeric string back into an integer so that Enum.GetName
                        ' can find the member name. If no member has that value, GetName returns
                        ' Nothing, and that text then compares equal to an empty ItemTextP.
                        Text = [Enum].GetName(GetType(RendaVik.O365.DataModels.Constants.GroupActions), CInt(ActionTypeId))
                End Select
                ' In Visual Basic, string equality treats Nothing and "" as equal, so a Nothing
                ' argument matches the first action whose text is empty. A non-empty argument
                ' needs an exact match with the text built above.
                If (Text = ItemTextP) Then
                    ' Text becomes the display text and Value becomes the string form of the enum
                    ' value. For example, a matched action with underlying value 3 gives Value
                    ' "3". Exit For stops the search, so later actions with the same text are
                    ' never considered.
                    l = New ListItem(Text, ActionTypeId)
                    Exit For
                End If
            Next
        End If
        ' The result is either the matched item or the empty one created at the top, never
        ' Nothing, so callers can check for an empty Value to detect "not found".
        Return l
    End Function


#End Region

#Region "Resources Methods"
    ''' <summary>
    ''' Return Activity Text Resource by Action Id 
    ''' </summary>
    Public Shared Function GetLyncJobResourceText(ByVal ActionTypeId As Integer) As String
        ' Stays empty when no Case matches or when the matching Case has no statement, so an
        ' unknown or unlabelled id gives "" rather than an exception.
        Dim Text As String = ""
        ' Select Case runs only the first Case whose value equals ActionTypeId. A second Case with
        ' the same value would never be reached, so a new id should be checked against the
        ' existing constants before it is added.
        Select Case ActionTypeId
            Case Constants.Scheduler_Lync_Sync_User
                Text = Resources.Content.GroupJobs001
            Case Constants.Scheduler_Lync_Add_User
                Text = Resources.Content.GroupJobs002
            Case Constants.Scheduler_Lync_Update_User
                Text = Resources.Content.GroupJobs003
            Case Constants.Scheduler_Lync_Enable_Users
                Text = Resources.Content.GroupJobs004
            Case Constants.Scheduler_Lync_Disable_Users
                Text = Resources.Content.GroupJobs005
            ' The pre-send action uses the same text as adding a user (GroupJobs002), so the two
            ' actions look the same wherever this text is shown.
            Case Constants.Scheduler_Lync_PreSend_User
                Text = Resources.Content.GroupJobs002
            Case Constants.Scheduler_Lync_PreSend_User_Password_Change
                Text = Resources.Content.GroupJobs006
            ' This Case has no statement, and Visual Basic does not fall through to the next Case.
            ' A reset-password id therefore returns "" rather than the Remove_User text on the
            ' following line.
            Case Constants.Scheduler_Lync_Reset_Password
            Case Constants.Scheduler_Lync_Remove_User
                Text = Resources.Content.GroupJobs007
            Case Constants.Scheduler_Lync_Set_SfB_Permissions
                Text = Resources.Content.GroupJobs008
            Case Constants.Scheduler_Lync_Release_SfB_Permissions
                Text = Resources.Content.GroupJobs009
            Case Constants.Scheduler_Lync_Sync_SfB_Users
                Text = Resources.Content.GroupJobs010
            ' The literal 12 is matched directly instead of through a named constant. If any
            ' constant tested above also equals 12, that earlier Case takes the id and
            ' GroupJobs011 is not returned for it.
            Case 12
                Text = Resources.Content.GroupJobs011
            Case Constants.Scheduler_Lync_Update_PhoneNumber
                Text = Resources.Content.GroupJobs074
            Case Constants.Scheduler_Lync_Update_LineUri
                Text = Resources.Content.GroupJobs076
        End Select
        Return Text
    End Function
    ''' <summary>
    ''' Maps a CRM scheduler action id to its resource text using the same first-match Select Case
    ''' pattern. Ids that are not listed, and listed ids that have no statement, return an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetCRMJobResourceText(ByVal ActionTypeId As Integer) As String
        Dim Text As String = ""
        Select Case ActionTypeId
            Case Constants.Scheduler_CRM_Sync_User
                Text = Resources.Content.GroupJobs012
            Case Constants.Scheduler_CRM_Add_User
                Text = Resources.Content.GroupJobs013
            Case Constants.Scheduler_CRM_Update_User
                Text = Resources.Content.GroupJobs014
            Case Constants.Scheduler_CRM_Enable_Users
                Text = Resources.Content.GroupJobs015
            Case Constants.Scheduler_CRM_Disable_Users
                Text = Resources.Content.GroupJobs016
            ' PreSend_User has no statement, so it returns "" and does not take the Remove_User
            ' text below. Only Remove_User itself yields GroupJobs017.
            Case Constants.Scheduler_CRM_PreSend_User
            Case Constants.Scheduler_CRM_Remove_User
                Text = Resources.Content.GroupJobs017
            Case Constants.Scheduler_CRM_Remove_ER
                Text = Resources.Content.GroupJobs018
        End Select
        Return Text
    End Function
    ''' <summary>
    ''' Maps a SharePoint scheduler action id to text. Only sync, add, update, enable and disable
    ''' give a resource string, and every other id returns an empty string.
    ''' </summary>
    Public Shared Function GetSharePointJobResourceText(ByVal ActionTypeId As Integer) As String
        Dim Text As String = ""
        Select Case ActionTypeId
            Case Constants.Scheduler_SharePoint_Sync_User
                Text = Resources.Content.GroupJobs019
            Case Constants.Scheduler_SharePoint_Add_User
                Text = Resources.Content.GroupJobs020
            Case Constants.Scheduler_SharePoint_Update_User
                Text = Resources.Content.GroupJobs021
            Case Constants.Scheduler_SharePoint_Enable_Users
                Text = Resources.Content.GroupJobs022
            Case Constants.Scheduler_SharePoint_Disable_Users
                Text = Resources.Content.GroupJobs023
            ' Both PreSend_User and Remove_User are listed but have no statements, so they return
            ' "" just like an id that is not listed at all.
            Case Constants.Scheduler_SharePoint_PreSend_User
            Case Constants.Scheduler_SharePoint_Remove_User
        End Select
        Return Text
    End Function
    ''' <summary>
    ''' Maps the two VPS scheduler actions to text, and any other id gives an empty string. The
    ''' VMware mapping action uses a strSet resource rather than a GroupJobs one.
    ''' </summary>
    Public Shared Function GetVPSJobResourceText(ByVal ActionTypeId As Integer) As String
        Dim Text As String = ""
        Select Case ActionTypeId
            Case Constants.Scheduler_VPS_Sync_Server
                Text = Resources.Content.GroupJobs024
            Case Constants.Scheduler_VPS_Save_VMware_Mapping
                Text = Resources.Content.strSetVMServerMapping
        End Select
        Return Text
    End Function
    ''' <summary>
    ''' Maps phone-extension actions to text. The UserPhoneExt actions and the DirSynch actions
    ''' share the same three resources, so assign, update and release read the same whichever family
    ''' started the job.
    ''' </summary>
    Public Shared Function GetSIPJobResourceText(ByVal ActionTypeId As Integer) As String
        Dim Text As String = ""
        Select Case ActionTypeId
            Case Constants.Scheduler_UserPhoneExt_Add_User
                Text = Resources.Content.strAssignPhoneExtension
            Case Constants.Scheduler_UserPhoneExt_Update_User
                Text = Resources.Content.strUpdatePhoneExtension
            Case Constants.Scheduler_UserPhoneExt_Remove_User
                Text = Resources.Content.strReleaseAssignment
            ' The DirSynch ids repeat the texts used by the UserPhoneExt ids above. If a DirSynch
            ' constant had the same value as a UserPhoneExt one, the UserPhoneExt Case would match
            ' first.
            Case Constants.Scheduler_DirSynch_Add_User
                Text = Resources.Content.strAssignPhoneExtension
            Case Constants.Scheduler_DirSynch_Update_User
                Text = Resources.Content.strUpdatePhoneExtension
            Case Constants.Scheduler_DirSynch_Remove_User
                Text = Resources.Content.strReleaseAssignment
        End Select
        Return Text
    End Function
    ''' <summary>
    ''' Maps an Exchange scheduler action id to its resource text. This is the largest mapping here;
    ''' it mixes named constants with the bare literals 46, 47, 48 and 62, and some ids share a
    ''' resource. The first Case that equals the id decides the result, and the explicit Case Else
    ''' returns "" for anything that is not listed.
    ''' </summary>
    Public Shared Function GetExchangeJobResourceText(ByVal ActionTypeId As Integer) As String
        Dim Text As String = ""
        Select Case ActionTypeId
            Case Constants.Scheduler_Exchange_Sync_User
                Text = Resources.Content.GroupJobs025
            Case Constants.Scheduler_Exchange_Add_User
                Text = Resources.Content.GroupJobs026
            Case Constants.Scheduler_Exchange_Update_User
                Text = Resources.Content.GroupJobs027
            Case Constants.Scheduler_Exchange_Enable_Users
                Text = Resources.Content.GroupJobs028
            Case Constants.Scheduler_Exchange_Disable_Users
                Text = Resources.Content.GroupJobs029
            Case Constants.Scheduler_Exchange_Send_ExchangeCredentials
                Text = Resources.Content.GroupJobs030
            ' The PreSend_User id returns the permanent-delete-mailbox text rather than a pre-send
            ' text, so this is the string shown for that action.
            Case Constants.Scheduler_Exchange_PreSend_User
                Text = Resources.Content.strPermanentDeleteMailbox
            Case Constants.Scheduler_Exchange_UpdateUser
                Text = Resources.Content.GroupJobs032
            Case Constants.Scheduler_Exchange_Update_Mailbox
                Text = Resources.Content.GroupJobs033
            Case Constants.Scheduler_Exchange_Add_Mailbox
                Text = Resources.Content.GroupJobs034
            Case Constants.Scheduler_Exchange_Sync_Mailboxes
                Text = Resources.Content.GroupJobs035
            Case Constants.Scheduler_Exchange_Set_Mailbox_Archive
                Text = Resources.Content.GroupJobs036
            Case Constants.Scheduler_Exchange_Set_Mailbox_Quota
                Text = Resources.Content.GroupJobs037
            Case Constants.Scheduler_Exchange_Set_CAS_Mailbox
                Text = Resources.Content.GroupJobs038
            Case Constants.Scheduler_Exchange_Set_MailboxRegionalConfiguration
                Text = Resources.Content.GroupJobs039
            Case Constants.Scheduler_Exchange_Set_MailboxUMSettings
                Text = Resources.Content.GroupJobs040
            Case Constants.Scheduler_Exchange_Sync_Mailbox
                Text = Resources.Content.GroupJobs041
            Case Constants.Scheduler_Exchange_Remove_Mailbox
                Text = Resources.Content.GroupJobs042
            Case Constants.Scheduler_Exchange_Sync_ResourceMailbox
                Text = Resources.Content.GroupJobs043
            Case Constants.Scheduler_Exchange_Create_User_Group
                Text = Resources.Content.GroupJobs044
            Case Constants.Scheduler_Exchange_Update_User_Group
                Text = Resources.Content.GroupJobs045
            Case Constants.Scheduler_Exchange_Add_User_Group_Member
                Text = Resources.Content.GroupJobs046
            Case Constants.Scheduler_Exchange_Remove_User_Group_Member
                Text = Resources.Content.GroupJobs047
            Case Constants.Scheduler_Exchange_Sync_User_Groups
                Text = Resources.Content.GroupJobs048
            Case Constants.Scheduler_Exchange_Sync_Contacts
                Text = Resources.Content.GroupJobs049
            Case Constants.Scheduler_Exchange_Add_Contact
                Text = Resources.Content.GroupJobs050
            ' A comma-separated Case matches when the id equals either value, so both
            ' Remove_Contact and the literal 47 produce GroupJobs051.
            Case Constants.Scheduler_Exchange_Remove_Contact, 47
                Text = Resources.Content.GroupJobs051
            Case Constants.Scheduler_Exchange_Update_Contact
                Text = Resources.Content.GroupJobs052
            Case Constants.Scheduler_Exchange_Set_CalendarProcessing
                Text = Resources.Content.GroupJobs053
            Case Constants.Scheduler_Exchange_Set_MailboxFolderPermission
                Text = Resources.Content.GroupJobs054
            ' MailboxPermission, MailboxSendAs and MailboxFullAccess have no statements, so these
            ' three ids return "". GroupJobs055 is returned only for the OOF mailbox setting on
            ' the line after them.
            Case Constants.Scheduler_Exchange_Set_MailboxPermission
            Case Constants.Scheduler_Exchange_Set_MailboxSendAs
            Case Constants.Scheduler_Exchange_Set_MailboxFullAccess
            Case Constants.Scheduler_Exchange_Set_OOFMailboxSetting
                Text = Resources.Content.GroupJobs055
            Case Constants.Scheduler_Exchange_Set_GroupOOFMailboxSetting
                Text = Resources.Content.GroupJobs056
            Case Constants.Scheduler_Exchange_Set_CASMailboxPop3Imap4
                Text = Resources.Content.GroupJobs057
            Case Constants.Scheduler_Exchange_Set_MailboxContentConfig
                Text = Resources.Content.GroupJobs058
            Case Constants.Scheduler_Exchange_Set_CASMailboxEmailAddress
                Text = Resources.Content.GroupJobs059
            Case Constants.Scheduler_Exchange_Set_SendAsPermission
                Text = Resources.Content.GroupJobs060
            Case Constants.Scheduler_Exchange_Remove_SendAsPermission
                Text = Resources.Content.GroupJobs061
            Case Constants.Scheduler_Exchange_Update_DistributionGroup
                Text = Resources.Content.GroupJobs062
            ' The literal 48 shares GroupJobs063 with Add_DistributionGroup_Member through the
            ' Case list. As with every literal here, a named constant with the same value earlier
            ' in the Select would take the id first.
            Case Constants.Scheduler_Exchange_Add_DistributionGroup_Member, 48
                Text = Resources.Content.GroupJobs063
            Case Constants.Scheduler_Exchange_Remove_DistributionGroup_Member
                Text = Resources.Content.GroupJobs064
            Case Constants.Scheduler_Exchange_Set_MailboxAutoReplyConfiguration
                Text = Resources.Content.GroupJobs065
            Case Constants.Scheduler_Exchange_Set_CalendarFolderPermission
                Text = Resources.Content.GroupJobs066
            Case Constants.Scheduler_Exchange_Set_DistributionGroup
                Text = Resources.Content.GroupJobs067
            ' The literal 46 is matched on its own and maps to GroupJobs075.
            Case 46
                Text = Resources.Content.GroupJobs075
            Case Constants.Scheduler_Exchange_Enable_InPlaceHold_Mailbox
                Text = Resources.Content.strEnableInPlaceHoldMBox
            Case Constants.Scheduler_Exchange_Disable_InPlaceHold_Mailbox
                Text = Resources.Content.strDisableInPlaceHoldMBox
            Case Constants.Scheduler_Exchange_Export_Mailbox_PST
                Text = Resources.Content.ExportMBPST
            Case Constants.Scheduler_Exchange_Set_Calendar_BookingOptions
                Text = Resources.Content.strSetBookingOptionsParameters
            Case Constants.Scheduler_Exchange_Update_DistributionList_Member
                Text = Resources.Content.strDistributionListUpdate
            Case Constants.Scheduler_Exchange_Enable_Mailbox_Audit
                Text = Resources.Content.strMailBoxEnableAudit
            Case Constants.Scheduler_Exchange_Disable_Mailbox_Audit
                Text = Resources.Content.strMailBoxDisableAudit
            Case Constants.Scheduler_Exchange_Add_Contact_Member_to_Distribution_List
                Text = Resources.Content.strDL_ContactMember
            Case Constants.Scheduler_Exchange_Add_DL_Member_to_Distribution_List
                Text = Resources.Content.strDL_DLMember
            Case Constants.Scheduler_Exchange_Add_SOB_to_DL
                Text = Resources.Content.strAddSOBinDL
            Case Constants.Scheduler_Exchange_Remove_SOB_from_DL
                Text = Resources.Content.strRemoveSOBinDL
            ' The literal 62 returns the same text as Disable_InPlaceHold_Mailbox, so both ids
            ' read identically in the UI.
            Case 62
                Text = Resources.Content.strDisableInPlaceHoldMBox
            Case Constants.Scheduler_Exchange_Import_Mailbox_PST
                Text = Resources.Content.ImportMBPST
            Case Constants.Scheduler_Exchange_Soft_Delete_Mailbox
                Text = Resources.Content.strSoftDeleteMailbox
            Case Constants.Scheduler_Exchange_Restore_Soft_Deleted_Mailbox
                Text = Resources.Content.strRestoreSoftDeletedMailbox
            Case Constants.Scheduler_Exchange_UpdateMembers_Using_CSV
                Text = Resources.Content.strUpdateMembersUsingCSVFor
            Case Constants.Scheduler_Exchange_Connect_Mailbox
                Text = Resources.Content.strConnectMailbox
            Case Constants.Scheduler_Exchange_Convert_MailboxType
                Text = Resources.Content.StrConvertMailboxType

            Case Constants.Scheduler_Exchange_Set_OWAMailboxPolicy
                Text = Resources.Content.MailBox_Set_OWAMailboxPolicy

            ' Sets the empty string explicitly for unlisted ids. This gives the same result as
            ' leaving Text at its initial value, matching the other lookups in this file.
            Case Else
                Text = ""
        End Select
        ' Callers always receive a non-Nothing string: either the resource text or "". They cannot
        ' tell an unknown id apart from a listed id whose Case has no statement.
        Return Text
    End Function
#End Region
End Class
