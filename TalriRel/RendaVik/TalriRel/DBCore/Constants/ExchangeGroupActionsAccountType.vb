Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The kind of object an Exchange group job acts on, stored with the job
    ''' (Exchange2007.Standalone.Insert_ExchangeGroupJobs): a user's mailbox, or a distribution group
    ''' whose members the job changes.
    ''' </summary>
    Public Enum ExchangeGroupActionsAccountType
        User = 1
        DistributionGroup = 2
    End Enum

End Namespace
