Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Customers (HB_tblCustomers) and their contacts (HB_tblCustomerContacts). A customer whose
    ''' OwnerId is not 0 stands for the company OwnerId (a reseller's account with its parent company,
    ''' or the provider's own account).
    ''' </summary>
    Partial Public Class Clients

        ''' <summary>
        ''' The customer row: FirstName, LastName, CompanyName, PrimaryEmail, CompanyId, OwnerId,
        ''' LocaleId, LanguageId, PassportLogin, PassportPassword, StillCustomer, LinkedADUserId…
        ''' An unknown customer throws an exception whose message contains "No records found".
        ''' </summary>
        Public Shared Function GetCustomerByCustomerId(ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("customer " & General.ToText(CustomerId), "SELECT * FROM HB_tblCustomers WHERE CustomerId = @Id", General.Param("@Id", General.ToInt(CustomerId)))
        End Function

        ''' <summary>
        ''' The customer row, only if the customer belongs to the company.
        ''' </summary>
        Public Shared Function GetCustomer(ByVal CustomerId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The customer whose own white-label address (ClientWhiteLabelURL) contains the given
        ''' "//host/" text, with the customer's branding columns (ClientCPLogo, CLoginLogo,
        ''' ShowLogoOnHeader, ClientCPBName, ClientCPBackground, CompanyName, ClientCWUrl,
        ''' ClientWhiteLabelURL, ClientCopyRightText). No row when no customer claims the address.
        ''' </summary>
        Public Shared Function GetCustomerByURL(ByVal URL As String) As SqlDataReader
            If String.IsNullOrWhiteSpace(URL) Then
                Return General.ExecuteReader(Nothing, "SELECT * FROM HB_tblCustomers WHERE 1 = 0")
            End If
            Dim pattern As String = "%" & URL.Trim() & "%"
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblCustomers WHERE ClientWhiteLabelURL <> N'' AND ClientWhiteLabelURL LIKE @Pattern AND StillCustomer = 1 ORDER BY CustomerId",
                General.Param("@Pattern", pattern))
        End Function

        ''' <summary>
        ''' The customer's contacts (ContactId, FirstName, LastName, PrimaryEmail — stored encrypted…).
        ''' </summary>
        Public Shared Function GetClientContacts(ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblCustomerContacts WHERE CustomerId = @CustomerId ORDER BY ContactId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
        End Function

        ''' <summary>
        ''' The customer the billing system (WHMCS) knows by its client id, only among the company's
        ''' customers: the customer row (CustomerId, OwnerId…). Throws an exception whose message contains
        ''' "No records found" when none matches (callers then create the customer).
        ''' </summary>
        Public Shared Function GetCustomerByWHMCSUserId(ByVal WHMCSUserId As Object, ByVal CompanyId As Object) As SqlDataReader
            Dim reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblCustomers WHERE WHMCS_UserId = @WHMCSUserId AND WHMCS_UserId > 0 AND CompanyId = @CompanyId ORDER BY CustomerId",
                General.Param("@WHMCSUserId", General.ToInt(WHMCSUserId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If Not reader.HasRows Then
                reader.Close()
                Throw New DataException("No records found: no customer of company " & General.ToText(CompanyId) & " has WHMCS client id " & General.ToText(WHMCSUserId) & ".")
            End If
            Return reader
        End Function

        ''' <summary>
        ''' The administrator of a company: its default employee, else its first employee with a
        ''' super-admin role (EmployeeID, FirstName, LastName, CompanyId). Only employees still employed.
        ''' No row when the company has none.
        ''' </summary>
        Public Shared Function GetAdminEmployeeofCompany(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 e.EmployeeId AS EmployeeID, e.FirstName, e.LastName, e.CompanyId FROM HB_tblEmployees e " &
                "LEFT JOIN HB_tblRoles r ON r.RoleId = e.RoleId " &
                "WHERE e.CompanyId = @CompanyId AND e.IsStillEmployee = 1 AND e.IsAPIUser = 0 AND (e.IsDefault = 1 OR r.IsSuperAdmin = 1) " &
                "ORDER BY e.IsDefault DESC, e.EmployeeId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The number of clients the installation serves, which the licence limits: every active
        ''' customer account except the accounts that stand for a company in that company itself (the
        ''' provider's own account). Resellers' accounts count as clients of their parent company.
        ''' </summary>
        Public Shared Function NClients() As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblCustomers WHERE StillCustomer = 1 AND OwnerId <> CompanyId"))
        End Function

        ''' <summary>
        ''' Checks that an account signs in with the login: a customer, an employee or a customer's
        ''' contact (contacts sign in with their e-mail address). Returns normally when one does and
        ''' throws an exception whose message contains "No records found" when none does.
        ''' </summary>
        Public Shared Sub CheckCustomer(ByVal Login As String)
            Dim storedLogin As String = SystemSettings.EncryptLogin(Login)
            Dim found As Object = General.ExecuteScalar(Nothing,
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM HB_tblCustomers WHERE PassportLogin = @Login) " &
                "OR EXISTS (SELECT 1 FROM HB_tblEmployees WHERE PassportLogin = @Login AND IsStillEmployee = 1) " &
                "OR EXISTS (SELECT 1 FROM HB_tblCustomerContacts WHERE PrimaryEmail = @Login) THEN 1 ELSE 0 END",
                General.Param("@Login", storedLogin))
            If General.ToInt(found) = 0 Then Throw New DataException("No records found: no account signs in as '" & Login & "'.")
        End Sub

        ''' <summary>
        ''' Sets the customer's time zone: a Windows time-zone id the panel knows (HB_tblTimeZones, e.g.
        ''' "W. Europe Standard Time"). An unknown id throws ArgumentException, a customer that does not
        ''' exist "No records found".
        ''' </summary>
        Public Shared Sub UpdateCustomerTimeZone(ByVal CustomerId As Object, ByVal TimeZone As String)
            Dim known As Object = General.ExecuteScalar(Nothing,
                "SELECT TimeZone FROM HB_tblTimeZones WHERE TimeZone = @TimeZone",
                General.Param("@TimeZone", If(TimeZone, String.Empty).Trim()))
            If known Is Nothing Then Throw New ArgumentException("Unknown time zone '" & TimeZone & "'.", NameOf(TimeZone))
            UpdateCustomerColumn(Nothing, CustomerId, "TimeZone", known.ToString())
        End Sub

        ''' <summary>
        ''' Sets the customer's language (an active language of HB_tblLanguages) and locale: NewLocaleId
        ''' when given, else CurrentLocaleId, the locale the customer has. An unknown language throws
        ''' ArgumentException. With Cmd the change is written on the caller's connection and transaction.
        ''' </summary>
        Public Shared Sub UpdateCustomerLanguageId(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal LanguageId As Object,
                                                   ByVal NewLocaleId As Object, ByVal CurrentLocaleId As Object)
            Dim language As Object = General.ExecuteScalar(Cmd,
                "SELECT LanguageId FROM HB_tblLanguages WHERE LanguageId = @LanguageId AND IsActive = 1",
                General.Param("@LanguageId", General.ToInt(LanguageId)))
            If language Is Nothing Then Throw New ArgumentException("Unknown language " & General.ToText(LanguageId) & ".", NameOf(LanguageId))
            Dim localeId As Integer = General.ToInt(If(NewLocaleId, CurrentLocaleId), 1)
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblCustomers SET LanguageId = @LanguageId, LocaleId = @LocaleId WHERE CustomerId = @CustomerId",
                General.Param("@LanguageId", CInt(language)),
                General.Param("@LocaleId", localeId),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If changed = 0 Then Throw New DataException("No records found: customer " & General.ToText(CustomerId) & ".")
        End Sub

        ''' <summary>
        ''' Sets the customer's default payment group (the currency new orders are billed in). The group
        ''' must belong to the customer's company, else ArgumentException.
        ''' </summary>
        Public Shared Sub UpdateCustomerDefaultCurrency(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal PaymentGroupId As Object)
            Dim group As Object = General.ExecuteScalar(Cmd,
                "SELECT g.PGID FROM HB_tblPaymentGroups g INNER JOIN HB_tblCustomers c ON c.CompanyId = g.CompanyId " &
                "WHERE g.PGID = @PGID AND c.CustomerId = @CustomerId",
                General.Param("@PGID", General.ToInt(PaymentGroupId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If group Is Nothing Then
                Throw New ArgumentException("Payment group " & General.ToText(PaymentGroupId) & " is not one of the customer's company.", NameOf(PaymentGroupId))
            End If
            UpdateCustomerColumn(Cmd, CustomerId, "DefaultPGID", CInt(group))
        End Sub

        ''' <summary>
        ''' True for a commission-based reseller company (BusinessObjects.BusinessObjectsExtension.IsCommissionBasedReseller:
        ''' a reseller whose ResellerType is 0); False for the provider (company 1) and product-based resellers.
        ''' </summary>
        Public Shared Function IsCommissionReseller(ByVal CompanyId As Object) As Boolean
            Return BusinessObjects.BusinessObjectsExtension.IsCommissionBasedReseller(General.ToInt(CompanyId))
        End Function

        ''' <summary>
        ''' Writes one column of a customer; Column is one of this class's own constant names.
        ''' </summary>
        Private Shared Sub UpdateCustomerColumn(ByVal Cmd As SqlCommand, ByVal CustomerId As Object, ByVal Column As String, ByVal Value As Object)
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblCustomers SET " & Column & " = @Value WHERE CustomerId = @CustomerId",
                General.Param("@Value", Value),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If changed = 0 Then Throw New DataException("No records found: customer " & General.ToText(CustomerId) & ".")
        End Sub

    End Class

End Namespace
