Imports System.Globalization
Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The usage reports of hosted services as tables for display and export, with headers in the
    ''' report's language.
    ''' </summary>
    Partial Public Class Reports

        Private ReadOnly _culture As CultureInfo
        Private ReadOnly _companyId As Integer
        Private ReadOnly _customerId As Integer
        Private ReadOnly _ownCustomersOnly As Boolean
        Private ReadOnly _includeCancelled As Boolean

        ''' <summary>
        ''' Reports of the company (and, unless OwnCustomersOnly, of the reseller companies it sells to
        ''' and theirs), of one customer when CustomerId is given, in the language LanguageCode (e.g.
        ''' "en-us"). IncludeCancelled also reports the cancelled customers' services.
        ''' </summary>
        Public Sub New(ByVal LanguageCode As Object, ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal OwnCustomersOnly As Boolean, Optional ByVal IncludeCancelled As Boolean = False)
            Try
                _culture = CultureInfo.GetCultureInfo(If(General.ToText(LanguageCode).Trim(), "en-us"))
            Catch ex As CultureNotFoundException
                _culture = CultureInfo.GetCultureInfo("en-us")
            End Try
            _companyId = General.ToInt(CompanyId)
            _customerId = General.ToInt(CustomerId)
            _ownCustomersOnly = OwnCustomersOnly
            _includeCancelled = IncludeCancelled
        End Sub

        ''' <summary>
        ''' The AD Sync usage of the hosted organisations (ADSyncOrganizations) with the headers
        ''' Organization, Client Name, Reseller Name and Users (the users synchronised from the
        ''' customer's directory). CompanyId and CustomerId 0 take the report's own.
        ''' </summary>
        Public Function GenerateADSyncOrganizationReport(ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                                         ByVal CustomerId As Object, ByVal CompanyName As String, ByVal SubResellerID As Object,
                                                         ByVal IncludeSyncDisabled As Boolean, ByVal StaffRoleId As Object) As DataTable
            Dim company As Integer = If(General.ToInt(CompanyId) = 0, _companyId, General.ToInt(CompanyId))
            Dim customer As Integer = If(General.ToInt(CustomerId) = 0, _customerId, General.ToInt(CustomerId))
            Dim rows As DataTable = ADSyncOrganizations(OrganizationName, CustomerName, company, customer, CompanyName, SubResellerID,
                                                        IncludeSyncDisabled, StaffRoleId, _ownCustomersOnly, _includeCancelled)
            Dim report As New DataTable("ADSyncUsage")
            report.Columns.Add(Header("DGN1110357"), GetType(String))
            report.Columns.Add(Header("GN000170"), GetType(String))
            report.Columns.Add(Header("SPT002811"), GetType(String))
            report.Columns.Add(Header("USM0025"), GetType(Integer))
            For Each row As DataRow In rows.Rows
                report.Rows.Add(row("OrganizationName"), row("CustomerName"), row("CompanyName"), CInt(row("SyncedUsers")))
            Next
            Return report
        End Function

        ''' <summary>
        ''' The hosted organisations the AD Sync agent uploads a customer's own unit into (all with
        ''' IncludeSyncDisabled), one row each by name: OrganizationName, CustomerId, CustomerName,
        ''' CompanyName (the customer's company), SyncedUsers (directory users uploaded from the customer's
        ''' directory) and OnPremisesOUName (the customer's own unit).
        ''' Those of CompanyId (1: every company) and, unless OwnCustomersOnly, of its resellers and their
        ''' resellers; narrowed to one customer (CustomerId &gt; 0), a sub-reseller's customers
        ''' (SubResellerID &gt; 0) and parts of the organisation, customer and company names. A
        ''' StaffRoleId that is not a role of CompanyId gives no rows.
        ''' </summary>
        Public Shared Function ADSyncOrganizations(ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                                   ByVal CustomerId As Object, ByVal CompanyName As String, ByVal SubResellerID As Object,
                                                   ByVal IncludeSyncDisabled As Boolean, ByVal StaffRoleId As Object,
                                                   ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean) As DataTable
            Dim company As Integer = General.ToInt(CompanyId)
            Dim scope As String = If(OwnCustomersOnly OrElse company <> 1,
                If(OwnCustomersOnly, "cu.CompanyId = @CompanyId", "(cu.CompanyId = @CompanyId OR co.ParentCompanyId = @CompanyId OR pc.ParentCompanyId = @CompanyId)"),
                "1 = 1")
            Return General.FillTable(Nothing, "ADSyncOrganizations",
                "SELECT o.OrganizationName, cu.CustomerId, cu.FirstName + N' ' + cu.LastName AS CustomerName, co.CName AS CompanyName, " &
                "(SELECT COUNT(*) FROM HB_tblADUsers u WHERE u.HostedOrgId = o.HostedOrgId AND u.OnPremisesUserSID <> N'') AS SyncedUsers, o.OnPremisesOUName " &
                "FROM HB_tblHostedOrganizations o INNER JOIN HB_tblCustomers cu ON cu.CustomerId = o.CustomerId " &
                "INNER JOIN HB_tblCompanies co ON co.CompanyId = cu.CompanyId LEFT JOIN HB_tblCompanies pc ON pc.CompanyId = co.ParentCompanyId " &
                "WHERE " & scope & " AND (@IncludeSyncDisabled = 1 OR o.OnPremisesOUName <> N'') AND (@IncludeCancelled = 1 OR cu.StillCustomer = 1) " &
                "AND (@CustomerId <= 0 OR cu.CustomerId = @CustomerId) AND (@SubResellerId <= 0 OR cu.CompanyId = @SubResellerId) " &
                "AND (@StaffRoleId <= 0 OR EXISTS (SELECT 1 FROM HB_tblRoles r WHERE r.RoleId = @StaffRoleId AND r.CompanyId = @CompanyId)) " &
                "AND o.OrganizationName LIKE @OrganizationName AND (cu.FirstName + N' ' + cu.LastName) LIKE @CustomerName AND co.CName LIKE @CompanyName " &
                "ORDER BY o.OrganizationName",
                General.Param("@CompanyId", company), General.Param("@IncludeSyncDisabled", IncludeSyncDisabled),
                General.Param("@IncludeCancelled", IncludeCancelled), General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@SubResellerId", General.ToInt(SubResellerID)), General.Param("@StaffRoleId", General.ToInt(StaffRoleId)),
                General.Param("@OrganizationName", "%" & If(OrganizationName, String.Empty).Trim() & "%"),
                General.Param("@CustomerName", "%" & If(CustomerName, String.Empty).Trim() & "%"),
                General.Param("@CompanyName", "%" & If(CompanyName, String.Empty).Trim() & "%"))
        End Function

        ''' <summary>
        ''' A column header in the report's language.
        ''' </summary>
        Private Function Header(ByVal Key As String) As String
            Return If(Resources.Content.ResourceManager.GetString(Key, _culture), Key)
        End Function

    End Class

End Namespace
