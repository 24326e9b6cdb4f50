Namespace RendaVik.O365.DataModels.Entities.CSP.Order

    ''' <summary>
    ''' The state of a CSP subscription (an offer bought for a customer's tenant) at Microsoft's partner
    ''' services, as the panel keeps it (HB_tblO365HostingDetails.MSStatus). Invalid: not subscribed at
    ''' Microsoft yet.
    ''' </summary>
    Public Enum SubscriptionStatus
        Invalid = 0
        Active = 1
        Suspended = 2
        Cancelled = 3
    End Enum

End Namespace
