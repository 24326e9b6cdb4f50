Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Skype for Business (service type 18) for the customer's hosted organisation (OU).
    ''' </summary>
    <Serializable()>
    Public Class LyncHosting
        Inherits ServiceHostingBase

        Public Sub New()
            HostingTypeId = CInt(Utility.Constants.PackageTypes.Lync)
        End Sub

        Protected Overrides ReadOnly Property ServiceName As String
            Get
                Return "Skype for Business Hosting"
            End Get
        End Property

        Protected Overrides ReadOnly Property IsSaaS As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
