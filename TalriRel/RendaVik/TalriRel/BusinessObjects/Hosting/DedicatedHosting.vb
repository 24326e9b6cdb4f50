Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a dedicated server (service type 5): the plan's machine, set up for the customer by the
    ''' provisioning service.
    ''' </summary>
    <Serializable()>
    Public Class DedicatedHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.DedicatedHosting), "Dedicated Hosting", False)
        End Sub

    End Class

End Namespace
