Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a virtual private server (service type 19): the plan, the disk image the provisioning service
    ''' builds the machine from, and whether its price stays as ordered.
    ''' </summary>
    <Serializable()>
    Public Class VPSHosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The disk image (operating system template) of the server; empty: the plan's.
        ''' </summary>
        Public Property DiskImage As String = String.Empty

        ''' <summary>
        ''' The subscription keeps the price it was ordered at when the plan's price changes (API orders set it).
        ''' </summary>
        Public Property PriceFreezed As Boolean

        Public Sub New()
            HostingTypeId = CInt(Utility.Constants.PackageTypes.VPS)
        End Sub

        Protected Overrides ReadOnly Property ServiceName As String
            Get
                Return "VPS Hosting"
            End Get
        End Property

    End Class

End Namespace
