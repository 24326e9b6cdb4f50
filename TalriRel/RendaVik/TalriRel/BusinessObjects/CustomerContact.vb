Imports System.Data.SqlClient
Imports System.Net.Mail
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports General = RendaVik.TalriRel.DBCore.General
Imports SystemSettings = RendaVik.TalriRel.DBCore.SystemSettings
Imports UConstants = RendaVik.TalriRel.Utility.Constants

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A contact of a customer (HB_tblCustomerContacts): a person who may sign in to the customer's account with
    ''' the primary e-mail address and own password. The billing system (WHMCS) mirrors its contacts as these,
    ''' by its contact id (WHMCSId).
    ''' </summary>
    <Serializable()>
    Public Class CustomerContact

#Region "Properties"
        ''' <summary>
        ''' 0 marks a contact not yet stored. Save then inserts the row and writes the new identity
        ''' back here. Validate uses this id to leave the contact's own row out of the login
        ''' duplicate check.
        ''' </summary>
        Public Property ContactId As Integer
        Public Property CustomerId As Integer
        ''' <summary>
        ''' Save writes it to the contact row. GetByWHMCSId fills it from its argument, not from the
        ''' row.
        ''' </summary>
        Public Property CompanyId As Integer
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property Address1 As String = String.Empty
        Public Property Address2 As String = String.Empty
        Public Property City As String = String.Empty
        ''' <summary>
        ''' Only StateName travels: it is the one part saved to, and read back from, the State
        ''' column.
        ''' </summary>
        Public Property State As New StateInfo
        Public Property Province As String = String.Empty
        Public Property Zip As String = String.Empty

        ''' <summary>
        ''' The country, by id, ISO code or name (the ISO code a billing system sends in the name is taken too).
        ''' </summary>
        Public Property Country As New CountryInfo
        Public Property Phone As String = String.Empty
        Public Property Mobile As String = String.Empty
        Public Property Fax As String = String.Empty

        ''' <summary>
        ''' The e-mail address, also the contact's login.
        ''' </summary>
        Public Property PrimaryEmail As String = String.Empty

        ''' <summary>
        ''' The password in clear; Save stores it encrypted. Empty when read back.
        ''' </summary>
        Public Property PassportPassword As String = String.Empty
        ''' <summary>
        ''' Stored as given. Neither Validate nor the duplicate login check looks at it.
        ''' </summary>
        Public Property IsLoginAllowed As Boolean

        ''' <summary>
        ''' The billing system's (WHMCS) contact id; 0 when none.
        ''' </summary>
        Public Property WHMCSId As Integer
#End Region

#Region "Look-ups"
        ''' <summary>
        ''' The contact of one of the company's customers that WHMCS knows by its contact id. Throws an exception
        ''' whose message contains "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetByWHMCSId(ByVal CompanyId As Object, ByVal WHMCSId As Integer) As CustomerContact
            ' The join limits the match to the company's customers. WHMCSId > 0 keeps the "none"
            ' value 0 from ever matching. TOP 1 with ORDER BY ContactId gives the oldest contact
            ' when several share the id. The LEFT JOIN keeps contacts with no country row, whose
            ' name and code then read as empty text.
            Dim rows As DataTable = General.FillTable(Nothing, "Contact",
                "SELECT TOP 1 cc.*, n.CountryName, n.Country_ISO_2 FROM HB_tblCustomerContacts cc " &
                "INNER JOIN HB_tblCustomers c ON c.CustomerId = cc.CustomerId LEFT JOIN HB_tblCountries n ON n.CountryId = cc.CountryId " &
                "WHERE cc.WHMCSId = @WHMCSId AND cc.WHMCSId > 0 AND c.CompanyId = @CompanyId ORDER BY cc.ContactId",
                General.Param("@WHMCSId", WHMCSId), General.Param("@CompanyId", General.ToInt(CompanyId)))
            If rows.Rows.Count = 0 Then
                Throw New DataException("No records found: no contact of company " & General.ToText(CompanyId) & " has WHMCS contact id " & WHMCSId & ".")
            End If
            ' PrimaryEmail is held encrypted in the row and decrypted below. The password column
            ' is not copied into the object.
            Dim row As DataRow = rows.Rows(0)
            Return New CustomerContact With {
                .ContactId = CInt(row("ContactId")), .CustomerId = CInt(row("CustomerId")), .CompanyId = General.ToInt(CompanyId),
                .FirstName = row("FirstName").ToString(), .LastName = row("LastName").ToString(),
                .Address1 = row("Address1").ToString(), .Address2 = row("Address2").ToString(), .City = row("City").ToString(),
                .State = New StateInfo With {.StateName = row("State").ToString()}, .Province = row("Province").ToString(), .Zip = row("Zip").ToString(),
                .Country = New CountryInfo With {.CountryId = CInt(row("CountryId")), .CountryName = row("CountryName").ToString(), .CountryISOCode = row("Country_ISO_2").ToString()},
                .Phone = row("Phone").ToString(), .Mobile = row("Mobile").ToString(), .Fax = row("Fax").ToString(),
                .PrimaryEmail = Utility.Utility.Decrypt(row("PrimaryEmail").ToString()),
                .IsLoginAllowed = CBool(row("IsLoginAllowed")), .WHMCSId = CInt(row("WHMCSId"))}
        End Function
