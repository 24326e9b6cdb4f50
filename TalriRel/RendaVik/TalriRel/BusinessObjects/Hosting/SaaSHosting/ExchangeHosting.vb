Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Exchange (service type 16) for the customer's hosted organisation (OU); the
    ''' organisation's mail service is set up by the provisioning service.
    ''' </summary>
    <Serializable()>
    Public Class ExchangeHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.Exchange), "Exchange Hosting", True)
        End Sub

    End Class

End Namespace
