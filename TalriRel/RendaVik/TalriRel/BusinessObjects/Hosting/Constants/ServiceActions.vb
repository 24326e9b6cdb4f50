Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Constants

    ''' <summary>
    ''' A change of state asked of a subscription or sold add-on (UpdateSubscriptionStatus,
    ''' UpdateWHMCSAccount). Suspend and UnSuspend stop and restart the service; Cancel and
    ''' Cancelled end it at the customer's request, CancelByProvider at the provider's; Terminate
    ''' ends it and removes the service.
    ''' </summary>
    Public Enum ServiceActions
        Suspend = 1
        UnSuspend = 2
        Cancel = 3
        Cancelled = 4
        CancelByProvider = 5
        Terminate = 6
    End Enum

End Namespace
