Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Constants

    ''' <summary>
    ''' The kind of domain-name order a TLD price is asked for.
    ''' </summary>
    Public Enum DomainOrderTypes
        Registration = 1
    End Enum

End Namespace
