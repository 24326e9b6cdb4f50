Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The kind of customer account a customer list asks for: a reseller is a customer account
    ''' that stands for a reseller company (its OwnerId is that company).
    ''' </summary>
    Public Enum CustomerTypes
        Reseller = 1
    End Enum

End Namespace
