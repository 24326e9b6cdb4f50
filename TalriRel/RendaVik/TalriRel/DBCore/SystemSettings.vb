Imports System.Data.SqlClient
Imports System.IO

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Companies (the provider is company 1, every reseller is a company), their settings and
    ''' branding, staff and roles, payment groups, grid settings, languages, locales, modules, themes
    ''' and skins, the audit log and the log of messages shown to users.
    ''' </summary>
    Partial Public Class SystemSettings

#Region "Companies"

        ''' <summary>
        ''' The company row (HB_tblCompanies): branding (CPLogo, CLoginLogo, CPBGImage, CPFaviconImage,
        ''' CPBName, CName, CWURL, WhiteLabelURL, CopyRightText, ShowLogoOnHeader…), TimeZone, LocaleId,
        ''' LanguageId, ResellerType and the other company columns. No row when the company does not exist.
        ''' </summary>
        Public Shared Function GetCompany(ByVal CompanyId As Object) As SqlDataReader
            Return GetCompany(Nothing, CompanyId)
        End Function

        ''' <summary>
        ''' The company row, read on the caller's command (its connection and transaction) when Cmd
        ''' is given.
        ''' </summary>
        Public Shared Function GetCompany(ByVal Cmd As SqlCommand, ByVal CompanyId As Object) As SqlDataReader
            Return General.ReadRowById(Cmd, "HB_tblCompanies", "CompanyId", CompanyId)
        End Function

        ''' <summary>
        ''' The active companies, one row each by id: CompanyID, CompanyName, FirstName and LastName (the
        ''' company's contact) and ResellerType (true for company 1: the provider, the first row, is no
        ''' commission-based reseller, and the owner lists that leave those out keep it).
        ''' </summary>
        Public Shared Function GetOwners() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT CompanyId AS CompanyID, CompanyName, FirstName, LastName, CAST(CASE WHEN CompanyId = 1 THEN 1 ELSE ResellerType END AS BIT) AS ResellerType " &
                "FROM HB_tblCompanies WHERE IsActive = @IsActive ORDER BY CompanyId",
                General.Param("@IsActive", True))
        End Function

        ''' <summary>
        ''' The format the company exports its Excel lists in (HB_tblCompanies.ExportFileAs): an
        ''' ExportCallsTo value, or 0 to keep each export as its page writes it (also when the company
        ''' does not exist or the setting is not a number).
        ''' </summary>
        Public Shared Function GetCompanyExportFileAs(ByVal CompanyId As Object) As Integer
            Dim value As String = General.ToText(General.ExecuteScalar(Nothing,
                "SELECT ExportFileAs FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))).Trim()
            Dim format As Integer
            If Integer.TryParse(value, format) Then Return format
            Return 0
        End Function

        ''' <summary>
        ''' The company whose control-panel address (CPURL) or white-label address contains the given
        ''' "//host/" text, as a String. Company "1" when no company claims the address.
        ''' </summary>
        Public Shared Function GetCompanyByURL(ByVal URL As String) As String
            If String.IsNullOrWhiteSpace(URL) Then Return "1"
            Dim pattern As String = "%" & URL.Trim() & "%"
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 CompanyId FROM HB_tblCompanies " &
                "WHERE IsActive = 1 AND (CPURL LIKE @Pattern OR WhiteLabelURL LIKE @Pattern) ORDER BY CompanyId",
                General.Param("@Pattern", pattern))
            If value Is Nothing Then Return "1"
            Return value.ToString()
        End Function

        ''' <summary>
        ''' The customer account that stands for a company: the account whose OwnerId is the company
        ''' (for a reseller, its account with its parent company; for the provider, its own account).
        ''' Staff sessions act as this customer. "0" when there is none.
        ''' </summary>
        Public Shared Function GetCompanyAdminCustomerId(ByVal CompanyId As Object) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 CustomerId FROM HB_tblCustomers WHERE OwnerId = @CompanyId ORDER BY CustomerId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If value Is Nothing Then Return "0"
            Return value.ToString()
        End Function

        ''' <summary>
        ''' A reseller company's client account in its parent company (the customer whose OwnerId is the
        ''' reseller and who belongs to another company). Reseller subscriptions are sold to this account.
        ''' "0" when there is none (the provider has none).
        ''' </summary>
        Public Shared Function GetResellerClientId(ByVal CompanyId As Object) As String
            Dim id As Integer = General.ToInt(CompanyId)
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 CustomerId FROM HB_tblCustomers WHERE OwnerId = @CompanyId AND CompanyId <> @CompanyId ORDER BY CustomerId",
                General.Param("@CompanyId", id))
            If value Is Nothing Then Return "0"
            Return value.ToString()
        End Function

        ''' <summary>
        ''' The company's settings row (HB_tblCompanySettings: BillingOn, BillingSendInvEmail,
        ''' PasswordPolicy, the module switches…).
        ''' </summary>
        Public Shared Function GetCompanySettings(ByVal CompanyId As Object) As SqlDataReader
            Return GetCompanySettings(Nothing, CompanyId)
        End Function

        ''' <summary>
        ''' The company's settings row, read on the caller's command (its connection and transaction)
        ''' when Cmd is given.
        ''' </summary>
        Public Shared Function GetCompanySettings(ByVal Cmd As SqlCommand, ByVal CompanyId As Object) As SqlDataReader
            Return General.ReadRowById(Cmd, "HB_tblCompanySettings", "CompanyId", CompanyId)
        End Function

        ''' <summary>
        ''' The company's settings as a DataRow, with the company's LanguageId added. Throws when the
        ''' company has no settings row.
        ''' </summary>
        Public Shared Function GetCompanySettingsRow(ByVal CompanyId As Object) As DataRow
            Dim id As Integer = General.ToInt(CompanyId)
            Dim table As DataTable = General.FillTable(Nothing, "CompanySettings",
                "SELECT s.*, c.LanguageId FROM HB_tblCompanySettings s " &
                "INNER JOIN HB_tblCompanies c ON c.CompanyId = s.CompanyId WHERE s.CompanyId = @CompanyId",
                General.Param("@CompanyId", id))
            If table.Rows.Count = 0 Then
                Throw New DataException("No record found: settings of company " & id & ".")
            End If
            Return table.Rows(0)
        End Function

        ''' <summary>
        ''' Whether a prorated first invoice of the company also bills the next full cycle
        ''' (HB_tblCompanySettings.AddNextCycleInProratedBill); False when the company has no settings.
        ''' </summary>
        Public Shared Function GetAddNextCycleInProratedBillSetting(ByVal CompanyId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT AddNextCycleInProratedBill FROM HB_tblCompanySettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            Return value IsNot Nothing AndAlso CBool(value)
        End Function

        ''' <summary>
        ''' Whether the access template that applies to an account allows a permission, named as the
        ''' AccessTemplates property (e.g. "ClientCanBuyServicesinCCC"). IdKind "0": Id is a customer
        ''' (its template, see AccessTemplates); "1": Id is a reseller company (the template of its
        ''' client account with its parent company). An unknown permission name throws.
        ''' </summary>
        Public Shared Function GetAccessTemplatePermission(ByVal Id As Object, ByVal IdKind As String, ByVal PermissionName As String) As Boolean
            Dim templates As AccessTemplates
            If General.ToText(IdKind).Trim() = "1" Then
                templates = New AccessTemplates(Id, GetResellerClientId(Id), True, 0)
            Else
                Dim companyId As Object = General.ExecuteScalar(Nothing,
                    "SELECT CompanyId FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                    General.Param("@CustomerId", General.ToInt(Id)))
                If companyId Is Nothing Then
                    Throw New DataException("No record found: customer " & General.ToText(Id) & ".")
                End If
                templates = New AccessTemplates(companyId, Id, False, 0)
            End If
            Return templates.IsAllowed(PermissionName)
        End Function

        ''' <summary>
        ''' The labels of the reseller sign-up page for a language (SubscriptionResellerLabel,
        ''' CommissionResellerLabel). The table is empty when the language has none.
        ''' </summary>
        Public Shared Function GetResellerSignupSettings(ByVal LanguageId As Object) As DataTable
            Return General.FillTable(Nothing, "ResellerSignupSettings",
                "SELECT * FROM HB_tblResellerSignupSettings WHERE LanguageId = @LanguageId",
                General.Param("@LanguageId", General.ToInt(LanguageId)))
        End Function

#End Region

#Region "Staff and roles"

        ''' <summary>
        ''' The employee row (HB_tblEmployees): FirstName, LastName, PassportLogin, PassportPassword,
        ''' CompanyId, RoleId, IsDefault, IsProviderAdminEmployee…
        ''' </summary>
        Public Shared Function GetEmployeeById(ByVal EmployeeId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblEmployees", "EmployeeId", EmployeeId)
        End Function

        ''' <summary>
        ''' The company's default employee (IsDefault), the account a provider lands on when opening a
        ''' reseller's panel.
        ''' </summary>
        Public Shared Function GetDefaultEmployee(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblEmployees WHERE CompanyId = @CompanyId AND IsDefault = 1 ORDER BY EmployeeId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' True when the employee's role is read-only.
        ''' </summary>
        Public Shared Function IsReadOnlyRole(ByVal EmployeeId As Object) As Boolean
            Return RoleFlag(EmployeeId, "IsReadOnly")
        End Function

        ''' <summary>
        ''' True when the employee's role is the company's super-admin role.
        ''' </summary>
        Public Shared Function IsEmployeeRoleSuperAdmin(ByVal EmployeeId As Object) As Boolean
            Return RoleFlag(EmployeeId, "IsSuperAdmin")
        End Function

        ''' <summary>
        ''' True when the employee works for a sub-reseller: a reseller company whose parent is itself
        ''' a reseller (not the provider, company 1).
        ''' </summary>
        Public Shared Function IsSubResellerEmployee(ByVal EmployeeId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT c.ParentCompanyId FROM HB_tblEmployees e INNER JOIN HB_tblCompanies c ON c.CompanyId = e.CompanyId " &
                "WHERE e.EmployeeId = @EmployeeId",
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
            Return General.ToInt(value) > 1
        End Function

        ''' <summary>
        ''' The permission ids that bound what a staff member may do (the powers of the member's role,
        ''' HB_tblRolePermissions), as one text with a comma before and after every id (",25,440,"), so
        ''' that a caller tests an id with Contains(",25,"). A super-admin role grants every id from 1 to
        ''' HighestPermissionId. An unknown employee, one who has left, and a role without permissions
        ''' give an empty text, which holds no id.
        ''' </summary>
        Public Shared Function AccessAllowedList(ByVal EmployeeId As Object) As String
            Dim role As DataTable = General.FillTable(Nothing, "Role",
                "SELECT r.RoleId, r.IsSuperAdmin FROM HB_tblEmployees e INNER JOIN HB_tblRoles r ON r.RoleId = e.RoleId " &
                "WHERE e.EmployeeId = @EmployeeId AND e.IsStillEmployee = 1",
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
            If role.Rows.Count = 0 Then Return String.Empty

            Dim ids As New List(Of Integer)
            If CBool(role.Rows(0)("IsSuperAdmin")) Then
                ids.AddRange(Enumerable.Range(1, HighestPermissionId))
            Else
                Using dr As SqlDataReader = General.ExecuteReader(Nothing,
                    "SELECT DISTINCT PermissionId FROM HB_tblRolePermissions WHERE RoleId = @RoleId ORDER BY PermissionId",
                    General.Param("@RoleId", CInt(role.Rows(0)("RoleId"))))
                    While dr.Read()
                        ids.Add(General.ToInt(dr("PermissionId")))
                    End While
                End Using
            End If
            If ids.Count = 0 Then Return String.Empty
            Return "," & String.Join(",", ids) & ","
        End Function

        ''' <summary>
        ''' The highest permission id of the panel (access templates and staff roles share the ids).
        ''' </summary>
        Public Const HighestPermissionId As Integer = 1000

        Private Shared Function RoleFlag(ByVal EmployeeId As Object, ByVal Column As String) As Boolean
            ' Column is one of the two fixed names above, never caller text.
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT r." & Column & " FROM HB_tblEmployees e INNER JOIN HB_tblRoles r ON r.RoleId = e.RoleId WHERE e.EmployeeId = @EmployeeId",
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
            If value Is Nothing Then Return False
            Return CBool(value)
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with the company's roles (RoleId, RoleName, IsSuperAdmin,
        ''' IsReadOnly), by name. Throws "No record found" when the company has no role.
        ''' </summary>
        Public Shared Sub GetRoles(ByVal Ds As DataSet, ByVal TableName As String, ByVal CompanyId As Object)
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT RoleId, RoleName, IsSuperAdmin, IsReadOnly FROM HB_tblRoles WHERE CompanyId = @CompanyId ORDER BY RoleName",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If Ds.Tables(TableName).Rows.Count = 0 Then
                Throw New DataException("No record found: roles of company " & CStr(CompanyId) & ".")
            End If
        End Sub

#End Region

#Region "Panel accounts by login"

        ''' <summary>
        ''' The panel account (staff or customer) that signs in with this login and password. A staff
        ''' account gives EmployeeID, CompanyId, FirstName, LastName, IsDefault, IsStillEmployee, IsSuspend
        ''' and AuthAsADAccount (the linked hosted AD user, 0: none); otherwise a customer account still a
        ''' customer gives CustomerID, CompanyId, FirstName, LastName, IsSuspend and AuthAsADAccount. No row
        ''' when neither matches. Staff logins are looked up first.
        ''' </summary>
        Public Shared Function Authenticate(ByVal Login As String, ByVal Password As String) As SqlDataReader
            Return ReadAccountByLogin(Login, If(Password, String.Empty), False)
        End Function

        ''' <summary>
        ''' The panel account that signs in with this login, whatever its password (for accounts whose
        ''' password is checked elsewhere, e.g. by their linked AD account), with the columns of
        ''' <see cref="Authenticate"/>. CustomersOnly: look up customer accounts only.
        ''' </summary>
        Public Shared Function ValidateLoginAccount(ByVal Login As String, ByVal CustomersOnly As Boolean) As SqlDataReader
            Return ReadAccountByLogin(Login, Nothing, CustomersOnly)
        End Function

        ''' <summary>
        ''' The staff account, else the customer account, with the login (stored as Utility.Encrypt of
        ''' the trimmed, lower-case login) and, unless Password is Nothing, the password.
        ''' </summary>
        Private Shared Function ReadAccountByLogin(ByVal Login As String, ByVal Password As String, ByVal CustomersOnly As Boolean) As SqlDataReader
            Dim storedLogin As String = Utility.Utility.Encrypt(If(Login, String.Empty).Trim().ToLowerInvariant())
            If storedLogin.Length = 0 Then Return General.ExecuteReader(Nothing, "SELECT 0 AS CustomerID WHERE 1 = 0")
            Dim passwordCheck As String = If(Password Is Nothing, String.Empty, " AND PassportPassword = @Password")
            Dim storedPassword As String = If(Password Is Nothing, String.Empty, Utility.Utility.Encrypt(Password))
            If Not CustomersOnly Then
                Dim staff As SqlDataReader = General.ExecuteReader(Nothing,
                    "SELECT TOP 1 EmployeeId AS EmployeeID, CompanyId, FirstName, LastName, IsDefault, IsStillEmployee, IsSuspend, " &
                    "LinkedADUserId AS AuthAsADAccount FROM HB_tblEmployees WHERE PassportLogin = @Login" & passwordCheck & " ORDER BY EmployeeId",
                    General.Param("@Login", storedLogin), General.Param("@Password", storedPassword))
                If staff.HasRows Then Return staff
                staff.Close()
            End If
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 CustomerId AS CustomerID, CompanyId, FirstName, LastName, IsSuspend, LinkedADUserId AS AuthAsADAccount " &
                "FROM HB_tblCustomers WHERE PassportLogin = @Login" & passwordCheck & " AND StillCustomer = 1 ORDER BY CustomerId",
                General.Param("@Login", storedLogin), General.Param("@Password", storedPassword))
        End Function

#End Region

#Region "Payment groups"

        ''' <summary>
        ''' The payment group (HB_tblPaymentGroups: PGID, CompanyId, PGName, CurrencySymbol,
        ''' CurrencyCode, IsDefault). No row when there is none.
        ''' </summary>
        Public Shared Function GetPaymentGroup(ByVal PGId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblPaymentGroups", "PGID", PGId)
        End Function

        ''' <summary>
        ''' The name of the payment group (PGName), or NameIfMissing when there is no such group.
        ''' </summary>
        Public Shared Function GetPaymentGroup(ByVal PGId As Object, ByVal NameIfMissing As String) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT PGName FROM HB_tblPaymentGroups WHERE PGID = @PGID",
                General.Param("@PGID", General.ToInt(PGId)))
            If value Is Nothing Then Return NameIfMissing
            Return value.ToString()
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with the company's payment groups (PGID, PGName,
        ''' CurrencySymbol, CurrencyCode, IsDefault), the default first, and returns the DataSet. Throws
        ''' "No record found" when the company has none.
        ''' </summary>
        Public Shared Function GetPaymentGroupsOfCompany(ByVal CompanyId As Object, ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            Dim id As Integer = General.ToInt(CompanyId)
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT PGID, PGName, CurrencySymbol, CurrencyCode, IsDefault FROM HB_tblPaymentGroups " &
                "WHERE CompanyId = @CompanyId ORDER BY IsDefault DESC, PGName",
                General.Param("@CompanyId", id))
            If Ds.Tables(TableName).Rows.Count = 0 Then
                Throw New DataException("No record found: payment groups of company " & id & ".")
            End If
            Return Ds
        End Function

#End Region

#Region "Grids"

        ''' <summary>
        ''' The rows a grid page shows for the company's users until they pick a size
        ''' (HB_tblCompanySettings.RowsPerPage): the company's setting, else the provider's (company 1),
        ''' else 10.
        ''' </summary>
        Public Shared Function GetRowsPerPage(ByVal CompanyId As Object) As Integer
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT RowsPerPage FROM HB_tblCompanySettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId, 1)))
            If value Is Nothing AndAlso General.ToInt(CompanyId, 1) <> 1 Then
                value = General.ExecuteScalar(Nothing, "SELECT RowsPerPage FROM HB_tblCompanySettings WHERE CompanyId = 1")
            End If
            Dim rows As Integer = General.ToInt(value)
            Return If(rows > 0, rows, DefaultRowsPerPage)
        End Function

        ''' <summary>
        ''' The rows a grid page shows when no company setting says otherwise.
        ''' </summary>
        Public Const DefaultRowsPerPage As Integer = 10

        ''' <summary>
        ''' Fills the named table of the DataSet with the sort the account last chose for the grid of
        ''' the page (HB_tblSortPreferences): SortExpression and SortDirection ("asc" or "desc"); no row
        ''' when it chose none.
        ''' </summary>
        ''' <param name="AuditAccount">The session's audit account (encrypted, as Session("AuditAccount") holds it).</param>
        Public Shared Sub GetSortPreferences(ByVal PageUrl As String, ByVal GridName As String, ByVal AuditAccount As Object,
                                             ByVal Ds As DataSet, ByVal TableName As String)
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT TOP 1 SortExpression, SortDirection FROM HB_tblSortPreferences " &
                "WHERE PageUrl = @PageUrl AND GridName = @GridName AND Account = @Account ORDER BY UpdatedDate DESC, Id DESC",
                General.Param("@PageUrl", If(PageUrl, String.Empty).Trim()),
                General.Param("@GridName", If(GridName, String.Empty).Trim()),
                General.Param("@Account", SortPreferenceAccount(AuditAccount)))
        End Sub

        ''' <summary>
        ''' The account a sort preference belongs to: "LoginType|Email|CustomerId", the first three
        ''' fields of the (decrypted) audit account. Text that is not encrypted is taken as it is.
        ''' </summary>
        Friend Shared Function SortPreferenceAccount(ByVal AuditAccount As Object) As String
            Dim text As String = General.ToText(AuditAccount)
            Try
                text = Utility.Utility.Decrypt(text)
            Catch ex As FormatException
            Catch ex As System.Security.Cryptography.CryptographicException
            End Try
            Dim fields As String() = text.Split("|"c)
            Return String.Join("|", fields.Take(3))
        End Function

#End Region

#Region "Languages and locales"

        ''' <summary>
        ''' The language row (HB_tblLanguages: LanguageId, Code such as "en-us", Name).
        ''' </summary>
        Public Shared Function GetLanguage(ByVal LanguageId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblLanguages", "LanguageId", LanguageId)
        End Function

        ''' <summary>
        ''' The locale row (HB_tblLocales: LocaleId, Culture, Separater, GroupSeparater, FormatString).
        ''' </summary>
        Public Shared Function GetLocale(ByVal LocaleId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblLocales", "LocaleId", LocaleId)
        End Function

        ''' <summary>
        ''' The locale row of a culture name such as "en-us" (compared without regard to case).
        ''' </summary>
        Public Shared Function GetLocaleByCulture(ByVal Culture As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblLocales WHERE Culture = @Culture ORDER BY LocaleId",
                General.Param("@Culture", If(Culture, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The active languages a company's pages can be shown in, by name: LanguageId, LanguageCode
        ''' (e.g. "en-us"), LanguageName, and the two as one text "English (en-us)" in the column the
        ''' language pickers read, named "LanguageName & ' (' & LanguageCode & ')'". Every company offers
        ''' the installation's active languages; CompanyId names the company asking.
        ''' </summary>
        Public Shared Function GetLanguages(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT l.LanguageId, l.Code AS LanguageCode, l.Name AS LanguageName, l.Name + N' (' + l.Code + N')' AS [LanguageName & ' (' & LanguageCode & ')'] " &
                "FROM HB_tblLanguages l INNER JOIN HB_tblCompanies c ON c.CompanyId = @CompanyId WHERE l.IsActive = 1 ORDER BY l.Name",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "Time zones"

        ''' <summary>
        ''' Fills the named table of the DataSet with the time zones for a picker, by UTC offset: Text
        ''' (the display name, e.g. "(UTC+01:00) Amsterdam, Berlin…"), Value (the Windows time-zone id
        ''' a company's TimeZone holds) and UTCOffsetMinutes. Returns the DataSet.
        ''' </summary>
        Public Shared Function GetTimeZoneUTC(ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT DisplayName AS [Text], TimeZone AS [Value], UTCOffsetMinutes FROM HB_tblTimeZones ORDER BY UTCOffsetMinutes, DisplayName")
            Return Ds
        End Function

        ''' <summary>
        ''' The time zones for a picker, by UTC offset: TimeZoneId, TimeZoneTime (the display name, e.g.
        ''' "(UTC+01:00) Amsterdam, Berlin…") and TimeZone (the Windows time-zone id).
        ''' </summary>
        Public Shared Function GetTimeZones() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TimeZoneId, DisplayName AS TimeZoneTime, TimeZone FROM HB_tblTimeZones ORDER BY UTCOffsetMinutes, DisplayName")
        End Function

        ''' <summary>
        ''' The time zone a company works in (its TimeZone): TimeZoneId, TimeZoneTime, TimeZone. No row when
        ''' the company's time zone is not in the list.
        ''' </summary>
        Public Shared Function GetCompanyDefaultTimezone(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT t.TimeZoneId, t.DisplayName AS TimeZoneTime, t.TimeZone FROM HB_tblTimeZones t " &
                "INNER JOIN HB_tblCompanies c ON c.TimeZone = t.TimeZone WHERE c.CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "Modules"

        ''' <summary>
        ''' The panel's modules (HB_tblModules: ModuleId 1-11, ModuleName, IsEnable).
        ''' </summary>
        Public Shared Function GetModules() As DataTable
            Return General.FillTable(Nothing, "Modules", "SELECT * FROM HB_tblModules ORDER BY ModuleId")
        End Function

#End Region

#Region "Themes and skins"

        ''' <summary>
        ''' Fills the DataSet's "Themes" table with the themes (ThemeId, ThemeName, IsDefaultTheme,
        ''' Status) and returns the DataSet.
        ''' </summary>
        Public Shared Function LoadThemes(ByVal Ds As DataSet) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, "Themes", Nothing, "SELECT * FROM HB_tblThemes ORDER BY ThemeId")
            Return Ds
        End Function

        ''' <summary>
        ''' The theme a customer chose, or the default theme when the customer has none, as a String.
        ''' Empty when there is neither.
        ''' </summary>
        Public Shared Function GetClientTheme(ByVal CustomerId As Object) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT ThemeId FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If value Is Nothing OrElse CInt(value) <= 0 Then
                value = General.ExecuteScalar(Nothing, "SELECT TOP 1 ThemeId FROM HB_tblThemes WHERE IsDefaultTheme = 1 ORDER BY ThemeId")
            End If
            Return General.ToText(value)
        End Function

        ''' <summary>
        ''' The company's skins (HB_tblSkins), one row each: SkinId, SkinTheme, the colour columns and
        ''' PreConfigured.
        ''' </summary>
        Public Shared Function GetSkins(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblSkins WHERE CompanyId = @CompanyId ORDER BY SkinId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The company's skins as a DataTable (the rows GetSkins reads).
        ''' </summary>
        Public Shared Function GetCompanySkins(ByVal CompanyId As Object) As DataTable
            Return General.FillTable(Nothing, "Skins",
                "SELECT * FROM HB_tblSkins WHERE CompanyId = @CompanyId ORDER BY SkinId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "Audit and messages"

        ''' <summary>
        ''' The (encrypted) audit account of work the panel does by itself for a customer of a company, e.g. a
        ''' MimeCast account saved for a WHMCS order: the same "|"-separated form as a signed-in account
        ''' (source, name, employee, host, company, kind), with source and name "System", employee 0, this
        ''' server's name as host and "Customer &lt;id&gt;" as kind.
        ''' </summary>
        Public Shared Function GetSystemAuditAccount(ByVal CustomerId As Object, ByVal CompanyId As Object) As String
            Return Utility.Utility.Encrypt("System|System|0|" & Environment.MachineName.ToLower() & "|" & General.ToInt(CompanyId) &
                                           "|Customer " & General.ToInt(CustomerId))
        End Function

        ''' <summary>
        ''' Writes one audit entry (HB_tblAuditLog). The event group, item and response type are the
        ''' integer values of Utility.Constants.EventGroup, EventItem and ResponseType. AuditAccount is the
        ''' caller's (encrypted) audit account text, stored as given. With Cmd the entry is written on the
        ''' caller's connection and transaction.
        ''' </summary>
        Public Shared Sub InsertAuditLog(ByVal EventDate As Date,
                                         ByVal EventGroup As Integer,
                                         ByVal EventItem As Integer,
                                         ByVal Title As String,
                                         ByVal Data As String,
                                         ByVal ResponseType As Integer,
                                         ByVal AuditAccount As Object,
                                         Optional ByVal Cmd As SqlCommand = Nothing)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblAuditLog (EventDate, EventGroupId, EventItemId, Title, Data, ResponseTypeId, AuditAccount) " &
                "VALUES (@EventDate, @EventGroupId, @EventItemId, @Title, @Data, @ResponseTypeId, @AuditAccount)",
                General.Param("@EventDate", EventDate),
                General.Param("@EventGroupId", EventGroup),
                General.Param("@EventItemId", EventItem),
                General.Param("@Title", If(Title, String.Empty)),
                General.Param("@Data", If(Data, String.Empty)),
                General.Param("@ResponseTypeId", ResponseType),
                General.Param("@AuditAccount", If(AuditAccount Is Nothing OrElse IsDBNull(AuditAccount), Nothing, AuditAccount.ToString())))
        End Sub

        ''' <summary>
        ''' Records an error message shown to a user (HB_tblMsg_Error): the message, the page, the
        ''' culture and language of the session and the kind of account (Provider, Reseller, Customer,
        ''' Contact).
        ''' </summary>
        Public Shared Sub SaveHB_tblMsg_Error(ByVal Cmd As SqlCommand,
                                              ByVal MessageCode As String,
                                              ByVal Message As String,
                                              ByVal PageURL As String,
                                              ByVal Culture As String,
                                              ByVal Language As String,
                                              ByVal AccountType As String)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblMsg_Error (MessageCode, Message, PageURL, Culture, Language, AccountType, CreatedDate) " &
                "VALUES (@MessageCode, @Message, @PageURL, @Culture, @Language, @AccountType, GETDATE())",
                General.Param("@MessageCode", If(MessageCode, String.Empty)),
                General.Param("@Message", If(Message, String.Empty)),
                General.Param("@PageURL", If(PageURL, String.Empty)),
                General.Param("@Culture", If(Culture, String.Empty)),
                General.Param("@Language", If(Language, String.Empty)),
                General.Param("@AccountType", If(AccountType, String.Empty)))
        End Sub

#End Region

#Region "Dashboard"

        ''' <summary>
        ''' True when the employee's role grants the permission (one of the ids AccessAllowedList
        ''' lists). Customers and unknown accounts have no permissions.
        ''' </summary>
        Public Shared Function AccessAllowed(ByVal EmployeeId As Object, ByVal PermissionId As String) As Boolean
            Return AccessAllowedList(EmployeeId).Contains("," & If(PermissionId, String.Empty).Trim() & ",")
        End Function

        ''' <summary>
        ''' The number of active reseller accounts the company sells to ("-1" and "0" mean the
        ''' provider), within the dashboard's scope (see <see cref="DashboardScope"/>).
        ''' </summary>
        Public Shared Function GetTotalResellerCustomers(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return CountInScope("SELECT COUNT(*) FROM HB_tblCustomers cu WHERE cu.StillCustomer = 1 AND cu.OwnerId <> 0 AND cu.OwnerId <> cu.CompanyId",
                                CompanyId, SubResellerId, StaffRoleId)
        End Function

        ''' <summary>
        ''' The number of the company's active end customers, within the dashboard's scope.
        ''' </summary>
        Public Shared Function GetTotalEndCustomers(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return CountInScope("SELECT COUNT(*) FROM HB_tblCustomers cu WHERE cu.StillCustomer = 1 AND cu.OwnerId = 0",
                                CompanyId, SubResellerId, StaffRoleId)
        End Function

        ''' <summary>
        ''' The number of the company's active subscriptions (neither pending, suspended nor
        ''' cancelled) of the services the caller may see: each flag lets in its service's package
        ''' types (SIP hosting counts when either SIP flag is set).
        ''' </summary>
        Public Shared Function GetTotalSubscriptions(ByVal CompanyId As Object, ByVal Exchange As Boolean, ByVal Lync As Boolean, ByVal SubResellerId As Object,
                                                     ByVal CRM As Boolean, ByVal SharePoint As Boolean, ByVal StaffRoleId As Object, ByVal WebHosting As Boolean,
                                                     ByVal MiscHosting As Boolean, ByVal ActiveDirectory As Boolean, ByVal DedicatedHosting As Boolean,
                                                     ByVal SSL As Boolean, ByVal DomainNames As Boolean, ByVal VPS As Boolean, ByVal Office365 As Boolean,
                                                     ByVal RDS As Boolean, ByVal WorkFolders As Boolean, ByVal SIPHosting As Boolean, ByVal SIPManaged As Boolean) As Integer
            Dim types As New List(Of SqlParameter)
            Dim add = Sub(allowed As Boolean, type As Utility.Constants.PackageTypes)
                          If allowed Then types.Add(General.Param("@PackageTypeId" & types.Count, CInt(type)))
                      End Sub
            add(Exchange, Utility.Constants.PackageTypes.Exchange) : add(Lync, Utility.Constants.PackageTypes.Lync)
            add(CRM, Utility.Constants.PackageTypes.CRM) : add(SharePoint, Utility.Constants.PackageTypes.SharePoint)
            add(WebHosting, Utility.Constants.PackageTypes.WebHosting) : add(MiscHosting, Utility.Constants.PackageTypes.MiscHosting)
            add(ActiveDirectory, Utility.Constants.PackageTypes.ActiveDirectory) : add(DedicatedHosting, Utility.Constants.PackageTypes.DedicatedHosting)
            add(SSL, Utility.Constants.PackageTypes.SSLCertificate) : add(DomainNames, Utility.Constants.PackageTypes.DomainNames)
            add(VPS, Utility.Constants.PackageTypes.VPS) : add(Office365, Utility.Constants.PackageTypes.Office365)
            add(RDS, Utility.Constants.PackageTypes.RDS) : add(WorkFolders, Utility.Constants.PackageTypes.Workfolders)
            add(SIPHosting OrElse SIPManaged, Utility.Constants.PackageTypes.SIPHosting)
            If types.Count = 0 Then Return 0
            Return CountInScope("SELECT COUNT(*) FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId " &
                                "WHERE s.IsCancelled = 0 AND s.IsPending = 0 AND s.IsSuspended = 0 AND s.PackageTypeId IN (" & String.Join(", ", types.Select(Function(t) t.ParameterName)) & ")",
                                CompanyId, SubResellerId, StaffRoleId, types.ToArray())
        End Function

        ''' <summary>
        ''' The number of the company's invoices that are not cancelled, within the dashboard's scope.
        ''' </summary>
        Public Shared Function GetTotalInvoices(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return CountInScope("SELECT COUNT(*) FROM HB_tblInvoices i INNER JOIN HB_tblCustomers cu ON cu.CustomerId = i.CustomerId WHERE i.Status <> 3",
                                CompanyId, SubResellerId, StaffRoleId)
        End Function

        ''' <summary>
        ''' The number of payments received on the company's invoices, within the dashboard's scope.
        ''' </summary>
        Public Shared Function GetTotalPayments(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return CountInScope("SELECT COUNT(*) FROM HB_tblInvoicePayments p INNER JOIN HB_tblCustomers cu ON cu.CustomerId = p.CustomerId WHERE 1 = 1",
                                CompanyId, SubResellerId, StaffRoleId)
        End Function

        ''' <summary>
        ''' The company's open help-desk tickets the employee handles: all of them for a super-admin,
        ''' otherwise those assigned to the employee or to nobody.
        ''' </summary>
        Public Shared Function GetTotalOpenTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object) As Integer
            Return CountTickets(CompanyId, EmployeeId, False)
        End Function

        ''' <summary>
        ''' The company's closed help-desk tickets the employee handles (as GetTotalOpenTickets).
        ''' </summary>
        Public Shared Function GetTotalClosedTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object) As Integer
            Return CountTickets(CompanyId, EmployeeId, True)
        End Function

        Private Shared Function CountTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object, ByVal Closed As Boolean) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblTickets t WHERE t.CompanyId = @CompanyId AND t.IsClosed = @Closed " &
                "AND (t.AssignedEmployeeId IN (0, @EmployeeId) OR EXISTS (SELECT 1 FROM HB_tblEmployees e INNER JOIN HB_tblRoles r ON r.RoleId = e.RoleId " &
                "WHERE e.EmployeeId = @EmployeeId AND r.IsSuperAdmin = 1))",
                General.Param("@CompanyId", DashboardCompany(CompanyId)), General.Param("@Closed", Closed), General.Param("@EmployeeId", General.ToInt(EmployeeId))))
        End Function

        ''' <summary>
        ''' The usage figures of the dashboard in one row of the named table of the DataSet: the
        ''' active subscriptions of each service (WebCount, DomainNameCount, CRMOrgCount, ExchOrgCount,
        ''' SPOrgCount, OCSOrgCount, VPSCount, O365Count, WFHOrgCount, WorkFoldersCount, RDSOrgCount,
        ''' SIPAccountsCount, HVoiceAccountsCount), the hosted organisations and directory users
        ''' (ADOrgCount, ADUserCount), the Exchange mailboxes and Skype for Business users (ExchMBCount,
        ''' OCSUserCount) and what the subscriptions of services the panel keeps no records of use, as
        ''' their servers last counted it (HB_tblSubscriptionResourceUsage: DBCount, DBUserCount,
        ''' PleskDomainsCount, CRMUserCount, SPUserCount). Of the company ("-1": the provider) and, when CustomerId is above 0, of that
        ''' customer, within the dashboard's scope.
        ''' </summary>
        Public Shared Sub GetUsageCountForReports(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal SubResellerID As Object,
                                                  ByVal Ds As DataSet, ByVal TableName As String, ByVal StaffRoleId As Object)
            Dim parameters As New List(Of SqlParameter)
            Dim scope As String = DashboardScope(CompanyId, SubResellerID, StaffRoleId, parameters)
            Dim customer As Integer = General.ToInt(CustomerId)
            If customer > 0 Then scope &= " AND cu.CustomerId = @CustomerId"
            parameters.Add(General.Param("@CustomerId", customer))
            Dim active As String = "FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId WHERE s.IsCancelled = 0 AND " & scope
            Dim columns As New List(Of String)
            For Each figure In {New With {.Name = "WebCount", .Type = Utility.Constants.PackageTypes.WebHosting},
                                New With {.Name = "DomainNameCount", .Type = Utility.Constants.PackageTypes.DomainNames},
                                New With {.Name = "CRMOrgCount", .Type = Utility.Constants.PackageTypes.CRM},
                                New With {.Name = "ExchOrgCount", .Type = Utility.Constants.PackageTypes.Exchange},
                                New With {.Name = "SPOrgCount", .Type = Utility.Constants.PackageTypes.SharePoint},
                                New With {.Name = "OCSOrgCount", .Type = Utility.Constants.PackageTypes.Lync},
                                New With {.Name = "VPSCount", .Type = Utility.Constants.PackageTypes.VPS},
                                New With {.Name = "O365Count", .Type = Utility.Constants.PackageTypes.Office365},
                                New With {.Name = "WFHOrgCount", .Type = Utility.Constants.PackageTypes.WorkFromHome},
                                New With {.Name = "WorkFoldersCount", .Type = Utility.Constants.PackageTypes.Workfolders},
                                New With {.Name = "RDSOrgCount", .Type = Utility.Constants.PackageTypes.RDS},
                                New With {.Name = "SIPAccountsCount", .Type = Utility.Constants.PackageTypes.SIPHosting},
                                New With {.Name = "HVoiceAccountsCount", .Type = Utility.Constants.PackageTypes.HostedVoice}}
                columns.Add("(SELECT COUNT(*) " & active & " AND s.PackageTypeId = @" & figure.Name & ") AS " & figure.Name)
                parameters.Add(General.Param("@" & figure.Name, CInt(figure.Type)))
            Next
            For Each figure In {New With {.Name = "DBCount", .Kind = "Database"}, New With {.Name = "DBUserCount", .Kind = "DatabaseUser"},
                                New With {.Name = "PleskDomainsCount", .Kind = "PleskDomain"}, New With {.Name = "CRMUserCount", .Kind = "CRMUser"},
                                New With {.Name = "SPUserCount", .Kind = "SharePointUser"}}
                columns.Add("(SELECT ISNULL(SUM(r.Used), 0) FROM HB_tblSubscriptionResourceUsage r INNER JOIN HB_tblSubscriptions s ON s.Id = r.SubscriptionId " &
                            "INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId WHERE s.IsCancelled = 0 AND r.ResourceKind = @" & figure.Name & " AND " & scope & ") AS " & figure.Name)
                parameters.Add(General.Param("@" & figure.Name, figure.Kind))
            Next
            columns.Add("(SELECT COUNT(*) FROM HB_tblExchangeMailboxes m INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
                        "INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId " &
                        "WHERE s.IsCancelled = 0 AND " & scope & ") AS ExchMBCount")
            columns.Add("(SELECT COUNT(*) FROM HB_tblLyncUsers u INNER JOIN HB_tblSubscriptions s ON s.Id = u.SubscriptionId " &
                        "INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId WHERE s.IsCancelled = 0 AND " & scope & ") AS OCSUserCount")
            columns.Add("(SELECT COUNT(*) FROM HB_tblHostedOrganizations o INNER JOIN HB_tblCustomers cu ON cu.CustomerId = o.CustomerId WHERE cu.StillCustomer = 1 AND " & scope & ") AS ADOrgCount")
            columns.Add("(SELECT COUNT(*) FROM HB_tblADUsers u INNER JOIN HB_tblHostedOrganizations o ON o.HostedOrgId = u.HostedOrgId " &
                        "INNER JOIN HB_tblCustomers cu ON cu.CustomerId = o.CustomerId WHERE cu.StillCustomer = 1 AND " & scope & ") AS ADUserCount")
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing, "SELECT " & String.Join(", ", columns), parameters.ToArray())
        End Sub

        ''' <summary>
        ''' Counts the rows of a query on customers (alias cu) within the dashboard's scope; the query
        ''' ends with its WHERE conditions, to which the scope is added. Values are the query's own parameters.
        ''' </summary>
        Private Shared Function CountInScope(ByVal Sql As String, ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object,
                                             ByVal ParamArray Values As SqlParameter()) As Integer
            Dim parameters As New List(Of SqlParameter)(Values)
            Dim scope As String = DashboardScope(CompanyId, SubResellerId, StaffRoleId, parameters)
            Return General.ToInt(General.ExecuteScalar(Nothing, Sql & " AND " & scope, parameters.ToArray()))
        End Function

        ''' <summary>
        ''' The customers (alias cu) a dashboard of the company shows: the company's own ("-1" and "0":
        ''' the provider's); for a sub-reseller's staff member (SubResellerId, the employee) only the
        ''' customers of the staff member's company; nothing for a StaffRoleId that is not a role of the
        ''' company.
        ''' </summary>
        Friend Shared Function DashboardScope(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object,
                                              ByVal Parameters As List(Of SqlParameter)) As String
            Parameters.Add(General.Param("@ScopeCompanyId", DashboardCompany(CompanyId)))
            Parameters.Add(General.Param("@SubResellerId", General.ToInt(SubResellerId)))
            Parameters.Add(General.Param("@StaffRoleId", General.ToInt(StaffRoleId)))
            Return "cu.CompanyId = @ScopeCompanyId " &
                   "AND (@SubResellerId <= 0 OR cu.CompanyId = (SELECT e.CompanyId FROM HB_tblEmployees e WHERE e.EmployeeId = @SubResellerId)) " &
                   "AND (@StaffRoleId <= 0 OR EXISTS (SELECT 1 FROM HB_tblRoles sr WHERE sr.RoleId = @StaffRoleId AND sr.CompanyId = @ScopeCompanyId))"
        End Function

        Private Shared Function DashboardCompany(ByVal CompanyId As Object) As Integer
            Dim id As Integer = General.ToInt(CompanyId)
            Return If(id <= 0, 1, id)
        End Function

#End Region

#Region "API users and sign-in"

        ''' <summary>
        ''' The API user whose login and password these are: an employee marked IsAPIUser, still
        ''' employed, of an active company. The row holds EmployeeId, CompanyId, FirstName, LastName and
        ''' APIAllowedIPs (the client addresses the user may call from, comma separated; empty: any).
        ''' No row when the credentials match no such user. Logins are compared without regard to case,
        ''' passwords exactly (both are stored encrypted, see <see cref="EncryptLogin"/>).
        ''' </summary>
        Public Shared Function AuthenticateAPIRequest(ByVal UserName As Object, ByVal UserPassword As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT e.EmployeeId, e.CompanyId, e.FirstName, e.LastName, e.APIAllowedIPs FROM HB_tblEmployees e " &
                "INNER JOIN HB_tblCompanies c ON c.CompanyId = e.CompanyId " &
                "WHERE e.PassportLogin = @Login AND e.PassportPassword = @Password " &
                "AND e.IsAPIUser = 1 AND e.IsStillEmployee = 1 AND c.IsActive = 1",
                General.Param("@Login", EncryptLogin(General.ToText(UserName))),
                General.Param("@Password", Utility.Utility.Encrypt(General.ToText(UserPassword))))
        End Function

        ''' <summary>
        ''' Sets a new password for the company's employee who signs in with the login. Throws "No records found"
        ''' when no employee of the company still employed has that login, and ArgumentException for an empty password.
        ''' </summary>
        Public Shared Sub ResetEmployeePassword(ByVal CompanyId As Integer, ByVal LoginName As String, ByVal NewPassword As String)
            If String.IsNullOrEmpty(NewPassword) Then Throw New ArgumentException("The new password is empty.", NameOf(NewPassword))
            Dim changed As Integer = General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblEmployees SET PassportPassword = @Password WHERE PassportLogin = @Login AND CompanyId = @CompanyId AND IsStillEmployee = 1",
                General.Param("@Password", Utility.Utility.Encrypt(NewPassword)),
                General.Param("@Login", EncryptLogin(LoginName)), General.Param("@CompanyId", CompanyId))
            If changed = 0 Then Throw New DataException("No records found: no employee signs in as '" & LoginName & "'.")
        End Sub

        ''' <summary>
        ''' A login as the panel stores it (PassportLogin of employees and customers): trimmed, in lower
        ''' case, encrypted with Utility.Encrypt. Equal logins in any case give equal stored values, so a
        ''' login is found by comparing the stored value.
        ''' </summary>
        Public Shared Function EncryptLogin(ByVal Login As String) As String
            Return Utility.Utility.Encrypt(If(Login, String.Empty).Trim().ToLowerInvariant())
        End Function

        ''' <summary>
        ''' The address of the passwordless (FIDO2 / WebAuthn) sign-in service, without a trailing "/"
        ''' (appSetting "PasswordlessAuthAppUrl"). Throws ConfigurationErrorsException when it is not set.
        ''' </summary>
        Public Shared Function PasswordlessAuthAppUrl() As String
            Dim url As String = General.RequiredAppSetting("PasswordlessAuthAppUrl", "the passwordless sign-in service's address")
            Return url.Trim().TrimEnd("/"c)
        End Function

#End Region

#Region "Uploads"

        ''' <summary>
        ''' The file types users may upload (by extension).
        ''' </summary>
        Private Shared ReadOnly AllowedUploadExtensions As String() = {
            ".csv", ".txt", ".xls", ".xlsx", ".xml", ".json", ".pdf", ".doc", ".docx",
            ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico", ".zip", ".pfx", ".cer", ".crt"}

        ''' <summary>
        ''' The allowed types that are text, checked for markup.
        ''' </summary>
        Private Shared ReadOnly TextUploadExtensions As String() = {".csv", ".txt", ".xml", ".json"}

        ''' <summary>
        ''' Text whose presence near the start of an upload marks it as script or server markup.
        ''' </summary>
        Private Shared ReadOnly ForbiddenUploadMarkers As String() = {"<script", "<%", "<?php", "<!--#", "<html", "javascript:"}

        ''' <summary>
        ''' Decides whether an uploaded file may be stored: its name and the path it will be saved under
        ''' must carry the same allowed extension, and its first bytes must be neither an executable
        ''' (MZ / ELF header) nor, for text types, script or server markup. The stream's position is restored.
        ''' AuditAccount names the uploader for the caller's records; it does not change the decision.
        ''' </summary>
        Public Shared Function IsFileUploadAllowed(ByVal Content As Stream, ByVal FileName As String, ByVal SavePath As String, ByVal AuditAccount As Object) As Boolean
            If String.IsNullOrWhiteSpace(FileName) Then Return False
            Dim ext As String = Path.GetExtension(FileName.Trim()).ToLowerInvariant()
            If Array.IndexOf(AllowedUploadExtensions, ext) < 0 Then Return False
            If Not String.IsNullOrWhiteSpace(SavePath) AndAlso Path.GetExtension(SavePath.Trim()).ToLowerInvariant() <> ext Then Return False
            If FileName.IndexOf(ChrW(0)) >= 0 Then Return False
            If Content Is Nothing Then Return True

            Dim head(4095) As Byte
            Dim count As Integer = 0
            Dim startPosition As Long = 0
            If Content.CanSeek Then startPosition = Content.Position
            Try
                Dim n As Integer
                Do
                    n = Content.Read(head, count, head.Length - count)
                    count += n
                Loop While n > 0 AndAlso count < head.Length
            Finally
                If Content.CanSeek Then Content.Position = startPosition
            End Try

            If count >= 2 AndAlso head(0) = AscW("M"c) AndAlso head(1) = AscW("Z"c) Then Return False
            If count >= 4 AndAlso head(0) = &H7F AndAlso head(1) = AscW("E"c) AndAlso head(2) = AscW("L"c) AndAlso head(3) = AscW("F"c) Then Return False
            If Array.IndexOf(TextUploadExtensions, ext) >= 0 Then
                Dim headText As String = System.Text.Encoding.UTF8.GetString(head, 0, count).ToLowerInvariant()
                For Each marker As String In ForbiddenUploadMarkers
                    If headText.Contains(marker) Then Return False
                Next
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
