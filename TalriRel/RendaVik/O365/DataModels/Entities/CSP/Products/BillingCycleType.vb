Namespace RendaVik.O365.DataModels.Entities.CSP.Products

    ''' <summary>
    ''' How often a CSP product's price is billed within its commitment term (e.g. a one-year term billed
    ''' monthly). None: not set.
    ''' </summary>
    Public Enum BillingCycleType
        None = 0
        Monthly = 1
        Annual = 2
        OneTime = 3
    End Enum

End Namespace
