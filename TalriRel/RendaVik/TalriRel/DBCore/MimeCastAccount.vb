Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' A customer's MimeCast (e-mail security) account as the panel records it (HB_tblMimeCastAccounts; AccountId the
    ''' panel's id) and as the company's MimeCast API knows it (AccountCode, empty until it is created there).
    ''' </summary>
    Public Class MimeCastAccount

#Region "Properties"

        ''' <summary>
        ''' The panel's id for the row. 0 marks an account not yet saved: SaveUpdateAccount then
        ''' inserts it and sets this property to the id that ExecuteInsert returns.
        ''' </summary>
        Public Property AccountId As Integer
        ''' <summary>
        ''' When this is empty, SaveUpdateAccount with SyncWithMimeCast creates the account at
        ''' MimeCast instead of updating it. DeleteMimeCastAccount then makes no API call and only
        ''' marks the row deleted.
        ''' </summary>
        Public Property AccountCode As String = String.Empty
        ''' <summary>
        ''' Picks whose MimeCast API settings the sync calls use, because SaveUpdateAccount builds
        ''' its MimeCast caller from this id.
        ''' </summary>
        Public Property CompanyId As Integer
        ''' <summary>
        ''' GETMimeCastAccounts filters on this column when a non-zero CustomerId is given.
        ''' </summary>
        Public Property CustomerId As Integer
        ''' <summary>The account's name at MimeCast (the customer's company name, else first and last name).</summary>
        Public Property UserName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property CompanyRegistrationNumber As String = String.Empty
        Public Property Address As String = String.Empty
        Public Property City As String = String.Empty
        Public Property State As String = String.Empty
        Public Property Zip As String = String.Empty
        ''' <summary>ISO country code.</summary>
        Public Property Country As String = String.Empty
        Public Property Phone As String = String.Empty
        Public Property PrimaryDomainName As String = String.Empty
        ''' <summary>
        ''' Stored in the row only. ToApiItem sends ContactName and ContactEmail but not this id.
        ''' </summary>
        Public Property ContactId As Integer
        Public Property ContactName As String = String.Empty
        Public Property ContactEmail As String = String.Empty
        ''' <summary>The account administrator's password (kept encrypted).</summary>
        Public Property Password As String = String.Empty
        ''' <summary>
        ''' Sent to MimeCast as numberOfUsers.
        ''' </summary>
        Public Property NumberOfUsers As Integer
        ''' <summary>The MimeCast product ids, comma-separated.</summary>
        Public Property PackagesIds As String = String.Empty
        ''' <summary>The products as "Name[id]", comma-separated.</summary>
        Public Property Packages As String = String.Empty
        ''' <summary>The number of the mail platform the domain's mail is hosted on.</summary>
        Public Property SelectedMailPlatform As Integer
        ''' <summary>
        ''' Sent to MimeCast unchanged as the umbrellaAccounts text.
        ''' </summary>
        Public Property UmbrellaAccounts As String = String.Empty
        ''' <summary>Days mail is kept.</summary>
        Public Property maximumRetention As Integer
        ''' <summary>
        ''' GETMimeCastAccounts never returns rows with this set. SaveUpdateAccount writes whatever
        ''' value the object holds, and DeleteMimeCastAccount sets it to 1 in the row.
        ''' </summary>
        Public Property IsDeleted As Boolean

#End Region

#Region "Look-ups"

        ''' <summary>
        ''' The accounts not deleted that match every filter given (0 or a blank text: any): the panel id, company,
        ''' account name, primary domain and customer.
        ''' </summary>
        Public Shared Function GETMimeCastAccounts(ByVal AccountId As Integer, ByVal CompanyId As Object, ByVal UserName As Object,
                                                   ByVal PrimaryDomainName As String, ByVal CustomerId As Integer) As List(Of MimeCastAccount)
            ' Each filter has the form "@X = 0 OR column = @X", so a zero or blank filter drops
            ' out. The name and domain are trimmed first, so " example.com " matches
            ' "example.com". For example, GETMimeCastAccounts(0, 5, "", "", 0) returns every live
            ' account of company 5 in AccountId order.
            Return General.ReadList(General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblMimeCastAccounts WHERE IsDeleted = 0 AND (@AccountId = 0 OR AccountId = @AccountId) " &
                "AND (@CompanyId = 0 OR CompanyId = @CompanyId) AND (@UserName = N'' OR UserName = @UserName) " &
                "AND (@Domain = N'' OR PrimaryDomainName = @Domain) AND (@CustomerId = 0 OR CustomerId = @CustomerId) ORDER BY AccountId",
                General.Param("@AccountId", AccountId),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@UserName", General.ToText(UserName).Trim()),
                General.Param("@Domain", If(PrimaryDomainName, String.Empty).Trim()),
                General.Param("@CustomerId", CustomerId)), AddressOf FromRow)
        End Function

        ''' <summary>
        ''' Maps one reader row to an account. Number and flag columns use CInt/CBool, while text
        ''' columns go through General.ToText.
        ''' </summary>
        Private Shared Function FromRow(ByVal Row As SqlDataReader) As MimeCastAccount
            ' The stored password is decrypted here, so Password holds plain text in memory;
            ' SaveUpdateAccount encrypts it again before writing.
            Return New MimeCastAccount With {
                .AccountId = CInt(Row("AccountId")), .AccountCode = General.ToText(Row("AccountCode")),
                .CompanyId = CInt(Row("CompanyId")), .CustomerId = CInt(Row("CustomerId")),
                .UserName = General.ToText(Row("UserName")), .CompanyName = General.ToText(Row("CompanyName")),
                .CompanyRegistrationNumber = General.ToText(Row("CompanyRegistrationNumber")),
                .Address = General.ToText(Row("Address")), .City = General.ToText(Row("City")), .State = General.ToText(Row("State")),
                .Zip = General.ToText(Row("Zip")), .Country = General.ToText(Row("Country")), .Phone = General.ToText(Row("Phone")),
                .PrimaryDomainName = General.ToText(Row("PrimaryDomainName")), .ContactId = CInt(Row("ContactId")),
                .ContactName = General.ToText(Row("ContactName")), .ContactEmail = General.ToText(Row("ContactEmail")),
                .Password = Utility.Utility.Decrypt(General.ToText(Row("Password"))), .NumberOfUsers = CInt(Row("NumberOfUsers")),
                .PackagesIds = General.ToText(Row("PackagesIds")), .Packages = General.ToText(Row("Packages")),
                .SelectedMailPlatform = CInt(Row("SelectedMailPlatform")), .UmbrellaAccounts = General.ToText(Row("UmbrellaAccounts")),
                .maximumRetention = CInt(Row("MaximumRetention")), .IsDeleted = CBool(Row("IsDeleted"))}
        End Function

