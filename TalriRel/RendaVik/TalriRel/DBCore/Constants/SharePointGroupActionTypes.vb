Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The group actions offered on SharePoint lists and their members (package type 17). The value
    ''' is the action type id of the group job and of its drop-down item
    ''' (Helper.GetSharepointGroupActionTypes lists the members in value order).
    ''' </summary>
    Public Enum SharePointGroupActionTypes
        MoveToOu = 1
        AddMember = 2
        RemoveMember = 3
        RenameList = 4
        DeleteList = 5
    End Enum

End Namespace
