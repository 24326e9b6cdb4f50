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
            MyBase.New(CInt(Utility.Constants.PackageTypes.VPS), "VPS Hosting", False)
        End Sub

    End Class

End Namespace
