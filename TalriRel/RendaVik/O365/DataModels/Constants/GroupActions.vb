Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' The Microsoft 365 group actions (jobs) the panel runs on a tenant's users, mailboxes, groups,
    ''' SharePoint sites and Teams. The value is the job's action type id, stored with the job and used
    ''' as the drop-down value of the action lists, which list the members in value order
    ''' (Helper.GetOffice365GroupActionTypes names most of them by number), each action once. 61, 62 and
    ''' 64 are not used.
    ''' </summary>
    Public Enum GroupActions
        ''' <summary>
        ''' Each number is stored with its job, so a member's value must stay as it is and must not
        ''' go to another action, or stored jobs would read as a different action. A new action
        ''' needs a number no member uses; the highest is 90.
        ''' </summary>
        AddUser = 1
        SetUserGeneralDetails = 2
        SetUserRoles = 3
        SetUserSignInStatus = 4
        SetUserPassword = 5
        SetUserLicenses = 6
        RemoveUser = 7
        PurgeRemovedUser = 8
        RestoreUser = 9
        AddMailbox = 10
        SetMailboxSettings = 11
        SetArchiveEnabledDisable = 12
        SetMailboxArchiveQuota = 13
        SetCASMailboxSettings = 14
        SetMailboxRegionalSettings = 15
        SetMailboxDelegates = 16
        SetBookingOptions = 17
        SynchronizeTenantDomainsLicensesPoliciesAndRoles = 18
        AddGroup = 19
        SetGroupGeneralSettings = 20
        SetGroupMembers = 21
        SetGroupOwners = 22
        SetGroupMailDeliverySettings = 23
        SetGroupMessageApprovalSettings = 24
        SetGroupDelegation = 25
        SetGroupEmailOptions = 26
        ''' <summary>
        ''' SynchronizeTenantLicenses (27) and SynchronizeTenantLicensesWithDelay (63) are separate
        ''' ids, so a job of either is told apart by its number alone.
        ''' </summary>
        SynchronizeTenantLicenses = 27
        SynchronizeUsersFromBackend = 28
        SynchronizeMailboxesFromBackend = 29
        SynchronizeSfBUsersFromBackend = 30
        SynchronizeContactsFromBackend = 31
        SynchronizeGroupsFromBackend = 32
        SetMailboxUMSettings = 33
        SynchronizeMailbox = 34
        RemoveMailbox = 35
        SynchronizeSfBUser = 36
        SetSfBUserSettings = 37
        AddGroupMember = 38
        RemoveGroupMember = 39
        RemoveContact = 40
        BulkDeleteGroup = 41
        UserMemberOf = 42
        SetMailboxAutomaticReply = 43
        SetMailboxCalendarPermission = 44
        RemoveMailboxCalendarPermission = 45
        ''' <summary>
        ''' The UserGroupOperation members take 46 to 58, and UserGroupOperationUpdatePassword takes
        ''' 66, so a test for the range 46–58 alone would miss that one.
        ''' </summary>
        UserGroupOperationAutoReplySettings = 46
        UserGroupOperationCalendarPermissions = 47
        UserGroupOperationAddEmailAliases = 48
        UserGroupOperationSetEmailForwarding = 49
        UserGroupOperationSetGeneralInfo = 50
        UserGroupOperationGrantPermissions = 51
        UserGroupOperationSetGroupMembership = 52
        UserGroupOperationSetLitigationHold = 53
        UserGroupOperationMailboxGeneralSettings = 54
        UserGroupOperationSetPermissionsAndLicenses = 55
        UserGroupOperationRemovePermissions = 56
        UserGroupOperationUnifiedMessaging = 57
        UserGroupOperationArchiveSettings = 58
        UpdateUser = 59
        SetPasswordNeverExpires = 60
        ''' <summary>
        ''' Value order puts 63 directly after 60 and before AddTenantDomain (65) in the action
        ''' lists.
        ''' </summary>
        SynchronizeTenantLicensesWithDelay = 63
        AddTenantDomain = 65
        UserGroupOperationUpdatePassword = 66
        SynchronizeUserFromO365 = 67
        UpdateSfBUserPolicies = 68
        ''' <summary>
        ''' The SP members run from 69 to 79 with SuspendCSPSub at 75 among them, so they are not
        ''' one unbroken block of numbers.
        ''' </summary>
        AddSPUser = 69
        AddSPGroup = 70
        AddSPSite = 71
        UpdateSPSite = 72
        RemoveSPSite = 73
        UpdateSPGroup = 74
        SuspendCSPSub = 75
        UpdateSPUser = 76
        RemoveSPUser = 77
        RemoveSPGroup = 78
        SynchronizeSingleSPSite = 79
        AddTeam = 80
        ''' <summary>
        ''' The report members (81 to 84) sit between AddTeam (80) and the other Team and channel
        ''' members (85 to 90), so a list in value order shows them in the middle of those actions.
        ''' </summary>
        GenerateUsersReport = 81
        GenerateMailboxPermissionsReport = 82
        GenerateMailboxFeaturesReport = 83
        GenerateGroupsReport = 84
        SetTeamUsers = 85
        RemoveTeam = 86
        UpdateTeam = 87
        SetTeamMembers = 88
        AddChannel = 89
        ''' <summary>
        ''' 90 is the highest value, so each number above it is still free.
        ''' </summary>
        SetChannelUsers = 90
    End Enum

End Namespace
