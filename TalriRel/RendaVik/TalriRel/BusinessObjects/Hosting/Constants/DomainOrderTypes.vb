Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Constants

    ''' <summary>
    ''' The kind of domain-name order a TLD price is asked for. The values are the order types the
    ''' billing helpers take as text (Utility.GetPriceTLD: "1" adds the TLD's transfer price).
    ''' </summary>
    Public Enum DomainOrderTypes
        Registration = 0
        Transfer = 1
    End Enum

End Namespace
