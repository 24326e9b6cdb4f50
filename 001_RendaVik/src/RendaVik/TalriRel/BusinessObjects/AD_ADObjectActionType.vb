Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The action of a hosted Active Directory job (package type 3), as stored with the job and
    ''' turned into its text by Helper.GetADJobResourceText. An action chosen from the AD group
    ''' actions keeps its id (DBCore.Constants.ADGroupActionTypes), so the shared actions have the
    ''' same values there; 10 is the older "add AD group" id the job texts name by number.
    ''' </summary>
    Public Enum AD_ADObjectActionType
        AddADGroup = 1
        UpdateADGroup = 2
        RemoveAllADGroupMembers = 3
        UpdateADGroupMembers = 4
        RemoveADGroup = 5
        ResetADUserPassword = 6
        UpdateADUserGroupMembership = 7
        RemoveADUser = 9
        updateADUserLogonHours = 11
        UpdateADUserOfficeInfo = 12
        UpdateADUserPasswordSettings = 15
        AssignCertificate = 16
        RemoveaCertificate = 17
        UpdateADOU = 18
    End Enum

End Namespace
