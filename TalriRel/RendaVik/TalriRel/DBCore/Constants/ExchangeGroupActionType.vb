Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The group actions offered on Exchange mailboxes, contacts and distribution lists (package
    ''' type 16). The value is the action type id of the group job and of its drop-down item
    ''' (Helper.GetExchangeGroupActionTypes lists the members in value order and shows the member
    ''' name of any value it has no text for). The values run in the order of that list.
    ''' </summary>
    Public Enum ExchangeGroupActionType
        MoveToOu = 1
        AddAccessRight = 2
        RemoveAccessRight = 3
        UpdateMail = 4
        SetFullAccess = 5
        SetReadAccess = 6
        SetSendAsAccess = 7
        SetReadNoMailAccess = 8
        RemoveFullAccess = 9
        RemoveReadAccess = 10
        RemoveSendAsAccess = 11
        RemoveReadNoMailAccess = 12
        RemoveAllAccess = 13
        UpdateDisplayName = 14
        UpdateMailFolderPermission = 15
        UpdateCalendarFolderPermission = 16
        UpdateSMTPAddress = 17
        DeleteContactList = 18
        DeleteEvents = 19
        UpdateMailboxQuotas = 20
        UpdateMailboxIssueWarningQuota = 21
        UpdateProhibitSendQuota = 22
        UpdateProhibitSendReceiveQuota = 23
        SetPrimarySMTP = 24
        Export = 25
        ChangePassword = 26
        ClearMFA = 27
        ChangePasswordAllUsers = 28
        ResetMFAPrompt = 29
        RevokeSessions = 30
        GenerateResetPasswordUrl = 31
        MoveToAzureGroup = 32
        RemoveFromAzureGroup = 33
        RemoveFromAzureGroupChangePassword = 34
        DeleteOneDrive = 35
        AssignLicense = 36
        UpdateLicense = 37
        RemoveLicense = 38
        Update365UserSetting = 39
        AddToAzureADRoles = 40
        BlockSignIn = 41
        ChangePasswordBlockSignIn = 42
        UnBlockSignIn = 43
        AddMail = 44
        AddProxyAddress = 45
        PerformInsightAction = 46
        DisableJournaling = 47
        UpdateJournaling = 48
        EnableInPlaceHoldForMBox = 49
        DisableInPlaceHoldForMBox = 50
        ExportMBoxPST = 51
        ImportMBoxPST = 52
        EnableMBAudit = 53
        DisableMBAudit = 54
        UpdateDistributionListMember = 55
        RemoveDLMailContact = 56
        RemoveDLDistributionList = 57
        AddMBSendOnBehalf = 58
        RemoveMBSendOnBehalf = 59
        RestoreSoftDeletedMB = 60
        MoveToSoftDeleteMB = 61
        ImportMBxForMBkp = 62
        ImportDistributionListSettings = 63
        ImportMailBoxSettings = 64
        ImportMailContactSettings = 65
        UpdateMailContact = 66
        ConvertMBoxType = 67
        EnableLitigationHoldForMBox = 68
        ImportMBoxesFromBackend = 69
        SetOWAMailboxPolicy = 70
        SetPrimaryDomain = 71
    End Enum

End Namespace