#End Region

#Region "Changes"
        ''' <summary>
        ''' Checks the contact before it is saved: names, a valid e-mail address no other account signs in with,
        ''' an existing customer and a known country when one is given; with RequirePassword also a password.
        ''' Success or the first problem found (RequiredField, DataNotFound, DuplicateEntry).
        ''' </summary>
        Public Function Validate(ByVal RequirePassword As Boolean) As ResponseArguments
            Const Title As String = "Validate Contact"
            ' Whitespace-only names fail here, and Save trims the names it writes.
            If String.IsNullOrWhiteSpace(FirstName) OrElse String.IsNullOrWhiteSpace(LastName) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The contact's first and last name are required.", False)
            End If
            If Not IsEmailAddress(If(PrimaryEmail, String.Empty).Trim()) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "A valid e-mail address is required.", False)
            End If
            ' Save asks for a password only for a new contact. For an existing one, an empty
            ' password keeps the stored one.
            If RequirePassword AndAlso String.IsNullOrEmpty(PassportPassword) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The password is required.", False)
            End If
            ' A customer row with StillCustomer other than 1 counts as not found.
            If General.ExecuteScalar(Nothing, "SELECT CustomerId FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND StillCustomer = 1",
                                     General.Param("@CustomerId", CustomerId)) Is Nothing Then
                Return New ResponseArguments(Title, ResponseCodes.DataNotFound, "The contact's customer " & CustomerId & " was not found.", False)
            End If
            ' The country is checked only when it carries an id, a name or a code. An empty
            ' CountryInfo skips the check, and Save then stores CountryId 0.
            If Country IsNot Nothing AndAlso (Country.CountryId > 0 OrElse Not String.IsNullOrWhiteSpace(Country.CountryName) OrElse Not String.IsNullOrWhiteSpace(Country.CountryISOCode)) Then
                If ResolveCountry() Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.DataNotFound, "Unknown country '" & Country.CountryName & Country.CountryISOCode & "'.", False)
            End If
            ' Logins are compared in the encrypted form Save writes, so the plain address is never
            ' matched directly.
            Dim login As String = SystemSettings.EncryptLogin(PrimaryEmail.Trim())
            ' Customers and employees match on any row, contacts on every row but this one.
            ' Re-saving a contact with its own address therefore passes, while a new contact
            ' (ContactId 0) is compared with all contacts.
            If General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM HB_tblCustomers WHERE PassportLogin = @Login) " &
                "OR EXISTS (SELECT 1 FROM HB_tblEmployees WHERE PassportLogin = @Login) " &
                "OR EXISTS (SELECT 1 FROM HB_tblCustomerContacts WHERE PrimaryEmail = @Login AND ContactId <> @ContactId) THEN 1 ELSE 0 END",
                General.Param("@Login", login), General.Param("@ContactId", ContactId))) = 1 Then
                Return New ResponseArguments(Title, ResponseCodes.DuplicateEntry, "Another account signs in with '" & PrimaryEmail & "'.", False)
            End If
            Return New ResponseArguments(Title, ResponseCodes.Success, "The contact is valid.", True)
        End Function

        ''' <summary>
        ''' Adds the contact (ContactId 0, then a password is required) or changes it; a given password replaces
        ''' the stored one. Success carries the contact id; the change is written to the audit log.
        ''' </summary>
        Public Function Save(ByVal EmployeeId As Object, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Save Contact"
            ' For an existing contact, Validate runs without the password requirement. A failed
            ' answer is returned unchanged, so nothing is written.
            Dim valid As ResponseArguments = Validate(ContactId = 0)
            If Not valid.ResponseStatus Then Return valid
            Try
                ' Validate already refused a country that was given but not found, so 0 here means
                ' no country was given.
                Dim countryId As Integer = If(ResolveCountry()?.CountryId, 0)
                ' One parameter array serves both statements. An empty password goes in as Nothing
                ' so the UPDATE's ISNULL keeps the stored password. A negative WHMCSId is stored
                ' as 0, e.g. -5 becomes 0, which GetByWHMCSId's > 0 filter never matches.
                Dim values() As SqlParameter = {
                    General.Param("@ContactId", ContactId), General.Param("@CustomerId", CustomerId), General.Param("@CompanyId", CompanyId),
                    General.Param("@FirstName", FirstName.Trim()), General.Param("@LastName", LastName.Trim()),
                    General.Param("@PrimaryEmail", SystemSettings.EncryptLogin(PrimaryEmail.Trim())),
                    General.Param("@Password", If(String.IsNullOrEmpty(PassportPassword), Nothing, Utility.Utility.Encrypt(PassportPassword))),
                    General.Param("@IsLoginAllowed", IsLoginAllowed),
                    General.Param("@Address1", If(Address1, String.Empty)), General.Param("@Address2", If(Address2, String.Empty)),
                    General.Param("@City", If(City, String.Empty)), General.Param("@State", If(State?.StateName, String.Empty)),
                    General.Param("@Province", If(Province, String.Empty)), General.Param("@Zip", If(Zip, String.Empty)),
                    General.Param("@CountryId", countryId), General.Param("@Phone", If(Phone, String.Empty)),
                    General.Param("@Mobile", If(Mobile, String.Empty)), General.Param("@Fax", If(Fax, String.Empty)),
                    General.Param("@WHMCSId", Math.Max(WHMCSId, 0))}
                If ContactId = 0 Then
                    ' SCOPE_IDENTITY gives the id this insert made. Writing it back to ContactId
                    ' makes a second Save of the same object update the row instead of inserting
                    ' another.
                    ContactId = CInt(General.ExecuteScalar(Nothing,
                        "INSERT INTO HB_tblCustomerContacts (CustomerId, CompanyId, FirstName, LastName, PrimaryEmail, PassportPassword, IsLoginAllowed, " &
                        "Address1, Address2, City, State, Province, Zip, CountryId, Phone, Mobile, Fax, WHMCSId) " &
                        "VALUES (@CustomerId, @CompanyId, @FirstName, @LastName, @PrimaryEmail, @Password, @IsLoginAllowed, " &
                        "@Address1, @Address2, @City, @State, @Province, @Zip, @CountryId, @Phone, @Mobile, @Fax, @WHMCSId); SELECT CAST(SCOPE_IDENTITY() AS INT)", values))
                Else
                    ' Every column is overwritten from the object except the password, which
                    ' changes only when one was given.
                    General.ExecuteNonQuery(Nothing,
                        "UPDATE HB_tblCustomerContacts SET CustomerId = @CustomerId, CompanyId = @CompanyId, FirstName = @FirstName, LastName = @LastName, " &
                        "PrimaryEmail = @PrimaryEmail, PassportPassword = ISNULL(@Password, PassportPassword), IsLoginAllowed = @IsLoginAllowed, " &
                        "Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Province = @Province, Zip = @Zip, CountryId = @CountryId, " &
                        "Phone = @Phone, Mobile = @Mobile, Fax = @Fax, WHMCSId = @WHMCSId WHERE ContactId = @ContactId", values)
                End If
                ' The log entry is written after the row, inside the Try. An exception from it is
                ' answered as a failure even though the contact is already stored.
                SystemSettings.InsertAuditLog(Date.Now, UConstants.EventGroup.CPWebService, UConstants.EventItem.CPWSWHMCSContactUpdate, "Contact " & ContactId & " saved.",
                                              "Contact " & ContactId & " of customer " & CustomerId & " saved by employee " & General.ToText(EmployeeId) & ".", UConstants.ResponseType.Success, AuditAccount)
                ' The contact id, new or existing, is passed as the answer's last argument, as
                ' text.
                Return New ResponseArguments(Title, ResponseCodes.Success, "Contact saved successfully.", True, ContactId.ToString())
            Catch ex As Exception
                ' Errors are returned as a GeneralException answer carrying the message, not
                ' thrown to the caller.
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, ex.Message, False)
            End Try
        End Function

        ''' <summary>
        ''' Sets a new password for the contact; the change is written to the audit log.
        ''' </summary>
        Public Shared Function ChangePassword(ByVal ContactId As Object, ByVal NewPassword As Object, ByVal EmployeeId As Object, ByVal AuditAccount As String) As ResponseArguments
            Const Title As String = "Change Contact Password"
            ' The Object argument is turned into text first. Only empty text is refused, so a
            ' password of spaces is accepted.
            If String.IsNullOrEmpty(General.ToText(NewPassword)) Then
                Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The new password is required.", False)
            End If
            Try
                ' The affected-row count stands in for an existence check: 0 rows means no contact
                ' has that id. No other state of the contact or its customer is checked.
                If General.ExecuteNonQuery(Nothing, "UPDATE HB_tblCustomerContacts SET PassportPassword = @Password WHERE ContactId = @ContactId",
                                           General.Param("@Password", Utility.Utility.Encrypt(General.ToText(NewPassword))),
                                           General.Param("@ContactId", General.ToInt(ContactId))) = 0 Then
                    Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "Contact " & General.ToText(ContactId) & " was not found.", False)
                End If
                ' The audit entry is written only when a row was changed.
                SystemSettings.InsertAuditLog(Date.Now, UConstants.EventGroup.CPWebService, UConstants.EventItem.ResetPassword, "Contact " & General.ToText(ContactId) & " password changed.",
                                              "Contact " & General.ToText(ContactId) & " password changed by employee " & General.ToText(EmployeeId) & ".", UConstants.ResponseType.Success, AuditAccount)
                Return New ResponseArguments(Title, ResponseCodes.Success, "Password updated successfully.", True, General.ToText(ContactId))
            Catch ex As Exception
                Return New ResponseArguments(Title, ResponseCodes.GeneralException, ex.Message, False)
            End Try
        End Function
#End Region

#Region "Helpers"
        ''' <summary>
        ''' The country of the list the contact names, also when a two-letter code was given as its name; Nothing
        ''' when it names none.
        ''' </summary>
        Private Function ResolveCountry() As CountryInfo
            If Country Is Nothing Then Return Nothing
            ' The first look-up uses the contact's CountryInfo exactly as given.
            Dim known As CountryInfo = CountryInfo.Find(Country)
            ' This fallback applies only without an id and with a name two characters long after
            ' trimming. For example, a name of "DE " with CountryId 0 is retried as ISO code "DE".
            If known Is Nothing AndAlso Country.CountryId = 0 AndAlso If(Country.CountryName, String.Empty).Trim().Length = 2 Then
                known = CountryInfo.Find(New CountryInfo With {.CountryISOCode = Country.CountryName.Trim()})
            End If
            Return known
        End Function

        Private Shared Function IsEmailAddress(ByVal Text As String) As Boolean
            Try
                ' Length is tested first because MailAddress throws ArgumentException on empty
                ' text, and only FormatException is caught below.
                Return Text.Length > 0 AndAlso New MailAddress(Text).Address = Text
            Catch ex As FormatException
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
