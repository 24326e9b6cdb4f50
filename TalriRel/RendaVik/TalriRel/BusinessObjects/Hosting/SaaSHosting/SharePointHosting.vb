Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted SharePoint (service type 17): the site collection to make and its first
    ''' administrator.
    ''' </summary>
    <Serializable()>
    Public Class SharePointHosting
        Inherits ServiceHostingBase

        ''' <summary>The site collection: its name (URL part), title and description.</summary>
        Public Property PortalName As String = String.Empty
        Public Property PortalTitle As String = String.Empty
        Public Property PortalDescription As String = String.Empty

        ''' <summary>The site template (e.g. "STS#0") and the site's language.</summary>
        Public Property TemplateId As String = String.Empty
        Public Property LocaleId As Integer

        ''' <summary>The site's first administrator (AdminUserId 0: one made for the site).</summary>
        Public Property AdminUserId As Integer
        Public Property AdminUserName As String = String.Empty
        Public Property AdminEmail As String = String.Empty

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.SharePoint), "SharePoint Hosting", True)
        End Sub

    End Class

End Namespace
