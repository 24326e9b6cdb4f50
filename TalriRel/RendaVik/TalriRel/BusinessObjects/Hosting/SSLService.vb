Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of an SSL certificate (service type 8) for a domain, issued by the certificate vendor through
    ''' the provisioning service.
    ''' </summary>
    <Serializable()>
    Public Class SSLService
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.SSLCertificate), "SSL Certificate", False)
        End Sub

        ''' <summary>
        ''' A certificate is issued for a domain.
        ''' </summary>
        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            RequireDomainName()
        End Sub

    End Class

End Namespace
