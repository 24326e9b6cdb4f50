Imports System.Data.SqlClient
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports General = RendaVik.TalriRel.DBCore.General
Imports SystemSettings = RendaVik.TalriRel.DBCore.SystemSettings

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A reseller: a company that sells the panel's services to its own customers, together with its
    ''' account as a customer of its parent company (the account's OwnerId is the reseller company).
    ''' The customer details are the account's; the Company... and department details are the reseller
    ''' company's (HB_tblCompanies). The reseller's administrator signs in with the account's login
    ''' and password.
    ''' </summary>
    <Serializable()>
    Public Class ResellerCustomer
        Inherits Customer

#Region "Properties"
        ''' <summary>
        ''' The reseller company's own address, kept in HB_tblCompanies. CompanyParameters writes it
        ''' there, and any empty part falls back to the account's matching field, so Address1 ""
        ''' with the account's Address1 "12 Main St" stores "12 Main St". GetResellerByCredentials
        ''' reads it back from the R-prefixed columns.
        ''' </summary>
        Public Property CompanyAddress1 As String = String.Empty
        Public Property CompanyAddress2 As String = String.Empty
        Public Property CompanyCity As String = String.Empty
        ''' <summary>
        ''' Only StateName is written to or read from the company row. CompanyParameters reads it
        ''' through ?., so a Nothing state falls back to the account's State name.
        ''' </summary>
        Public Property CompanyState As New StateInfo
        Public Property CompanyProvince As String = String.Empty
        Public Property CompanyZipCode As String = String.Empty
        ''' <summary>
        ''' Create and Update look this up with CountryInfo.Find. When Find returns Nothing, the
        ''' account's Country is used, and only its CountryId reaches the company row.
        ''' </summary>
        Public Property CompanyCountry As New CountryInfo
        Public Property CompanyPhone As String = String.Empty
        Public Property CompanyFax As String = String.Empty
        ''' <summary>
        ''' The department contacts go to the company row as given. Nothing becomes an empty string,
        ''' and unlike the address they never fall back to the account's values.
        ''' </summary>
        Public Property BillingEmail As String = String.Empty
        Public Property BillingPhone As String = String.Empty
        Public Property BillingSignature As String = String.Empty
        Public Property SalesEmail As String = String.Empty
        Public Property SalesPhone As String = String.Empty
        Public Property SalesSignature As String = String.Empty
        Public Property SupportEmail As String = String.Empty
        Public Property SupportPhone As String = String.Empty
        Public Property SupportSignature As String = String.Empty
#End Region

#Region "Account life cycle"
        ''' <summary>
        ''' Creates the reseller under the company, all or nothing: the reseller company (with the
        ''' parent's time zone, locale, language, password policy and default currency), its settings,
        ''' a super-admin role, its administrator (signing in with this login and password) and its
        ''' account as the company's customer. The answer carries the account's customer id.
        ''' </summary>
        Public Function CreateReseller(ByVal CompanyId As Integer) As ResponseArguments
            ' The same title heads every answer this method returns, whether it succeeds, refuses
            ' or fails.
            Const Title As String = "Create Reseller Customer"
            Try
                ' The name is filled before CheckDetails, so the check sees the derived name. For
                ' example, FirstName "Ann" with an empty LastName gives "Ann " trimmed to "Ann".
                If String.IsNullOrWhiteSpace(CompanyName) Then CompanyName = (FirstName & " " & LastName).Trim()
                ' A non-Nothing answer from the check is returned unchanged, and nothing is
                ' written to the database.
                Dim refused As ResponseArguments = CheckDetails(Title, True, 0, 0)
                If refused IsNot Nothing Then Return refused
                ' ExecuteScalar gives Nothing when no row matches. A missing or inactive parent is
                ' therefore refused before the transaction starts, and the INSERT…SELECT
                ' statements below, which copy from the parent's rows, have a parent row to copy.
                If General.ExecuteScalar(Nothing, "SELECT CompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId AND IsActive = 1",
                                         General.Param("@CompanyId", CompanyId)) Is Nothing Then
                    Return New ResponseArguments(Title, ResponseCodes.UnableToFindCompanyId, "Company " & CompanyId & " is not an active company.", False)
                End If
                ' The country is settled once, outside the transaction, and every company write
                ' uses it.
                Dim resellerCountry As CountryInfo = If(CountryInfo.Find(CompanyCountry), Country)
                Dim accountId As Integer
                ' Every insert runs on the same cmd inside one InTransaction call. The order
                ' matters: the company comes first because its new id keys every later row, and
                ' the role comes before the employee because the employee needs RoleId. An
                ' exception escapes to the Catch below, and accountId is only assigned when the
                ' lambda reaches its last insert.
                General.InTransaction(
                    Sub(cmd)
                        ' The row is inserted by selecting from the parent's row, so TimeZone,
                        ' LocaleId and LanguageId are copied from the parent. The new company is
                        ' marked active with ResellerType 0, and ParentCompanyId links it back.
                        Dim newCompanyId As Integer = General.ExecuteInsert(cmd,
                            "INSERT INTO HB_tblCompanies (ParentCompanyId, CName, " & CompanyColumns & ", IsActive, ResellerType, TimeZone, LocaleId, LanguageId, CreatedDate) " &
                            "SELECT @ParentId, @CompanyName, " & CompanyValues & ", 1, 0, TimeZone, LocaleId, LanguageId, GETDATE() FROM HB_tblCompanies WHERE CompanyId = @ParentId",
                            CompanyParameters(resellerCountry, General.Param("@ParentId", CompanyId)))
                        ' The parent's PasswordPolicy is copied. If the parent has no settings
                        ' row, the SELECT yields nothing and the reseller gets no settings row.
                        General.ExecuteNonQuery(cmd,
                            "INSERT INTO HB_tblCompanySettings (CompanyId, PasswordPolicy) SELECT @ResellerId, PasswordPolicy FROM HB_tblCompanySettings WHERE CompanyId = @ParentId",
                            General.Param("@ResellerId", newCompanyId), General.Param("@ParentId", CompanyId))
                        ' Only the parent's default payment group is copied, and it is marked
                        ' default for the reseller. A parent without a default group leaves the
                        ' reseller with no payment group.
                        General.ExecuteNonQuery(cmd,
                            "INSERT INTO HB_tblPaymentGroups (CompanyId, PGName, CurrencySymbol, CurrencyCode, IsDefault) " &
                            "SELECT @ResellerId, PGName, CurrencySymbol, CurrencyCode, 1 FROM HB_tblPaymentGroups WHERE CompanyId = @ParentId AND IsDefault = 1",
                            General.Param("@ResellerId", newCompanyId), General.Param("@ParentId", CompanyId))
                        ' The role's new id is taken from this insert and is needed by the
                        ' administrator's row that follows.
                        Dim roleId As Integer = General.ExecuteInsert(cmd,
                            "INSERT INTO HB_tblRoles (CompanyId, RoleName, IsSuperAdmin, IsReadOnly) VALUES (@ResellerId, N'Super Admin', 1, 0)",
                            General.Param("@ResellerId", newCompanyId))
                        ' The login goes through SystemSettings.EncryptLogin and the password
                        ' through Utility.Encrypt, the same forms UpdateReseller and
                        ' GetResellerByCredentials compare with. A LocaleId of zero or less is
                        ' stored as 1.
                        General.ExecuteNonQuery(cmd,
                            "INSERT INTO HB_tblEmployees (CompanyId, RoleId, FirstName, LastName, PrimaryEmail, PassportLogin, PassportPassword, LocaleId, IsStillEmployee, IsDefault, CreatedDate) " &
                            "VALUES (@ResellerId, @RoleId, @FirstName, @LastName, @PrimaryEmail, @PassportLogin, @PassportPassword, @LocaleId, 1, 1, GETDATE())",
                            General.Param("@ResellerId", newCompanyId), General.Param("@RoleId", roleId),
                            General.Param("@FirstName", FirstName.Trim()), General.Param("@LastName", LastName.Trim()),
                            General.Param("@PrimaryEmail", PrimaryEmail), General.Param("@PassportLogin", SystemSettings.EncryptLogin(PassportLogin)),
                            General.Param("@PassportPassword", Utility.Utility.Encrypt(PassportPassword)), General.Param("@LocaleId", If(LocaleId > 0, LocaleId, 1)))
                        ' DetailParameters supplies the account's own values, and @ResellerId is
                        ' added so that the account's OwnerId is the new company while CompanyId
                        ' stays the parent. GetResellerByCredentials relies on that split through
                        ' OwnerId <> CompanyId.
                        Dim values As New List(Of SqlParameter)(DetailParameters(CompanyId, True)) From {General.Param("@ResellerId", newCompanyId)}
                        accountId = General.ExecuteInsert(cmd,
                            "INSERT INTO HB_tblCustomers (CompanyId, OwnerId, " & DetailColumns & ", PassportPassword, IsPendingForSetup, IsFraud, CreatedDate) " &
                            "VALUES (@CompanyId, @ResellerId, " & DetailValues & ", @PassportPassword, @IsPendingForSetup, @IsFraud, GETDATE())",
                            values.ToArray())
                    End Sub)
                ' The inherited CustomerId is set only after the transaction returned without an
                ' exception.
                CustomerId = accountId
                Return New ResponseArguments(Title, ResponseCodes.Success, "Reseller created successfully.", True, accountId.ToString())
            Catch ex As Exception
                ' Any exception, including one from inside the transaction, becomes a
                ' GeneralException answer carrying ex.Message instead of propagating.
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, "Error in creating reseller. Details: " & ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Writes these details over the company's reseller account CustomerId and its reseller
        ''' company: the account's details (as Customer.UpdateCustomer), the company's name, address
        ''' and department contacts, and the administrator's name, login and (when given) password.
        ''' </summary>
        Public Function UpdateReseller(ByVal CompanyId As Integer, ByVal CustomerId As String) As ResponseArguments
            Const Title As String = "Update Reseller Customer"
            Try
                ' The id arrives as a string and is converted with ToInt before every lookup.
                Dim id As Integer = General.ToInt(CustomerId)
                Dim ownerCompanyId As Integer
                ' IsResellerCustomer fills ownerCompanyId, the reseller company, through its
                ' second argument. Because OrElse short-circuits, Load, which must also find the
                ' account within this company, runs only for a reseller account.
                If Not IsResellerCustomer(id, ownerCompanyId) OrElse Load(id, CompanyId) Is Nothing Then
                    Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "Reseller " & id & " was not found in the company.", False)
                End If
                If String.IsNullOrWhiteSpace(CompanyName) Then CompanyName = (FirstName & " " & LastName).Trim()
                ' This check runs against the existing account id and its reseller company, unlike
                ' the create path, which passes zeros.
                Dim refused As ResponseArguments = CheckDetails(Title, False, id, ownerCompanyId)
                If refused IsNot Nothing Then Return refused
                Dim resellerCountry As CountryInfo = If(CountryInfo.Find(CompanyCountry), Country)
                ' The new login is encrypted once, before the transaction, and is compared in the
                ' same encrypted form as it is stored.
                Dim adminLogin As String = SystemSettings.EncryptLogin(PassportLogin)
                General.InTransaction(
                    Sub(cmd)
                        ' The account's current login must be read before UpdateRow overwrites it.
                        ' The administrator's row is found by that old login, the same encrypted
                        ' value CreateReseller stored in both tables. If it were read afterwards,
                        ' the employee update would search for the new login.
                        Dim previousLogin As Object = General.ExecuteScalar(cmd, "SELECT PassportLogin FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                                                                           General.Param("@CustomerId", id))
                        ' UpdateRow comes from Customer. It rewrites the account row on the same
                        ' command, so it is part of the same transaction.
                        UpdateRow(cmd, CompanyId, id)
                        ' Builds "col = @col" pairs from CompanyColumns, e.g. "CompanyName,
                        ' FirstName" becomes "CompanyName = @CompanyName, FirstName = @FirstName".
                        ' Each column therefore needs a parameter of the same name in
                        ' CompanyParameters.
                        Dim assignments As String = String.Join(", ", CompanyColumns.Split(","c).Select(Function(c) c.Trim() & " = @" & c.Trim()))
                        General.ExecuteNonQuery(cmd, "UPDATE HB_tblCompanies SET CName = @CompanyName, " & assignments & " WHERE CompanyId = @ResellerId",
                                                CompanyParameters(resellerCountry, General.Param("@ResellerId", ownerCompanyId)))
                        ' An empty or Nothing password leaves the stored password unchanged. The
                        ' @PassportPassword parameter is still passed below, but the SQL text does
                        ' not use it.
                        Dim password As String = If(String.IsNullOrEmpty(PassportPassword), String.Empty, ", PassportPassword = @PassportPassword")
                        ' If no employee of the reseller company has the previous login, no row
                        ' changes and no error is raised.
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblEmployees SET FirstName = @FirstName, LastName = @LastName, PrimaryEmail = @PrimaryEmail, PassportLogin = @NewLogin" & password & " " &
                            "WHERE CompanyId = @ResellerId AND PassportLogin = @PreviousLogin",
                            General.Param("@FirstName", FirstName.Trim()), General.Param("@LastName", LastName.Trim()),
                            General.Param("@PrimaryEmail", PrimaryEmail), General.Param("@NewLogin", adminLogin),
                            General.Param("@PassportPassword", Utility.Utility.Encrypt(If(PassportPassword, String.Empty))),
                            General.Param("@ResellerId", ownerCompanyId), General.Param("@PreviousLogin", previousLogin))
                    End Sub)
                ' Me is needed because the CustomerId parameter hides the inherited property.
                Me.CustomerId = id
                ResellerId = ownerCompanyId
                Return New ResponseArguments(Title, ResponseCodes.Success, "Reseller updated successfully.", True, id.ToString())
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, "Error in updating reseller. Details: " & ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Cancels the company's reseller account with its subscriptions and deactivates the reseller
        ''' company (its staff and API users can no longer sign in).
        ''' </summary>
        Public Shared Function CancelResellerCustomer(ByVal CustomerId As Integer, ByVal EmployeeId As Integer, ByVal CompanyId As Integer) As ResponseArguments
            Return Cancel("Cancel Reseller Customer", CustomerId, EmployeeId, CompanyId, True)
        End Function

        ''' <summary>
        ''' The company's active reseller whose account signs in with the login and password, with its
        ''' company's details, or Nothing.
        ''' </summary>
        Public Shared Function GetResellerByCredentials(ByVal Login As String, ByVal Password As String, ByVal CompanyId As Integer) As ResellerCustomer
            ' Login and password are compared in their encrypted forms, with a Nothing password
            ' treated as empty. The condition OwnerId <> CompanyId admits only accounts owned by
            ' another company, meaning reseller accounts, and StillCustomer = 1 excludes cancelled
            ' ones.
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT c.*, n.CountryName, n.Country_ISO_2, r.Address1 AS RAddress1, r.Address2 AS RAddress2, r.City AS RCity, r.State AS RState, " &
                "r.Province AS RProvince, r.PostalCode AS RPostalCode, r.CountryId AS RCountryId, r.Phone AS RPhone, r.Fax AS RFax, r.BillingEmail, r.BillingPhone, " &
                "r.BillingSignature, r.SalesEmail, r.SalesPhone, r.SalesSignature, r.SupportEmail, r.SupportPhone, r.SupportSignature " &
                "FROM HB_tblCustomers c INNER JOIN HB_tblCompanies r ON r.CompanyId = c.OwnerId LEFT JOIN HB_tblCountries n ON n.CountryId = c.CountryId " &
                "WHERE c.PassportLogin = @Login AND c.PassportPassword = @Password AND c.CompanyId = @CompanyId AND c.StillCustomer = 1 AND c.OwnerId <> c.CompanyId",
                General.Param("@Login", SystemSettings.EncryptLogin(Login)),
                General.Param("@Password", Utility.Utility.Encrypt(If(Password, String.Empty))),
                General.Param("@CompanyId", CompanyId))
                ' No matching account, or a wrong password, gives Nothing rather than an error.
                If Not reader.Read() Then Return Nothing
                Dim reseller As New ResellerCustomer
                ' Fill, inherited from Customer, reads the account's columns. The reseller
                ' company's details follow from the R-prefixed aliases, so the two sets of
                ' same-named columns do not clash.
                reseller.Fill(reader)
                ' A DBNull column turns into an empty string through ToString.
                reseller.CompanyAddress1 = reader("RAddress1").ToString()
                reseller.CompanyAddress2 = reader("RAddress2").ToString()
                reseller.CompanyCity = reader("RCity").ToString()
                ' Only the state's name is known here, matching what CompanyParameters writes.
                reseller.CompanyState = New StateInfo With {.StateName = reader("RState").ToString()}
                reseller.CompanyProvince = reader("RProvince").ToString()
                reseller.CompanyZipCode = reader("RPostalCode").ToString()
                ' An id that CountryInfo.Find cannot match leaves an empty CountryInfo rather than
                ' Nothing.
                reseller.CompanyCountry = If(CountryInfo.Find(New CountryInfo With {.CountryId = CInt(reader("RCountryId"))}), New CountryInfo)
                reseller.CompanyPhone = reader("RPhone").ToString()
                reseller.CompanyFax = reader("RFax").ToString()
                reseller.BillingEmail = reader("BillingEmail").ToString()
                reseller.BillingPhone = reader("BillingPhone").ToString()
                reseller.BillingSignature = reader("BillingSignature").ToString()
                reseller.SalesEmail = reader("SalesEmail").ToString()
                reseller.SalesPhone = reader("SalesPhone").ToString()
                reseller.SalesSignature = reader("SalesSignature").ToString()
                reseller.SupportEmail = reader("SupportEmail").ToString()
                reseller.SupportPhone = reader("SupportPhone").ToString()
                reseller.SupportSignature = reader("SupportSignature").ToString()
                Return reseller
            End Using
        End Function