#End Region

#Region "Saving and deleting"

        ''' <summary>
        ''' Saves the account: with SyncWithMimeCast it is first created at MimeCast (no AccountCode yet; the code
        ''' MimeCast gives is kept) or updated there; then the panel's row is inserted (AccountId 0; AccountId becomes
        ''' the new id) or updated, recording AuditAccount as who changed it last. Returns a success text, or a text
        ''' starting "errors:" saying why nothing was saved.
        ''' </summary>
        Public Function SaveUpdateAccount(ByVal SyncWithMimeCast As Boolean, ByVal AuditAccount As Object) As String
            ' Every exception, whether from the settings lookup, MimeCast or the database, becomes
            ' the "errors:" text. Callers must test the returned prefix, because nothing is thrown
            ' to them.
            Try
                ' MimeCast is called before the database is written, so a refusal from MimeCast
                ' leaves the panel's row untouched.
                If SyncWithMimeCast Then
                    Dim api As New MimeCast(CompanyId)
                    If String.IsNullOrEmpty(AccountCode) Then
                        ' The create answer's data[0].accountCode is copied onto this object
                        ' before the row is written. If the later write fails, a retry with sync
                        ' takes the update path.
                        Dim created As JObject = JObject.Parse(api.CallAPI("/api/account/create-account", ToApiItem(True)))
                        AccountCode = CStr(created("data")(0)("accountCode"))
                    Else
                        ' The update answer is discarded; only a refusal, which throws, changes
                        ' the outcome.
                        api.CallAPI("/api/account/update-account", ToApiItem(False))
                    End If
                End If
                ' One parameter array serves both statements; the INSERT leaves @AccountId unused.
                ' Null texts are stored as empty strings, and the password is encrypted here.
                Dim values As SqlParameter() = {
                    General.Param("@AccountCode", If(AccountCode, String.Empty)), General.Param("@CompanyId", CompanyId),
                    General.Param("@CustomerId", CustomerId), General.Param("@UserName", If(UserName, String.Empty)),
                    General.Param("@CompanyName", If(CompanyName, String.Empty)), General.Param("@RegNo", If(CompanyRegistrationNumber, String.Empty)),
                    General.Param("@Address", If(Address, String.Empty)), General.Param("@City", If(City, String.Empty)),
                    General.Param("@State", If(State, String.Empty)), General.Param("@Zip", If(Zip, String.Empty)),
                    General.Param("@Country", If(Country, String.Empty)), General.Param("@Phone", If(Phone, String.Empty)),
                    General.Param("@Domain", If(PrimaryDomainName, String.Empty)), General.Param("@ContactId", ContactId),
                    General.Param("@ContactName", If(ContactName, String.Empty)), General.Param("@ContactEmail", If(ContactEmail, String.Empty)),
                    General.Param("@Password", Utility.Utility.Encrypt(If(Password, String.Empty))), General.Param("@Users", NumberOfUsers),
                    General.Param("@PackagesIds", If(PackagesIds, String.Empty)), General.Param("@Packages", If(Packages, String.Empty)),
                    General.Param("@Platform", SelectedMailPlatform), General.Param("@Umbrella", If(UmbrellaAccounts, String.Empty)),
                    General.Param("@Retention", maximumRetention), General.Param("@IsDeleted", IsDeleted),
                    General.Param("@UpdatedBy", General.ToText(AuditAccount)), General.Param("@AccountId", AccountId)}
                ' For example, a new account whose insert yields id 42 ends with AccountId = 42
                ' and the text "MimeCast account <code> saved (account 42).". The code part is
                ' empty when the account was saved without sync.
                If AccountId = 0 Then
                    AccountId = General.ExecuteInsert(Nothing,
                        "INSERT INTO HB_tblMimeCastAccounts (AccountCode, CompanyId, CustomerId, UserName, CompanyName, CompanyRegistrationNumber, " &
                        "Address, City, State, Zip, Country, Phone, PrimaryDomainName, ContactId, ContactName, ContactEmail, Password, NumberOfUsers, " &
                        "PackagesIds, Packages, SelectedMailPlatform, UmbrellaAccounts, MaximumRetention, IsDeleted, UpdatedBy, UpdatedDate) " &
                        "VALUES (@AccountCode, @CompanyId, @CustomerId, @UserName, @CompanyName, @RegNo, @Address, @City, @State, @Zip, @Country, " &
                        "@Phone, @Domain, @ContactId, @ContactName, @ContactEmail, @Password, @Users, @PackagesIds, @Packages, @Platform, @Umbrella, " &
                        "@Retention, @IsDeleted, @UpdatedBy, GETDATE())", values)
                Else
                    Dim changed As Integer = General.ExecuteNonQuery(Nothing,
                        "UPDATE HB_tblMimeCastAccounts SET AccountCode = @AccountCode, CompanyId = @CompanyId, CustomerId = @CustomerId, " &
                        "UserName = @UserName, CompanyName = @CompanyName, CompanyRegistrationNumber = @RegNo, Address = @Address, City = @City, " &
                        "State = @State, Zip = @Zip, Country = @Country, Phone = @Phone, PrimaryDomainName = @Domain, ContactId = @ContactId, " &
                        "ContactName = @ContactName, ContactEmail = @ContactEmail, Password = @Password, NumberOfUsers = @Users, " &
                        "PackagesIds = @PackagesIds, Packages = @Packages, SelectedMailPlatform = @Platform, UmbrellaAccounts = @Umbrella, " &
                        "MaximumRetention = @Retention, IsDeleted = @IsDeleted, UpdatedBy = @UpdatedBy, UpdatedDate = GETDATE() " &
                        "WHERE AccountId = @AccountId", values)
                    ' An update that matches no row (an unknown AccountId) comes back as "errors:
                    ' No record found: …". When syncing, MimeCast has already been updated by this
                    ' point.
                    If changed = 0 Then Throw New DataException("No record found: MimeCast account " & AccountId & ".")
                End If
                Return "MimeCast account " & AccountCode & " saved (account " & AccountId & ")."
            Catch ex As Exception
                Return "errors: " & ex.Message
            End Try
        End Function

        ''' <summary>
        ''' The account as the MimeCast API takes it; a new account also carries its administrator's password.
        ''' </summary>
        Private Function ToApiItem(ByVal IsNew As Boolean) As JObject
            ' PackagesIds is split on commas, each part trimmed, and empty parts dropped. For
            ' example, "12, 7,,3" becomes the string array ["12","7","3"], and an empty
            ' PackagesIds becomes [].
            Dim item As New JObject(
                New JProperty("accountName", UserName), New JProperty("companyName", CompanyName),
                New JProperty("registrationNumber", CompanyRegistrationNumber), New JProperty("address", Address),
                New JProperty("city", City), New JProperty("state", State), New JProperty("zip", Zip), New JProperty("country", Country),
                New JProperty("phone", Phone), New JProperty("primaryDomain", PrimaryDomainName),
                New JProperty("contactName", ContactName), New JProperty("contactEmail", ContactEmail),
                New JProperty("numberOfUsers", NumberOfUsers), New JProperty("mailPlatform", SelectedMailPlatform),
                New JProperty("maximumRetention", maximumRetention), New JProperty("umbrellaAccounts", UmbrellaAccounts),
                New JProperty("packages", New JArray(If(PackagesIds, String.Empty).Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p.Length > 0).ToArray())))
            ' A new account carries the administrator password in plain text, because the property
            ' holds the decrypted value. An update identifies the account by accountCode and never
            ' sends the password.
            If IsNew Then
                item.Add("password", Password)
            Else
                item.Add("accountCode", AccountCode)
            End If
            Return item
        End Function

        ''' <summary>
        ''' Deletes the panel's account AccountId (whose MimeCast code is AccountCode) at MimeCast and marks its row
        ''' deleted. Returns a success text, or a text starting "errors:" saying why it was not deleted.
        ''' </summary>
        Public Shared Function DeleteMimeCastAccount(ByVal AccountId As Object, ByVal AccountCode As Object) As String
            ' Like SaveUpdateAccount, this returns failures as an "errors:" text instead of
            ' throwing.
            Try
                ' Only live rows are searched, so an account that is already deleted counts as not
                ' found.
                Dim found As List(Of MimeCastAccount) = GETMimeCastAccounts(General.ToInt(AccountId), 0, String.Empty, String.Empty, 0)
                ' AccountId 0 is rejected on its own because GETMimeCastAccounts treats 0 as "any"
                ' and would return the first account. The caller's code must also equal the stored
                ' code.
                If found.Count = 0 OrElse General.ToInt(AccountId) = 0 OrElse found(0).AccountCode <> General.ToText(AccountCode) Then
                    Throw New DataException("No record found: MimeCast account " & General.ToText(AccountId) & " with code " & General.ToText(AccountCode) & ".")
                End If
                Dim account As MimeCastAccount = found(0)
                If account.AccountCode.Length > 0 Then
                    ' The account's own CompanyId selects the API settings. A refusal throws
                    ' before the row is marked, so the row stays live.
                    Call New MimeCast(account.CompanyId).CallAPI("/api/account/delete-account", New JObject(New JProperty("accountCode", account.AccountCode)))
                End If
                ' The delete is soft: the row stays with IsDeleted = 1 and a new UpdatedDate,
                ' while UpdatedBy is left as it was.
                General.ExecuteNonQuery(Nothing, "UPDATE HB_tblMimeCastAccounts SET IsDeleted = 1, UpdatedDate = GETDATE() WHERE AccountId = @AccountId",
                    General.Param("@AccountId", account.AccountId))
                Return "MimeCast account " & account.AccountCode & " deleted."
            Catch ex As Exception
                Return "errors: " & ex.Message
            End Try
        End Function

#End Region

    End Class

End Namespace
