Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The group actions offered on virtual servers (package type 19). The value is the action type
    ''' id of the group job and of its drop-down item (Helper.GetVPSGroupActionTypes lists the
    ''' members in value order); DoNothing (0) is the list's "no action" entry.
    ''' </summary>
    Public Enum VPSGroupActionTypes
        DoNothing = 0
        CreateVM = 1
        DeleteVM = 2
        AddAdditionalDisk = 3
        SetVMServerMapping = 4
    End Enum

End Namespace
