Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Active Directory (service type 3): the customer's hosted organisation (OU) the
    ''' subscription is for.
    ''' </summary>
    <Serializable()>
    Public Class ADHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.ActiveDirectory), "Active Directory Hosting", True)
        End Sub

    End Class

End Namespace
