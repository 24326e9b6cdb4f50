Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The action of an Exchange group job (HB_tblExchangeGroupJobs.ActionType), carried out by
    ''' BusinessObjects.ExchangeJobHandler. The member jobs act on the group whose id is the job's Comments;
    ''' the PST jobs keep "bad item limit↝addresses" in Comments.
    ''' </summary>
    Public Enum ExchangeJobActionType
        RemoveMailbox = 4
        DisableMailbox = 5
        EnableMailbox = 6
        AddMailboxToGroup = 7
        AddContactToGroup = 14
        AddGroupToGroup = 15
        RemoveMailboxFromGroup = 21
        ExportPST = 53
        RemoveContactFromGroup = 58
        RemoveGroupFromGroup = 59
        ImportPST = 63
        AddMailUserToGroup = 80
        RemoveMailUserFromGroup = 81
    End Enum

End Namespace