#End Region

#Region "Data"
        ''' <summary>
        ''' The reseller company's columns these details fill (besides CName, the company name too).
        ''' </summary>
        Private Const CompanyColumns As String =
            "CompanyName, FirstName, LastName, Address1, Address2, City, State, Province, PostalCode, CountryId, Phone, Fax, " &
            "BillingEmail, BillingPhone, BillingSignature, SalesEmail, SalesPhone, SalesSignature, SupportEmail, SupportPhone, SupportSignature"
        ''' <summary>
        ''' The INSERT in CreateReseller pairs these values with CompanyColumns by position, so both
        ''' lists must keep the same order and count.
        ''' </summary>
        Private Const CompanyValues As String =
            "@CompanyName, @FirstName, @LastName, @Address1, @Address2, @City, @State, @Province, @PostalCode, @CountryId, @Phone, @Fax, " &
            "@BillingEmail, @BillingPhone, @BillingSignature, @SalesEmail, @SalesPhone, @SalesSignature, @SupportEmail, @SupportPhone, @SupportSignature"

        ''' <summary>
        ''' The values of the company columns; the account's own address fills what the company's
        ''' leaves empty.
        ''' </summary>
        Private Function CompanyParameters(ByVal ResellerCountry As CountryInfo, ByVal ParamArray More() As SqlParameter) As SqlParameter()
            ' Returns the first non-blank of the two, trimmed. For example, own "  " with fallback
            ' "12 Main St" gives "12 Main St", own " Suite 4 " gives "Suite 4", and both Nothing
            ' gives "".
            Dim firstOf As Func(Of String, String, String) = Function(own, fallback) If(String.IsNullOrWhiteSpace(own), If(fallback, String.Empty), own).Trim()
            Dim values As New List(Of SqlParameter) From {
                General.Param("@CompanyName", CompanyName.Trim()), General.Param("@FirstName", FirstName.Trim()), General.Param("@LastName", LastName.Trim()),
                General.Param("@Address1", firstOf(CompanyAddress1, Address1)), General.Param("@Address2", firstOf(CompanyAddress2, Address2)),
                General.Param("@City", firstOf(CompanyCity, City)), General.Param("@State", firstOf(CompanyState?.StateName, State?.StateName)),
                General.Param("@Province", firstOf(CompanyProvince, Province)), General.Param("@PostalCode", firstOf(CompanyZipCode, Zip)),
                General.Param("@CountryId", ResellerCountry.CountryId),
                General.Param("@Phone", firstOf(CompanyPhone, Phone)), General.Param("@Fax", firstOf(CompanyFax, Fax)),
                General.Param("@BillingEmail", If(BillingEmail, String.Empty)), General.Param("@BillingPhone", If(BillingPhone, String.Empty)),
                General.Param("@BillingSignature", If(BillingSignature, String.Empty)),
                General.Param("@SalesEmail", If(SalesEmail, String.Empty)), General.Param("@SalesPhone", If(SalesPhone, String.Empty)),
                General.Param("@SalesSignature", If(SalesSignature, String.Empty)),
                General.Param("@SupportEmail", If(SupportEmail, String.Empty)), General.Param("@SupportPhone", If(SupportPhone, String.Empty)),
                General.Param("@SupportSignature", If(SupportSignature, String.Empty))}
            ' The extra parameter, @ParentId for the insert or @ResellerId for the update, lets
            ' one parameter list serve both statements.
            values.AddRange(More)
            Return values.ToArray()
        End Function
#End Region

    End Class

End Namespace
