Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The group actions offered on hosted Active Directory objects (package type 3). The value is
    ''' the action type id of the group job and of its drop-down item (Helper.GetADGroupActionTypes
    ''' lists the members in value order). The values follow the action texts ActionTypes001-008;
    ''' 9 belongs to BusinessObjects.AD_ADObjectActionType.RemoveADUser and 10 is the older
    ''' "add AD group" id the job texts still name by number, so neither is used here.
    ''' </summary>
    Public Enum ADGroupActionTypes
        AddADGroup = 1
        UpdateADGroup = 2
        RemoveAllADGroupMembers = 3
        UpdateADGroupMembers = 4
        RemoveADGroup = 5
        ResetADUserPassword = 6
        UpdateADUserGroupMembership = 7
        RemoveADUserFromADGroups = 8
        updateADUserLogonHours = 11
        UpdateADUserOfficeInfo = 12
        AddADUser = 13
        UpdateADUser = 14
        UpdateADUserPasswordSettings = 15
        AssignCertificate = 16
        RemoveCertificate = 17
    End Enum

End Namespace
