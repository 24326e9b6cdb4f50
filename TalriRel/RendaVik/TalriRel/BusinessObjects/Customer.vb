Imports System.Data.SqlClient
Imports System.Net.Mail
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports General = RendaVik.TalriRel.DBCore.General
Imports SystemSettings = RendaVik.TalriRel.DBCore.SystemSettings

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A customer account of a company (HB_tblCustomers), as the API creates, changes, lists and
    ''' signs it in: an end customer, or (<see cref="ResellerCustomer"/>) the account that stands for a
    ''' reseller company with its parent company.
    ''' Sent and returned by web methods, so it has public read/write properties and a parameterless
    ''' constructor. The login travels in clear text and is stored encrypted in lower case; the
    ''' password is only ever received (to create an account or set a new one), never read back.
    ''' </summary>
    <Serializable()>
    Public Class Customer

#Region "Properties"
        Public Property CustomerId As Integer
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property Address1 As String = String.Empty
        Public Property Address2 As String = String.Empty
        Public Property City As String = String.Empty
        Public Property State As New StateInfo
        Public Property Province As String = String.Empty
        Public Property Zip As String = String.Empty

        ''' <summary>
        ''' The country, named by id, ISO code or name (the first that is given counts).
        ''' </summary>
        Public Property Country As New CountryInfo

        ''' <summary>
        ''' The number format (HB_tblLocales) of the customer's pages and documents.
        ''' </summary>
        Public Property LocaleId As Integer = 1

        ''' <summary>
        ''' The locale LocaleId names (Nothing when HB_tblLocales has no such row); read from the database,
        ''' not sent or returned by the web methods.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore(), System.Web.Script.Serialization.ScriptIgnore(), Newtonsoft.Json.JsonIgnore()>
        Public ReadOnly Property CustomerLocale As Hosting.LocaleInfo
            Get
                Return Hosting.LocaleInfo.GetLocale(LocaleId)
            End Get
        End Property

        Public Property Phone As String = String.Empty
        Public Property PhoneCountryCode As String = String.Empty
        Public Property Mobile As String = String.Empty
        Public Property Fax As String = String.Empty
        Public Property PrimaryEmail As String = String.Empty
        Public Property SecondaryEmail As String = String.Empty

        ''' <summary>
        ''' The login the customer signs in with (unique among customers, staff and contacts).
        ''' </summary>
        Public Property PassportLogin As String = String.Empty

        ''' <summary>
        ''' The password: required to create an account; when changing one, empty keeps the current
        ''' password. Always empty in what the API returns.
        ''' </summary>
        Public Property PassportPassword As String = String.Empty

        ''' <summary>
        ''' False once the account is cancelled.
        ''' </summary>
        Public Property IsStillCustomer As Boolean = True
        Public Property IsPendingForSetup As Boolean
        Public Property IsSuspend As Boolean
        Public Property SuspendReason As String = String.Empty
        Public Property IsFraud As Boolean
        Public Property DateCreated As Date

        ''' <summary>
        ''' The day of the month the customer's subscriptions are billed on (1-28).
        ''' </summary>
        Public Property BillingDay As Integer = 1

        ''' <summary>
        ''' The reseller company the account stands for; 0 for an end customer.
        ''' </summary>
        Public Property ResellerId As Integer
        Public Property CustomerNumber As String = String.Empty

        ''' <summary>
        ''' Tax is charged on the customer's invoices.
        ''' </summary>
        Public Property IsTaxable As Boolean = True
        Public Property VATNumber As String = String.Empty

        ''' <summary>
        ''' The billing system's (WHMCS) client id of the customer; 0 when it has none.
        ''' </summary>
        Public Property WHMCS_UserId As Integer
#End Region

#Region "Account life cycle"
        ''' <summary>
        ''' Creates this customer as an end customer of the company. The answer carries the new
        ''' customer id in AssociatedKey, or why the customer was refused (a required field, an
        ''' unknown country, a login already in use…). With SendWelcomeEmail the customer gets an
        ''' e-mail naming the login.
        ''' </summary>
        Public Function CreateCustomer(ByVal CompanyId As Integer, ByVal SendWelcomeEmail As Boolean) As ResponseArguments
            Const Title As String = "Create Customer"
            Try
                Dim refused As ResponseArguments = CheckDetails(Title, True, 0, 0)
                If refused IsNot Nothing Then Return refused
                Dim newId As Integer = General.ExecuteInsert(Nothing,
                    "INSERT INTO HB_tblCustomers (CompanyId, OwnerId, " & DetailColumns & ", PassportPassword, IsPendingForSetup, IsFraud, CreatedDate) " &
                    "VALUES (@CompanyId, 0, " & DetailValues & ", @PassportPassword, @IsPendingForSetup, @IsFraud, GETDATE())",
                    DetailParameters(CompanyId, True))
                CustomerId = newId
                If SendWelcomeEmail Then
                    Dim mail As New DBCore.SubscriptionEmails(CompanyId, newId)
                    mail.CustomerWelcomeEmail(PassportLogin)
                End If
                Return New ResponseArguments(Title, ResponseCodes.Success, "Customer created successfully.", True, newId.ToString())
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, "Error in creating customer. Details: " & ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Writes this customer's details over those of the company's customer CustomerId: names,
        ''' address, country, phones, e-mail addresses, login, billing day, tax and the billing
        ''' system's client id; the password only when one is given. The account's status (cancelled,
        ''' suspended, fraud, pending setup) is changed by its own methods, not here.
        ''' </summary>
        Public Function UpdateCustomer(ByVal CompanyId As Integer, ByVal CustomerId As String) As ResponseArguments
            Const Title As String = "Update Customer"
            Try
                Dim id As Integer = General.ToInt(CustomerId)
                Dim refused As ResponseArguments = CheckDetails(Title, False, id, 0)
                If refused IsNot Nothing Then Return refused
                If Not UpdateRow(Nothing, CompanyId, id) Then
                    Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "Customer " & id & " was not found in the company.", False)
                End If
                Me.CustomerId = id
                Return New ResponseArguments(Title, ResponseCodes.Success, "Customer updated successfully.", True, id.ToString())
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, "Error in updating customer. Details: " & ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Cancels the company's customer: the account is no longer a customer and its subscriptions
        ''' and add-ons are cancelled by the provider. The employee is recorded as the one who did it.
        ''' </summary>
        Public Shared Function CancelCustomer(ByVal CustomerId As Integer, ByVal EmployeeId As Integer, ByVal CompanyId As Integer) As ResponseArguments
            Return Cancel("Cancel Customer", CustomerId, EmployeeId, CompanyId, False)
        End Function

        ''' <summary>
        ''' Suspends (Suspend True) or resumes the company's customer together with its active
        ''' subscriptions, recording the employee, and with SendEmail tells the customer why.
        ''' </summary>
        Public Shared Function SuspendResumeCustomer(ByVal CustomerId As Integer, ByVal CompanyId As Integer, ByVal Suspend As Boolean,
                                                     ByVal Reason As String, ByVal EmployeeId As Integer, ByVal SendEmail As Boolean) As ResponseArguments
            Dim title As String = If(Suspend, "Suspend Customer", "Resume Customer")
            Try
                Dim current As Customer = Load(CustomerId, CompanyId)
                If current Is Nothing OrElse Not current.IsStillCustomer Then
                    Return New ResponseArguments(title, ResponseCodes.Record_Not_Found, "Customer " & CustomerId & " is not an active customer of the company.", False)
                End If
                If current.IsSuspend = Suspend Then
                    Return New ResponseArguments(title, ResponseCodes.NoChangesToApply, If(Suspend, "Customer is already suspended.", "Customer is not suspended."), False)
                End If
                General.InTransaction(
                    Sub(cmd)
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblCustomers SET IsSuspend = @Suspend, SuspendReason = @Reason, StatusChangedByEmployeeId = @EmployeeId, StatusChangedDate = GETDATE() " &
                            "WHERE CustomerId = @CustomerId",
                            General.Param("@Suspend", Suspend),
                            General.Param("@Reason", If(Suspend, If(Reason, String.Empty), String.Empty)),
                            General.Param("@EmployeeId", EmployeeId),
                            General.Param("@CustomerId", CustomerId))
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblSubscriptions SET IsSuspended = @Suspend, UpdatedDate = GETDATE() WHERE CustomerId = @CustomerId AND IsCancelled = 0",
                            General.Param("@Suspend", Suspend),
                            General.Param("@CustomerId", CustomerId))
                    End Sub)
                If SendEmail Then
                    Dim mail As New DBCore.SubscriptionEmails(CompanyId, CustomerId)
                    mail.AccountStatusEmail(Suspend, Reason)
                End If
                Return New ResponseArguments(title, ResponseCodes.Success, If(Suspend, "Customer suspended successfully.", "Customer resumed successfully."), True, CustomerId.ToString())
            Catch ex As Exception
                Return New ResponseArguments(title, ResponseCodes.GeneralException, ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Sets a new password for the company's active account that signs in with the login: an end
        ''' customer's, or with IsReseller a reseller's (whose company administrator signs in with the
        ''' same login and gets the same password).
        ''' </summary>
        Public Shared Function ResetCustomerPassword(ByVal CompanyId As Integer, ByVal LoginName As String, ByVal NewPassword As String, ByVal IsReseller As Boolean) As ResponseArguments
            Const Title As String = "Reset Customer Password"
            If String.IsNullOrEmpty(NewPassword) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The new password is required.", False)
            End If
            Try
                Dim account As DataTable = General.FillTable(Nothing, "Account",
                    "SELECT CustomerId, OwnerId FROM HB_tblCustomers WHERE PassportLogin = @Login AND CompanyId = @CompanyId AND StillCustomer = 1 AND " & KindCondition(IsReseller),
                    General.Param("@Login", SystemSettings.EncryptLogin(LoginName)), General.Param("@CompanyId", CompanyId))
                If account.Rows.Count = 0 Then
                    Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "No " & If(IsReseller, "reseller", "customer") & " signs in as '" & LoginName & "'.", False)
                End If
                Dim password As String = Utility.Utility.Encrypt(NewPassword)
                General.InTransaction(
                    Sub(cmd)
                        General.ExecuteNonQuery(cmd, "UPDATE HB_tblCustomers SET PassportPassword = @Password WHERE CustomerId = @CustomerId",
                            General.Param("@Password", password), General.Param("@CustomerId", CInt(account.Rows(0)("CustomerId"))))
                        If IsReseller Then
                            General.ExecuteNonQuery(cmd, "UPDATE HB_tblEmployees SET PassportPassword = @Password WHERE CompanyId = @CompanyId AND PassportLogin = @Login",
                                General.Param("@Password", password), General.Param("@CompanyId", CInt(account.Rows(0)("OwnerId"))),
                                General.Param("@Login", SystemSettings.EncryptLogin(LoginName)))
                        End If
                    End Sub)
                Return New ResponseArguments(Title, ResponseCodes.Success, "Password updated successfully.", True, account.Rows(0)("CustomerId").ToString())
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, ex.Message, False)
            End Try
        End Function
