Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Active Directory (service type 3): the customer's hosted organisation (OU) the
    ''' subscription is for.
    ''' </summary>
    <Serializable()>
    Public Class ADHosting
        Inherits ServiceHostingBase

        Public Sub New()
            HostingTypeId = CInt(Utility.Constants.PackageTypes.ActiveDirectory)
        End Sub

        Protected Overrides ReadOnly Property ServiceName As String
            Get
                Return "Active Directory Hosting"
            End Get
        End Property

        Protected Overrides ReadOnly Property IsSaaS As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
