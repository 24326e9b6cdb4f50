Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.SharePoint

    ''' <summary>
    ''' SharePoint hosting subscriptions.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' The state of a SharePoint subscription: Id, PackageTypeId, SoldPackageId, CustomerId,
        ''' CompanyId, SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetSPHosting_AdvancedStatus(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

        ''' <summary>
        ''' The provider (kind of SharePoint deployment, HB_tblPackages.ProviderId) of a package: PackageId and
        ''' ProviderId. Throws "No record found" for an unknown package.
        ''' </summary>
        Public Shared Function GetProviderByPackageId(ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "package " & CStr(PackageId),
                "SELECT PackageId, ProviderId FROM HB_tblPackages WHERE PackageId = @PackageId",
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

        ''' <summary>
        ''' The site templates a SharePoint package offers (HB_tblPackageSharePointTemplates): SPTemplateId (the
        ''' template as SharePoint names it, e.g. "STS#0"), SPTemplateTitle (its name) and Description, by name.
        ''' No row for a package with none.
        ''' </summary>
        Public Shared Function GetSPPackagePortalTemplates(ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT t.TemplateCode AS SPTemplateId, t.TemplateName AS SPTemplateTitle, t.Description FROM HB_tblSharePointTemplates t " &
                "INNER JOIN HB_tblPackageSharePointTemplates pt ON pt.TemplateId = t.TemplateId " &
                "WHERE pt.PackageId = @PackageId ORDER BY t.TemplateName",
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

    End Class

End Namespace
