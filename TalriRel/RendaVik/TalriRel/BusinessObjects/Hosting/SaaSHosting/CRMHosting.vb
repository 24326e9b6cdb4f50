Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Dynamics CRM (service type 14): the CRM organisation to make and its first
    ''' administrator.
    ''' </summary>
    <Serializable()>
    Public Class CRMHosting
        Inherits ServiceHostingBase

        ''' <summary>The CRM organisation's display name and its unique (URL) name.</summary>
        Public Property OrganizationDispalyName As String = String.Empty
        Public Property OrganizationUniqueName As String = String.Empty

        ''' <summary>The organisation's first administrator.</summary>
        Public Property AdminEmail As String = String.Empty
        Public Property AdminfirstName As String = String.Empty
        Public Property AdminLastName As String = String.Empty

        ''' <summary>The hosted directory user the administrator is (0: one made for the organisation).</summary>
        Public Property ADUserId As Integer

        ''' <summary>The organisation's base currency and language.</summary>
        Public Property CurrencyId As Integer
        Public Property LocaleId As Integer

        ''' <summary>The CRM server the organisation is made on (0: the provisioning service picks one).</summary>
        Public Property ServerId As Integer

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.CRM), "CRM Hosting", True)
        End Sub

    End Class

End Namespace
