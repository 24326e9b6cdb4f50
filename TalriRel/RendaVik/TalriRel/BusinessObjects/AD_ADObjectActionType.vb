Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The action of a hosted Active Directory job (package type 3), as stored with the job and
    ''' turned into its text by Helper.GetADJobResourceText. An action chosen from the AD group
    ''' actions keeps its id (DBCore.Constants.ADGroupActionTypes); 10 is the older "add AD group" id
    ''' the job texts name by number.
    ''' </summary>
    Public Enum AD_ADObjectActionType
        AddADGroup = DBCore.Constants.ADGroupActionTypes.AddADGroup
        UpdateADGroup = DBCore.Constants.ADGroupActionTypes.UpdateADGroup
        RemoveAllADGroupMembers = DBCore.Constants.ADGroupActionTypes.RemoveAllADGroupMembers
        UpdateADGroupMembers = DBCore.Constants.ADGroupActionTypes.UpdateADGroupMembers
        RemoveADGroup = DBCore.Constants.ADGroupActionTypes.RemoveADGroup
        ResetADUserPassword = DBCore.Constants.ADGroupActionTypes.ResetADUserPassword
        UpdateADUserGroupMembership = DBCore.Constants.ADGroupActionTypes.UpdateADUserGroupMembership
        RemoveADUser = 9
        updateADUserLogonHours = DBCore.Constants.ADGroupActionTypes.updateADUserLogonHours
        UpdateADUserOfficeInfo = DBCore.Constants.ADGroupActionTypes.UpdateADUserOfficeInfo
        UpdateADUserPasswordSettings = DBCore.Constants.ADGroupActionTypes.UpdateADUserPasswordSettings
        AssignCertificate = DBCore.Constants.ADGroupActionTypes.AssignCertificate
        RemoveaCertificate = DBCore.Constants.ADGroupActionTypes.RemoveCertificate
        UpdateADOU = 18
    End Enum

End Namespace
