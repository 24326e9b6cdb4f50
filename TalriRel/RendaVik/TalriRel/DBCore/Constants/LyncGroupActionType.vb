Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The group actions offered on Skype for Business (Lync) users (package type 18). The value is
    ''' the action type id of the group job and of its drop-down item (Helper.GetLyncGroupActionTypes
    ''' lists the members in value order).
    ''' </summary>
    Public Enum LyncGroupActionType
        MoveToOU = 1
        AddMember = 2
        RemoveMember = 3
        UpdateName = 4
        Delete = 5
        OptOutConventionEnabled = 6
        AssignGovPlan = 7
        Enable = 8
        Disable = 9
        FederationEnabled = 10
        AllowOutsideAccessWithoutTEFAT = 11
        AllowOutsideAccessWithTEFAT = 12
        RevokeGovPlan = 13
        SetSharedNumberAsPrimary = 14
        RemoveSharedNumber = 15
        ChangeSharedNumberLocation = 16
    End Enum

End Namespace
