Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The action pending on a Microsoft 365 (CSP) subscription. Invalid means none: it is set once
    ''' a suspended offer has been resumed.
    ''' </summary>
    Public Enum O365SubscriptionActions
        Invalid = 0
    End Enum

End Namespace