#End Region

#Region "Look-ups and sign-in"
        ''' <summary>
        ''' The active end customers of the company, by id.
        ''' </summary>
        Public Shared Function GetAllCustomers(ByVal CompanyId As String) As List(Of Customer)
            Return ReadList("CompanyId = @CompanyId AND OwnerId = 0 AND StillCustomer = 1 ORDER BY CustomerId",
                            General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The active accounts of the given kind among the company's customers, by id: for
        ''' CustomerTypes.Reseller the accounts of the reseller companies it sells to.
        ''' </summary>
        Public Shared Function GetAllResellers(ByVal CompanyId As String, ByVal CustomerType As CustomerTypes) As List(Of Customer)
            If CustomerType <> CustomerTypes.Reseller Then Throw New ArgumentOutOfRangeException(NameOf(CustomerType))
            Return ReadList("CompanyId = @CompanyId AND " & KindCondition(True) & " AND StillCustomer = 1 ORDER BY CustomerId",
                            General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The customer (or reseller account) with that id. Throws "No record found" when there is none.
        ''' </summary>
        Public Shared Function GetCustomer(ByVal CustomerId As Object) As Customer
            Dim found As List(Of Customer) = ReadList("CustomerId = @CustomerId", General.Param("@CustomerId", General.ToInt(CustomerId)))
            If found.Count = 0 Then Throw New DataException("No record found: customer " & General.ToText(CustomerId) & ".")
            Return found(0)
        End Function

        ''' <summary>
        ''' The company's active end customer that signs in with the login and password, or Nothing.
        ''' </summary>
        Public Shared Function GetCustomerByCredentials(ByVal Login As String, ByVal Password As String, ByVal CompanyId As Integer) As Customer
            Dim found As List(Of Customer) = ReadList(
                "PassportLogin = @Login AND PassportPassword = @Password AND CompanyId = @CompanyId " &
                "AND " & KindCondition(False) & " AND StillCustomer = 1",
                General.Param("@Login", SystemSettings.EncryptLogin(Login)),
                General.Param("@Password", Utility.Utility.Encrypt(If(Password, String.Empty))),
                General.Param("@CompanyId", CompanyId))
            Return found.FirstOrDefault()
        End Function

        ''' <summary>
        ''' Checks a customer's (or with IsReseller a reseller's) login and password. Success carries the
        ''' account's customer id; a wrong login or password gives InvalidCredentials, a suspended
        ''' account AuthenticationDenied.
        ''' </summary>
        Public Shared Function AuthenticateCustomer(ByVal Login As String, ByVal Password As String, ByVal IsReseller As Boolean) As ResponseArguments
            Const Title As String = "Authenticate Customer"
            If String.IsNullOrEmpty(Login) OrElse String.IsNullOrEmpty(Password) Then
                Return New ResponseArguments(Title, ResponseCodes.InvalidCredentials, "Invalid login or password.", False)
            End If
            Dim found As List(Of Customer) = ReadList(
                "PassportLogin = @Login AND PassportPassword = @Password AND StillCustomer = 1 AND " & KindCondition(IsReseller),
                General.Param("@Login", SystemSettings.EncryptLogin(Login)),
                General.Param("@Password", Utility.Utility.Encrypt(Password)))
            If found.Count = 0 Then Return New ResponseArguments(Title, ResponseCodes.InvalidCredentials, "Invalid login or password.", False)
            If found(0).IsSuspend Then Return New ResponseArguments(Title, ResponseCodes.AuthenticationDenied, "The account is suspended.", False, found(0).CustomerId.ToString())
            Return New ResponseArguments(Title, ResponseCodes.Success, "Authenticated successfully.", True, found(0).CustomerId.ToString())
        End Function

        ''' <summary>
        ''' True when the customer is a reseller's account (it stands for a company other than its
        ''' own); ResellerId then receives that company.
        ''' </summary>
        Public Shared Function IsResellerCustomer(ByVal CustomerId As Object, Optional ByRef ResellerId As Integer = 0) As Boolean
            Dim owner As Object = General.ExecuteScalar(Nothing,
                "SELECT OwnerId FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND " & KindCondition(True),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            If owner Is Nothing Then Return False
            ResellerId = CInt(owner)
            Return True
        End Function
#End Region

#Region "Data"
        ''' <summary>
        ''' The columns of a customer's own details, written by CreateCustomer and UpdateCustomer.
        ''' </summary>
        Protected Const DetailColumns As String =
            "FirstName, LastName, CompanyName, Address1, Address2, City, State, Province, PostalCode, CountryId, LocaleId, Phone, PhoneCountryCode, " &
            "Mobile, Fax, PrimaryEmail, SecondaryEmail, PassportLogin, BillingDay, CustomerNumber, IsTaxExempt, VATNumber, WHMCS_UserId"
        Protected Const DetailValues As String =
            "@FirstName, @LastName, @CompanyName, @Address1, @Address2, @City, @State, @Province, @PostalCode, @CountryId, @LocaleId, @Phone, @PhoneCountryCode, " &
            "@Mobile, @Fax, @PrimaryEmail, @SecondaryEmail, @PassportLogin, @BillingDay, @CustomerNumber, @IsTaxExempt, @VATNumber, @WHMCS_UserId"

        ''' <summary>
        ''' The parameters of the detail columns (and of the password, the status flags and the
        ''' company when creating).
        ''' </summary>
        Protected Function DetailParameters(ByVal CompanyId As Integer, ByVal Creating As Boolean) As SqlParameter()
            Dim values As New List(Of SqlParameter) From {
                General.Param("@FirstName", FirstName.Trim()), General.Param("@LastName", LastName.Trim()),
                General.Param("@CompanyName", If(CompanyName, String.Empty).Trim()),
                General.Param("@Address1", If(Address1, String.Empty)), General.Param("@Address2", If(Address2, String.Empty)),
                General.Param("@City", If(City, String.Empty)), General.Param("@State", If(State?.StateName, String.Empty)),
                General.Param("@Province", If(Province, String.Empty)), General.Param("@PostalCode", If(Zip, String.Empty)),
                General.Param("@CountryId", Country.CountryId), General.Param("@LocaleId", If(LocaleId > 0, LocaleId, 1)),
                General.Param("@Phone", If(Phone, String.Empty)), General.Param("@PhoneCountryCode", If(PhoneCountryCode, String.Empty)),
                General.Param("@Mobile", If(Mobile, String.Empty)), General.Param("@Fax", If(Fax, String.Empty)),
                General.Param("@PrimaryEmail", PrimaryEmail), General.Param("@SecondaryEmail", If(SecondaryEmail, String.Empty)),
                General.Param("@PassportLogin", SystemSettings.EncryptLogin(PassportLogin)),
                General.Param("@BillingDay", BillingDay), General.Param("@CustomerNumber", If(CustomerNumber, String.Empty)),
                General.Param("@IsTaxExempt", Not IsTaxable), General.Param("@VATNumber", If(String.IsNullOrEmpty(VATNumber), "0", VATNumber)),
                General.Param("@WHMCS_UserId", Math.Max(WHMCS_UserId, 0)),
                General.Param("@PassportPassword", Utility.Utility.Encrypt(If(PassportPassword, String.Empty))),
                General.Param("@CompanyId", CompanyId)}
            If Creating Then
                values.Add(General.Param("@IsPendingForSetup", IsPendingForSetup))
                values.Add(General.Param("@IsFraud", IsFraud))
            End If
            Return values.ToArray()
        End Function

        ''' <summary>
        ''' Writes the details over the company's customer (the password only when given). False when
        ''' the company has no such customer.
        ''' </summary>
        Protected Function UpdateRow(ByVal Cmd As SqlCommand, ByVal CompanyId As Integer, ByVal CustomerId As Integer) As Boolean
            Dim assignments As String = String.Join(", ", DetailColumns.Split(","c).Select(Function(c) c.Trim() & " = @" & c.Trim()))
            If Not String.IsNullOrEmpty(PassportPassword) Then assignments &= ", PassportPassword = @PassportPassword"
            Dim values As New List(Of SqlParameter)(DetailParameters(CompanyId, False)) From {General.Param("@CustomerId", CustomerId)}
            Return General.ExecuteNonQuery(Cmd, "UPDATE HB_tblCustomers SET " & assignments & " WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId",
                                           values.ToArray()) > 0
        End Function

        ''' <summary>
        ''' Checks the details before they are written and settles the country and the primary e-mail
        ''' (the login when it is an e-mail address). Nothing when they may be written, else the
        ''' refusal. CustomerId and CompanyId name the account being changed (0 when creating): its
        ''' own login, and for a reseller its company's staff, do not count as taken.
        ''' </summary>
        Protected Function CheckDetails(ByVal Title As String, ByVal Creating As Boolean, ByVal CustomerId As Integer, ByVal OwnCompanyId As Integer) As ResponseArguments
            If String.IsNullOrWhiteSpace(FirstName) OrElse String.IsNullOrWhiteSpace(LastName) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "First name and last name are required.", False)
            End If
            If String.IsNullOrWhiteSpace(PassportLogin) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The login is required.", False)
            End If
            If Creating AndAlso String.IsNullOrEmpty(PassportPassword) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The password is required.", False)
            End If
            If String.IsNullOrWhiteSpace(PrimaryEmail) AndAlso PassportLogin.Contains("@") Then PrimaryEmail = PassportLogin.Trim()
            PrimaryEmail = If(PrimaryEmail, String.Empty).Trim()
            If PrimaryEmail.Length > 0 AndAlso Not IsEmailAddress(PrimaryEmail) Then
                Return New ResponseArguments(Title, ResponseCodes.InvalidInput, "'" & PrimaryEmail & "' is not an e-mail address.", False)
            End If
            Dim known As CountryInfo = CountryInfo.Find(Country)
            If known Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, "The country is missing or unknown.", False)
            Country = known
            If BillingDay = 0 Then BillingDay = 1
            If BillingDay < 1 OrElse BillingDay > 28 Then
                Return New ResponseArguments(Title, ResponseCodes.InvalidValue, "The billing day must be between 1 and 28.", False)
            End If
            If LoginTaken(PassportLogin, CustomerId, OwnCompanyId) Then
                Return New ResponseArguments(Title, ResponseCodes.DuplicateEntry, "The login '" & PassportLogin.Trim() & "' is already in use.", False)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' True when another account signs in with the login: a customer other than CustomerId, staff
        ''' of a company other than OwnCompanyId, or a contact.
        ''' </summary>
        Private Shared Function LoginTaken(ByVal Login As String, ByVal CustomerId As Integer, ByVal OwnCompanyId As Integer) As Boolean
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM HB_tblCustomers WHERE PassportLogin = @Login AND CustomerId <> @CustomerId) " &
                "OR EXISTS (SELECT 1 FROM HB_tblEmployees WHERE PassportLogin = @Login AND CompanyId <> @CompanyId) " &
                "OR EXISTS (SELECT 1 FROM HB_tblCustomerContacts WHERE PrimaryEmail = @Login) THEN 1 ELSE 0 END",
                General.Param("@Login", SystemSettings.EncryptLogin(Login)),
                General.Param("@CustomerId", CustomerId),
                General.Param("@CompanyId", OwnCompanyId))) = 1
        End Function

        Private Shared Function IsEmailAddress(ByVal Text As String) As Boolean
            Try
                Return New MailAddress(Text).Address = Text
            Catch ex As FormatException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The SQL condition on HB_tblCustomers for a reseller's account (it stands for a company
        ''' other than its own) or, IsReseller False, an end customer.
        ''' </summary>
        Protected Shared Function KindCondition(ByVal IsReseller As Boolean) As String
            Return If(IsReseller, "OwnerId <> 0 AND OwnerId <> CompanyId", "OwnerId = 0")
        End Function

        ''' <summary>
        ''' Cancels the company's account (a reseller's with IsReseller, which also deactivates its
        ''' company) with its subscriptions and add-ons.
        ''' </summary>
        Protected Shared Function Cancel(ByVal Title As String, ByVal CustomerId As Integer, ByVal EmployeeId As Integer, ByVal CompanyId As Integer, ByVal IsReseller As Boolean) As ResponseArguments
            Try
                Dim current As Customer = Load(CustomerId, CompanyId)
                If current Is Nothing OrElse (current.ResellerId <> 0) <> IsReseller Then
                    Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, If(IsReseller, "Reseller ", "Customer ") & CustomerId & " was not found in the company.", False)
                End If
                If Not current.IsStillCustomer Then
                    Return New ResponseArguments(Title, ResponseCodes.NoChangesToApply, "The account is already cancelled.", False)
                End If
                General.InTransaction(
                    Sub(cmd)
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblCustomers SET StillCustomer = 0, StatusChangedByEmployeeId = @EmployeeId, StatusChangedDate = GETDATE() WHERE CustomerId = @CustomerId",
                            General.Param("@EmployeeId", EmployeeId), General.Param("@CustomerId", CustomerId))
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblSubscriptions SET IsCancelled = 1, Status = @Status, UpdatedDate = GETDATE() WHERE CustomerId = @CustomerId AND IsCancelled = 0",
                            General.Param("@Status", CInt(Hosting.Constants.ServiceStatus.CancelByProvider)), General.Param("@CustomerId", CustomerId))
                        General.ExecuteNonQuery(cmd,
                            "UPDATE HB_tblSoldAddOns SET IsCancelled = 1, Status = @Status WHERE CustomerId = @CustomerId AND IsCancelled = 0",
                            General.Param("@Status", CInt(Hosting.Constants.ServiceStatus.CancelByProvider)), General.Param("@CustomerId", CustomerId))
                        If IsReseller Then
                            General.ExecuteNonQuery(cmd, "UPDATE HB_tblCompanies SET IsActive = 0 WHERE CompanyId = @CompanyId",
                                General.Param("@CompanyId", current.ResellerId))
                        End If
                    End Sub)
                Return New ResponseArguments(Title, ResponseCodes.Success, If(IsReseller, "Reseller", "Customer") & " cancelled successfully.", True, CustomerId.ToString())
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' The company's customer, or Nothing.
        ''' </summary>
        Protected Shared Function Load(ByVal CustomerId As Integer, ByVal CompanyId As Integer) As Customer
            Return ReadList("CustomerId = @CustomerId AND CompanyId = @CompanyId",
                            General.Param("@CustomerId", CustomerId), General.Param("@CompanyId", CompanyId)).FirstOrDefault()
        End Function

        ''' <summary>
        ''' The customers the condition on HB_tblCustomers selects (it may end with ORDER BY), with the
        ''' names of their countries.
        ''' </summary>
        Private Shared Function ReadList(ByVal Condition As String, ByVal ParamArray Parameters() As SqlParameter) As List(Of Customer)
            Dim found As New List(Of Customer)
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT c.*, n.CountryName, n.Country_ISO_2 FROM HB_tblCustomers c LEFT JOIN HB_tblCountries n ON n.CountryId = c.CountryId WHERE " & Condition,
                Parameters)
                While reader.Read()
                    Dim item As New Customer
                    item.Fill(reader)
                    found.Add(item)
                End While
            End Using
            Return found
        End Function

        ''' <summary>
        ''' Takes the details from a HB_tblCustomers row joined with its country's name and ISO code.
        ''' </summary>
        Protected Sub Fill(ByVal Row As IDataRecord)
            CustomerId = CInt(Row("CustomerId"))
            FirstName = Row("FirstName").ToString()
            LastName = Row("LastName").ToString()
            CompanyName = Row("CompanyName").ToString()
            Address1 = Row("Address1").ToString()
            Address2 = Row("Address2").ToString()
            City = Row("City").ToString()
            State = New StateInfo With {.StateName = Row("State").ToString()}
            Province = Row("Province").ToString()
            Zip = Row("PostalCode").ToString()
            Country = New CountryInfo With {.CountryId = CInt(Row("CountryId")), .CountryName = Row("CountryName").ToString(), .CountryISOCode = Row("Country_ISO_2").ToString()}
            LocaleId = CInt(Row("LocaleId"))
            Phone = Row("Phone").ToString()
            PhoneCountryCode = Row("PhoneCountryCode").ToString()
            Mobile = Row("Mobile").ToString()
            Fax = Row("Fax").ToString()
            PrimaryEmail = Row("PrimaryEmail").ToString()
            SecondaryEmail = Row("SecondaryEmail").ToString()
            Try
                PassportLogin = Utility.Utility.Decrypt(Row("PassportLogin").ToString())
            Catch ex As Exception
                PassportLogin = String.Empty
            End Try
            PassportPassword = String.Empty
            IsStillCustomer = CBool(Row("StillCustomer"))
            IsPendingForSetup = CBool(Row("IsPendingForSetup"))
            IsSuspend = CBool(Row("IsSuspend"))
            SuspendReason = Row("SuspendReason").ToString()
            IsFraud = CBool(Row("IsFraud"))
            DateCreated = CDate(Row("CreatedDate"))
            BillingDay = CInt(Row("BillingDay"))
            ResellerId = If(CInt(Row("OwnerId")) <> CInt(Row("CompanyId")), CInt(Row("OwnerId")), 0)
            CustomerNumber = Row("CustomerNumber").ToString()
            IsTaxable = Not CBool(Row("IsTaxExempt"))
            VATNumber = Row("VATNumber").ToString()
            WHMCS_UserId = CInt(Row("WHMCS_UserId"))
        End Sub
#End Region

    End Class

End Namespace
