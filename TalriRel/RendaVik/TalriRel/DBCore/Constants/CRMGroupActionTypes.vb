Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The group actions offered on Dynamics CRM objects (package type 14). The value is the action
    ''' type id of the group job and of its drop-down item (Helper.GetCRMGroupActionTypes lists the
    ''' members in value order).
    ''' </summary>
    Public Enum CRMGroupActionTypes
        AddCRMGroup = 1
        AddCRMInstance = 2
        AddRoleTemplate = 3
        AddTeam = 4
        AssignRoleTemplateToTeam = 5
        AssignRoleTemplateToUser = 6
        AddCRMUser = 7
        UpdateCRMRoletemplate = 8
        RemoveDomain = 9
        UpdateCRMUser = 10
        DisableCRMUsers = 11
    End Enum

End Namespace
