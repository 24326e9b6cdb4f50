Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' A SharePoint site template a SharePoint plan offers (HB_tblSharePointTemplates,
    ''' HB_tblPackageSharePointTemplates).
    ''' </summary>
    <Serializable()>
    Public Class PortalTemplates

#Region "Properties"
        Public Property TemplateId As Integer

        Public Property TemplateName As String = String.Empty

        ''' <summary>
        ''' The template as SharePoint names it, e.g. "STS#0".
        ''' </summary>
        Public Property TemplateCode As String = String.Empty

        Public Property Description As String = String.Empty
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The site templates of a SharePoint plan, by name. Empty for a plan with none.
        ''' </summary>
        Public Shared Function GetPackageTemplates(ByVal PackageId As String) As List(Of PortalTemplates)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT t.TemplateId, t.TemplateName, t.TemplateCode, t.Description FROM HB_tblSharePointTemplates t " &
                "INNER JOIN HB_tblPackageSharePointTemplates pt ON pt.TemplateId = t.TemplateId " &
                "WHERE pt.PackageId = @PackageId ORDER BY t.TemplateName",
                DBCore.General.Param("@PackageId", DBCore.General.ToInt(PackageId)))
                Return DBCore.General.ReadList(reader, Function(row) New PortalTemplates With {
                    .TemplateId = CInt(row("TemplateId")),
                    .TemplateName = DBCore.General.ToText(row("TemplateName")),
                    .TemplateCode = DBCore.General.ToText(row("TemplateCode")),
                    .Description = DBCore.General.ToText(row("Description"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
