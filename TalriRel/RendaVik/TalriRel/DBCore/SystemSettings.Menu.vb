Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class SystemSettings

#Region "Menus"

        ''' <summary>
        ''' The role of an employee: EmployeeId, RoleId, RoleName, IsSuperAdmin, IsReadOnly and IsBuiltin
        ''' (a role the installation defines, which the company cannot change). An employee without a role
        ''' reads an empty name and no flag set. Throws "No record found" for an unknown employee.
        ''' </summary>
        Public Shared Function GetEmployeeRoles(ByVal EmployeeId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "employee " & General.ToText(EmployeeId),
                "SELECT e.EmployeeId, e.RoleId, ISNULL(r.RoleName, N'') AS RoleName, ISNULL(r.IsSuperAdmin, 0) AS IsSuperAdmin, " &
                "ISNULL(r.IsReadOnly, 0) AS IsReadOnly, ISNULL(r.IsBuiltin, 0) AS IsBuiltin " &
                "FROM HB_tblEmployees e LEFT JOIN HB_tblRoles r ON r.RoleId = e.RoleId WHERE e.EmployeeId = @EmployeeId",
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
        End Function

        ''' <summary>
        ''' True when the employee's role is the company's super-admin role.
        ''' </summary>
        Public Shared Function IsSuperAdminEmployee(ByVal EmployeeId As Object) As Boolean
            Return IsEmployeeRoleSuperAdmin(EmployeeId)
        End Function

        ''' <summary>
        ''' True when the company takes SEPA direct debits (its settings' SEPAEnabled).
        ''' </summary>
        Public Shared Function IsSEPAEnabledForCompany(ByVal CompanyId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT SEPAEnabled FROM HB_tblCompanySettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            Return value IsNot Nothing AndAlso CBool(value)
        End Function

        ''' <summary>
        ''' Fills the first table of the DataSet with the menu entries companies added to the panel's
        ''' menus (HB_tblCustomMenuItems: NodeId, NodeTitle, NodeUniqueText, NodeUrl, ParentNodeUniqueText,
        ''' NodeImageUrl, cssClass, ShowOnReseller, OpenInNewWindow), in the order they were added: those
        ''' of the company and those of the provider (company 1), of the staff menu or of the customer menu
        ''' (IsClientMenu "1"), for every customer or for CustomerId. NodeUrl, NodeTitle, NodeUniqueText and
        ''' ParentNodeUniqueText narrow the entries to those equal to them unless empty; IsActive "1" keeps
        ''' only active entries, "0" only inactive ones, empty both.
        ''' </summary>
        Public Shared Sub FindUrl(ByVal CompanyId As String, ByVal NodeUrl As String, ByVal NodeTitle As String, ByVal NodeUniqueText As String,
                                  ByVal ParentNodeUniqueText As String, ByVal IsClientMenu As String, ByVal CustomerId As String,
                                  ByVal IsActive As String, ByVal Ds As DataSet)
            Dim tableName As String = If(Ds.Tables.Count > 0, Ds.Tables(0).TableName, "MenuItems")
            General.FillDataSet(Ds, tableName, Nothing,
                "SELECT NodeId, NodeTitle, NodeUniqueText, NodeUrl, ParentNodeUniqueText, NodeImageUrl, cssClass, ShowOnReseller, " &
                "OpenInNewWindow FROM HB_tblCustomMenuItems WHERE (CompanyId = @CompanyId OR CompanyId = 1) " &
                "AND IsClientMenu = @IsClientMenu AND (CustomerId = 0 OR CustomerId = @CustomerId) " &
                "AND (@NodeUrl = N'' OR NodeUrl = @NodeUrl) AND (@NodeTitle = N'' OR NodeTitle = @NodeTitle) " &
                "AND (@NodeUniqueText = N'' OR NodeUniqueText = @NodeUniqueText) " &
                "AND (@ParentNodeUniqueText = N'' OR ParentNodeUniqueText = @ParentNodeUniqueText) " &
                "AND (@IsActive = -1 OR IsActive = @IsActive) ORDER BY NodeId",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@IsClientMenu", If(General.ToInt(IsClientMenu) <> 0, 1, 0)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@NodeUrl", If(NodeUrl, String.Empty).Trim()),
                General.Param("@NodeTitle", If(NodeTitle, String.Empty).Trim()),
                General.Param("@NodeUniqueText", If(NodeUniqueText, String.Empty).Trim()),
                General.Param("@ParentNodeUniqueText", If(ParentNodeUniqueText, String.Empty).Trim()),
                General.Param("@IsActive", If(String.IsNullOrWhiteSpace(IsActive), -1, If(General.ToInt(IsActive) <> 0, 1, 0))))
        End Sub

        ''' <summary>
        ''' The language whose code (e.g. "en-us") is given: LanguageId, Code, Name. Throws "No record
        ''' found" for an unknown code. The languages are the installation's, the same for every company.
        ''' </summary>
        Public Shared Function GetLanguageByCode(ByVal Code As String, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "language " & Code,
                "SELECT LanguageId, Code, Name FROM HB_tblLanguages WHERE Code = @Code",
                General.Param("@Code", If(Code, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The title of a company's menu entry in a language (DisplayText), of the staff menu or of the
        ''' customer menu. Throws "No record found" when the entry has no title in that language.
        ''' </summary>
        Public Shared Function GetNodeDisplayText(ByVal NodeId As Object, ByVal IsClientMenu As Boolean, ByVal LanguageId As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "title of menu entry " & General.ToText(NodeId),
                "SELECT t.DisplayText FROM HB_tblCustomMenuItemTexts t INNER JOIN HB_tblCustomMenuItems m ON m.NodeId = t.NodeId " &
                "WHERE t.NodeId = @NodeId AND t.LanguageId = @LanguageId AND m.IsClientMenu = @IsClientMenu",
                General.Param("@NodeId", General.ToInt(NodeId)),
                General.Param("@LanguageId", General.ToInt(LanguageId)),
                General.Param("@IsClientMenu", If(IsClientMenu, 1, 0)))
        End Function

#End Region

#Region "Installation flavours"

        ''' <summary>
        ''' appSettings "EgyptCybeZaPlatform": True for the regional platform on which customers order
        ''' only through their reseller (no order forms, no service subscription page). Default False.
        ''' </summary>
        Public Shared ReadOnly Property IsEgyptCybeZaPlatform As Boolean
            Get
                Return AppSettingFlag("EgyptCybeZaPlatform")
            End Get
        End Property

        ''' <summary>
        ''' appSettings "DMP": True for a distribution (marketplace) installation, where subscriptions are
        ''' sold through the store and not from the staff's service subscription page. Default False.
        ''' </summary>
        Public Shared Function IsDMP() As Boolean
            Return AppSettingFlag("DMP")
        End Function

        Private Shared Function AppSettingFlag(ByVal Key As String) As Boolean
            Dim value As Boolean
            Return Boolean.TryParse(ConfigurationManager.AppSettings(Key), value) AndAlso value
        End Function

#End Region

    End Class

End Namespace
