Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Add-on types of the catalogue (HB_tblAddOnTypes), their prices (HB_tblAddOnPrices) and a
    ''' reseller company's markup and commission on them (HB_tblResellerMarkups, ItemType 2).
    ''' </summary>
    Public Class AddOns

        ''' <summary>
        ''' The markup row kind of an add-on type in HB_tblResellerMarkups.
        ''' </summary>
        Friend Const MarkupItemAddOnType As Integer = 2

        ''' <summary>
        ''' The add-on type (AddOnTypeName, PackageTypeId, PlanAddOn…), with the company's Markup and
        ''' ComissioninPercentage on it (0 when the company has none).
        ''' </summary>
        Public Shared Function GetAddonType(ByVal AddOnTypeId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return GetAddonType(Nothing, AddOnTypeId, CompanyId)
        End Function

        ''' <summary>
        ''' The add-on type with the company's markup and commission, read on the caller's command (its
        ''' connection and transaction) when Cmd is given.
        ''' </summary>
        Public Shared Function GetAddonType(ByVal Cmd As SqlCommand, ByVal AddOnTypeId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT a.*, ISNULL(m.Markup, 0) AS Markup, ISNULL(m.ComissioninPercentage, 0) AS ComissioninPercentage " &
                "FROM HB_tblAddOnTypes a " &
                "LEFT JOIN HB_tblResellerMarkups m ON m.ItemType = @ItemType AND m.ItemId = a.AddOnTypeId AND m.CompanyId = @CompanyId " &
                "WHERE a.AddOnTypeId = @AddOnTypeId",
                General.Param("@ItemType", MarkupItemAddOnType),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@AddOnTypeId", General.ToInt(AddOnTypeId)))
        End Function

        ''' <summary>
        ''' The payment groups the add-on type is priced in (those of its HB_tblAddOnPrices rows), each
        ''' once: PGID, PGName, CurrencySymbol, CurrencyCode and IsDefault, the company's default group
        ''' first. No row when the add-on type has no price.
        ''' </summary>
        Public Shared Function GetAddonPaymentGroups(ByVal AddOnTypeId As Object) As SqlDataReader
            Return Billing.GetPricedPaymentGroups("HB_tblAddOnPrices", "AddOnTypeId", AddOnTypeId)
        End Function

#Region "Product editors"

        ''' <summary>
        ''' Fills the named table of the DataSet with the company's active add-on types sold with plans of
        ''' the package type and returns the DataSet: AddOnTypeId, AddOnGroupName (the name the editors
        ''' list it by), ProductAdvancedOptions and ServerGroupId, by name.
        ''' </summary>
        Public Shared Function GetAddonTypes(ByVal CompanyId As Object, ByVal PackageTypeId As Object, ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            Return FillAddonTypes(CompanyId, PackageTypeId, Nothing, Ds, TableName)
        End Function

        ''' <summary>
        ''' As GetAddonTypes, for Skype for Business plans on a server group: the add-on types of that group
        ''' and those of any group (ServerGroupId 0).
        ''' </summary>
        Public Shared Function GetAddonTypes_Lync(ByVal CompanyId As Object, ByVal PackageTypeId As Object, ByVal ServerGroupId As Object, ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            Return FillAddonTypes(CompanyId, PackageTypeId, General.ToInt(ServerGroupId), Ds, TableName)
        End Function

        Private Shared Function FillAddonTypes(ByVal CompanyId As Object, ByVal PackageTypeId As Object, ByVal ServerGroupId As Integer?, ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT AddOnTypeId, AddOnTypeName AS AddOnGroupName, ProductAdvancedOptions, ServerGroupId FROM HB_tblAddOnTypes " &
                "WHERE CompanyId = @CompanyId AND PackageTypeId = @PackageTypeId AND IsActive = 1 " &
                "AND (@ServerGroupId = -1 OR ServerGroupId = 0 OR ServerGroupId = @ServerGroupId) ORDER BY AddOnTypeName, AddOnTypeId",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                General.Param("@ServerGroupId", If(ServerGroupId, -1)))
            Return Ds
        End Function

#End Region

    End Class

End Namespace
