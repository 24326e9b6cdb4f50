Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Exchange (service type 16) for the customer's hosted organisation (OU); the
    ''' organisation's mail service is set up by the provisioning service.
    ''' </summary>
    <Serializable()>
    Public Class ExchangeHosting
        Inherits ServiceHostingBase

        Public Sub New()
            HostingTypeId = CInt(Utility.Constants.PackageTypes.Exchange)
        End Sub

        Protected Overrides ReadOnly Property ServiceName As String
            Get
                Return "Exchange Hosting"
            End Get
        End Property

        Protected Overrides ReadOnly Property IsSaaS As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
