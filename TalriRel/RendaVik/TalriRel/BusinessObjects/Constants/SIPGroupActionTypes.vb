Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The group actions offered on SIP hosting numbers (package type 24). The value is the action
    ''' type id of the group job and of its drop-down item (Helper.GetSIPGroupActionTypes lists the
    ''' members in value order).
    ''' </summary>
    Public Enum SIPGroupActionTypes
        AddUserNumber = 1
        EditUserNumber = 2
        ReleaseUserNumber = 3
        AddResourceNumber = 4
        EditResourceNumber = 5
        ReleaseResourceNumber = 6
        UpdateCallRatePlan = 7
        RemoveConfiguration = 8
    End Enum

End Namespace
