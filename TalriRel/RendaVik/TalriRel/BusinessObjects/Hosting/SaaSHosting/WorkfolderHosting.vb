Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of hosted Work Folders (service type 23): synchronised file storage for the users of the
    ''' customer's hosted organisation (OU), reached at the order's domain.
    ''' </summary>
    <Serializable()>
    Public Class WorkfolderHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.Workfolders), "Work Folders Hosting", True)
        End Sub

    End Class

End Namespace
