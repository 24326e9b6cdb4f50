Namespace RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements

    ''' <summary>
    ''' The kinds of agreement a CSP partner's customer accepts with Microsoft.
    ''' </summary>
    Public Enum AgreementType
        MicrosoftCloudAgreement = 0
        MicrosoftCustomerAgreement = 1
        OnlineServices = 2
    End Enum

End Namespace
