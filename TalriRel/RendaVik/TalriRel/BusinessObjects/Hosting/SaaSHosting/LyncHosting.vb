Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Skype for Business (service type 18) for the customer's hosted organisation (OU).
    ''' </summary>
    <Serializable()>
    Public Class LyncHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.Lync), "Skype for Business Hosting", True)
        End Sub

    End Class

End Namespace
