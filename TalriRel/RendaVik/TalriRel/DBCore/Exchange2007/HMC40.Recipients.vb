Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' The recipients of the Exchange organisations as the panel created them: mailboxes
    ''' (HB_tblExchangeMailboxes) with the permissions granted on them, mail contacts, distribution groups
    ''' with their members, and every recipient's e-mail addresses (HB_tblExchangeEmailAddresses).
    ''' </summary>
    Partial Public Class HMC40

#Region "Mailboxes"

        ''' <summary>
        ''' The columns every mailbox query returns: the mailbox (MailboxID, OrganizationID, ADUserId,
        ''' MailboxDisplayName, UPN, Alias, EmailAddress, MailboxType, DatabaseName, Disabled, ForwardingEnabled,
        ''' ForwardTo, DeliverAndForward), its directory user's UserLDAPUrl and its organisation's
        ''' OrganizationName, SGMemberId and ExchHostingId.
        ''' </summary>
        Private Const MailboxSelect As String =
            "SELECT m.MailboxId AS MailboxID, m.OrganizationId AS OrganizationID, m.ADUserId, m.MailboxDisplayName, m.UPN, m.Alias, " &
            "m.EmailAddress, m.MailboxType, m.DatabaseName, m.Disabled, m.ForwardingEnabled, m.ForwardTo, m.DeliverAndForward, m.CreatedDate, " &
            "ISNULL(u.UserLDAPURL, N'') AS UserLDAPUrl, o.OrganizationName, o.SGMemberId, o.ExchHostingId " &
            "FROM HB_tblExchangeMailboxes m " &
            "INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
            "LEFT JOIN HB_tblADUsers u ON u.ADUserId = m.ADUserId "

        ''' <summary>
        ''' A mailbox (see MailboxSelect). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetMBDetail(ByVal MailboxId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, MailboxSelect & "WHERE m.MailboxId = @MailboxId",
                General.Param("@MailboxId", General.ToInt(MailboxId)))
        End Function

        ''' <summary>
        ''' The mailbox of a UPN in an organisation (see MailboxSelect). Throws an exception whose message
        ''' contains "No record found" when the organisation has no such mailbox.
        ''' </summary>
        Public Shared Function GetMailboxByUPN(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal UPN As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Cmd, "mailbox " & UPN,
                MailboxSelect & "WHERE m.OrganizationId = @OrganizationId AND m.UPN = @UPN",
                General.Param("@OrganizationId", OrganizationId), General.Param("@UPN", If(UPN, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The mailboxes of an organisation, by display name. UPNOrEmail matches part of the UPN or the
        ''' primary address, DisplayName part of the display name; blank filters are left out.
        ''' </summary>
        Public Shared Function GetMailboxes(ByVal OrganizationId As Integer, ByVal UPNOrEmail As String, ByVal DisplayName As String) As DataTable
            Return General.FillTable(Nothing, "Mailboxes", MailboxSelect &
                "WHERE m.OrganizationId = @OrganizationId AND (m.UPN LIKE N'%' + @UPNOrEmail + N'%' OR m.EmailAddress LIKE N'%' + @UPNOrEmail + N'%') " &
                "AND m.MailboxDisplayName LIKE N'%' + @DisplayName + N'%' ORDER BY m.MailboxDisplayName, m.MailboxId",
                General.Param("@OrganizationId", OrganizationId),
                General.Param("@UPNOrEmail", If(UPNOrEmail, String.Empty).Trim()),
                General.Param("@DisplayName", If(DisplayName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' How many mailboxes of the given types the organisations of an Exchange subscription hold.
        ''' </summary>
        Public Shared Function CountMailboxesOfHosting(ByVal Cmd As SqlCommand, ByVal ExchHostingId As Integer, ByVal MailboxTypes As IEnumerable(Of String)) As Integer
            Dim parameters As New List(Of SqlParameter) From {General.Param("@ExchHostingId", ExchHostingId)}
            Dim names As New List(Of String)
            For Each mailboxType As String In MailboxTypes
                names.Add("@Type" & names.Count)
                parameters.Add(General.Param(names(names.Count - 1), mailboxType))
            Next
            If names.Count = 0 Then Return 0
            Return CInt(General.ExecuteScalar(Cmd,
                "SELECT COUNT(*) FROM HB_tblExchangeMailboxes m INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
                "WHERE o.ExchHostingId = @ExchHostingId AND m.MailboxType IN (" & String.Join(", ", names) & ")", parameters.ToArray()))
        End Function

        ''' <summary>
        ''' How many mailboxes a directory user has (0 or 1).
        ''' </summary>
        Public Shared Function CountMailboxesOfADUser(ByVal Cmd As SqlCommand, ByVal ADUserId As Integer) As Integer
            Return CInt(General.ExecuteScalar(Cmd, "SELECT COUNT(*) FROM HB_tblExchangeMailboxes WHERE ADUserId = @ADUserId", General.Param("@ADUserId", ADUserId)))
        End Function

        ''' <summary>
        ''' Records a new mailbox and returns its MailboxId.
        ''' </summary>
        Public Shared Function InsertMailbox(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal ADUserId As Integer, ByVal DisplayName As String,
                                             ByVal UPN As String, ByVal MailboxAlias As String, ByVal EmailAddress As String,
                                             ByVal MailboxType As String, ByVal DatabaseName As String) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblExchangeMailboxes (OrganizationId, ADUserId, MailboxDisplayName, UPN, Alias, EmailAddress, MailboxType, DatabaseName) " &
                "VALUES (@OrganizationId, @ADUserId, @MailboxDisplayName, @UPN, @Alias, @EmailAddress, @MailboxType, @DatabaseName)",
                General.Param("@OrganizationId", OrganizationId), General.Param("@ADUserId", ADUserId),
                General.Param("@MailboxDisplayName", DisplayName), General.Param("@UPN", UPN), General.Param("@Alias", MailboxAlias),
                General.Param("@EmailAddress", EmailAddress), General.Param("@MailboxType", MailboxType),
                General.Param("@DatabaseName", If(DatabaseName, String.Empty)))
        End Function

        ''' <summary>
        ''' Changes what the panel records of a mailbox: a Nothing value leaves that column as it is.
        ''' </summary>
        Public Shared Sub UpdateMailbox(ByVal Cmd As SqlCommand, ByVal MailboxId As Integer, ByVal DisplayName As String, ByVal UPN As String,
                                        ByVal EmailAddress As String, ByVal DatabaseName As String, ByVal Disabled As Boolean?)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeMailboxes SET MailboxDisplayName = ISNULL(@MailboxDisplayName, MailboxDisplayName), UPN = ISNULL(@UPN, UPN), " &
                "EmailAddress = ISNULL(@EmailAddress, EmailAddress), DatabaseName = ISNULL(@DatabaseName, DatabaseName), " &
                "Disabled = CASE WHEN @SetDisabled = 1 THEN @Disabled ELSE Disabled END, UpdatedDate = GETDATE() WHERE MailboxId = @MailboxId",
                General.Param("@MailboxDisplayName", DisplayName), General.Param("@UPN", UPN), General.Param("@EmailAddress", EmailAddress),
                General.Param("@DatabaseName", DatabaseName), General.Param("@SetDisabled", If(Disabled.HasValue, 1, 0)),
                General.Param("@Disabled", Disabled.GetValueOrDefault()), General.Param("@MailboxId", MailboxId))
        End Sub

        ''' <summary>
        ''' Records a mailbox's forwarding as last set (read by the forwarding export).
        ''' </summary>
        Public Shared Sub UpdateMailboxForwarding(ByVal Cmd As SqlCommand, ByVal MailboxId As Integer, ByVal ForwardingEnabled As Boolean,
                                                  ByVal ForwardTo As String, ByVal DeliverAndForward As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeMailboxes SET ForwardingEnabled = @ForwardingEnabled, ForwardTo = @ForwardTo, " &
                "DeliverAndForward = @DeliverAndForward, UpdatedDate = GETDATE() WHERE MailboxId = @MailboxId",
                General.Param("@ForwardingEnabled", ForwardingEnabled), General.Param("@ForwardTo", If(ForwardTo, String.Empty)),
                General.Param("@DeliverAndForward", DeliverAndForward), General.Param("@MailboxId", MailboxId))
        End Sub

        ''' <summary>
        ''' Deletes the record of a mailbox with its permissions, addresses and group memberships.
        ''' </summary>
        Public Shared Sub DeleteMailbox(ByVal Cmd As SqlCommand, ByVal MailboxId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeMailboxPermissions WHERE MailboxId = @MailboxId", General.Param("@MailboxId", MailboxId))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDistributionListMembers WHERE MemberType = N'mailbox' AND MemberId = @MailboxId", General.Param("@MailboxId", MailboxId))
            DeleteRecipientAddresses(Cmd, "mailbox", MailboxId)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeMailboxes WHERE MailboxId = @MailboxId", General.Param("@MailboxId", MailboxId))
        End Sub

        ''' <summary>
        ''' The primary e-mail address of a mailbox, or an empty string.
        ''' </summary>
        Public Shared Function GetPrimaryEmailByMBID(ByVal MailboxId As Object) As String
            Return General.ToText(General.ExecuteScalar(Nothing, "SELECT EmailAddress FROM HB_tblExchangeMailboxes WHERE MailboxId = @MailboxId",
                General.Param("@MailboxId", General.ToInt(MailboxId))))
        End Function

#End Region

#Region "Mailbox permissions"

        ''' <summary>
        ''' Replaces the members holding a permission (SendAs, SendOnBehalf, FullAccess, Calendar) on a
        ''' mailbox: each member's address with its type (ExchangeGroupActionsAccountType) and access rights.
        ''' </summary>
        Public Shared Sub SetMailboxPermissions(ByVal Cmd As SqlCommand, ByVal MailboxId As Integer, ByVal Permission As String,
                                                ByVal Members As IEnumerable(Of Tuple(Of String, Constants.ExchangeGroupActionsAccountType, String)))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeMailboxPermissions WHERE MailboxId = @MailboxId AND Permission = @Permission",
                General.Param("@MailboxId", MailboxId), General.Param("@Permission", Permission))
            For Each member As Tuple(Of String, Constants.ExchangeGroupActionsAccountType, String) In Members
                General.ExecuteNonQuery(Cmd,
                    "INSERT INTO HB_tblExchangeMailboxPermissions (MailboxId, Permission, Member, MemberType, AccessRights) VALUES (@MailboxId, @Permission, @Member, @MemberType, @AccessRights)",
                    General.Param("@MailboxId", MailboxId), General.Param("@Permission", Permission), General.Param("@Member", member.Item1),
                    General.Param("@MemberType", CInt(member.Item2)), General.Param("@AccessRights", If(member.Item3, String.Empty)))
            Next
        End Sub

        ''' <summary>
        ''' The Send-As permissions of the mailboxes for the export (see PermissionsToExport).
        ''' </summary>
        Public Shared Function GetSendAsPermissionsToExport(ByVal Cmd As SqlCommand, ByVal OrganizationId As String, ByVal CompanyId As String, ByVal CustomerName As String,
                                                            ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As DataTable
            Return PermissionsToExport(Cmd, "SendAs", OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
        End Function

        ''' <summary>
        ''' The Send-on-Behalf permissions of the mailboxes for the export (see PermissionsToExport).
        ''' </summary>
        Public Shared Function GetSendOnBehalfPermissionsToExport(ByVal Cmd As SqlCommand, ByVal OrganizationId As String, ByVal CompanyId As String, ByVal CustomerName As String,
                                                                  ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As DataTable
            Return PermissionsToExport(Cmd, "SendOnBehalf", OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
        End Function

        ''' <summary>
        ''' The Full-Access permissions of the mailboxes for the export (see PermissionsToExport).
        ''' </summary>
        Public Shared Function GetFullAccessPermissionsToExport(ByVal Cmd As SqlCommand, ByVal OrganizationId As String, ByVal CompanyId As String, ByVal CustomerName As String,
                                                                ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As DataTable
            Return PermissionsToExport(Cmd, "FullAccess", OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
        End Function

        ''' <summary>
        ''' The calendar permissions of the mailboxes for the export (see PermissionsToExport).
        ''' </summary>
        Public Shared Function GetCalendarPermissionsToExport(ByVal Cmd As SqlCommand, ByVal OrganizationId As String, ByVal CompanyId As String, ByVal CustomerName As String,
                                                              ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As DataTable
            Return PermissionsToExport(Cmd, "Calendar", OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
        End Function

        ''' <summary>
        ''' One permission of the mailboxes of an organisation, or with OrganizationId "0" of every
        ''' organisation of the company's customers: Mailbox ("display name - UPN"), MailboxType, Member,
        ''' Permissions (the permission and its access rights), MemberType, Company, Customer, Organization,
        ''' CompanyId, OwnerName and CustomerId. The text filters match part of the customer's name, the
        ''' organisation's name, the mailbox's primary domain and its UPN. Throws an exception whose message
        ''' contains "No record found" when there is no such permission.
        ''' </summary>
        Private Shared Function PermissionsToExport(ByVal Cmd As SqlCommand, ByVal Permission As String, ByVal OrganizationId As String, ByVal CompanyId As String,
                                                    ByVal CustomerName As String, ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As DataTable
            Dim table As DataTable = General.FillTable(Cmd, Permission & "Permissions",
                "SELECT m.MailboxDisplayName + N' - ' + m.UPN AS Mailbox, m.MailboxType, p.Member, " &
                "CASE WHEN p.AccessRights = N'' THEN p.Permission ELSE p.Permission + N' (' + p.AccessRights + N')' END AS Permissions, " &
                "p.MemberType, co.CompanyName AS Company, c.FirstName + N' ' + c.LastName AS Customer, o.OrganizationName AS Organization, " &
                "c.CompanyId, co.FirstName + N' ' + co.LastName AS OwnerName, c.CustomerId " &
                "FROM HB_tblExchangeMailboxPermissions p " &
                "INNER JOIN HB_tblExchangeMailboxes m ON m.MailboxId = p.MailboxId " &
                "INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId " &
                "INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                "INNER JOIN HB_tblCompanies co ON co.CompanyId = c.CompanyId " &
                "WHERE p.Permission = @Permission AND (@OrganizationId = 0 OR m.OrganizationId = @OrganizationId) " &
                "AND (@CompanyId = 0 OR c.CompanyId = @CompanyId) " &
                "AND (c.FirstName + N' ' + c.LastName) LIKE N'%' + @CustomerName + N'%' " &
                "AND o.OrganizationName LIKE N'%' + @OrganizationName + N'%' " &
                "AND m.EmailAddress LIKE N'%' + @DomainName + N'%' AND m.UPN LIKE N'%' + @UPN + N'%' " &
                "ORDER BY o.OrganizationName, m.MailboxDisplayName, p.Member",
                General.Param("@Permission", Permission), General.Param("@OrganizationId", General.ToInt(OrganizationId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerName", If(CustomerName, String.Empty).Trim()),
                General.Param("@OrganizationName", If(OrganizationName, String.Empty).Trim()),
                General.Param("@DomainName", If(DomainName, String.Empty).Trim()),
                General.Param("@UPN", If(UPN, String.Empty).Trim()))
            If table.Rows.Count = 0 Then Throw New DataException("No record found: " & Permission & " permissions to export.")
            Return table
        End Function

#End Region

#Region "E-mail addresses"

        ''' <summary>
        ''' The recipient an address belongs to in the whole installation: RecipientType (mailbox, group,
        ''' contact), RecipientId and OrganizationId. No row when the address is free.
        ''' </summary>
        Public Shared Function GetAddressOwner(ByVal Cmd As SqlCommand, ByVal EmailAddress As String) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT TOP 1 RecipientType, RecipientId, OrganizationId, IsPrimary FROM HB_tblExchangeEmailAddresses WHERE EmailAddress = @EmailAddress",
                General.Param("@EmailAddress", If(EmailAddress, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' Replaces the addresses recorded for a recipient: its primary address and the others.
        ''' </summary>
        Public Shared Sub SetRecipientAddresses(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal RecipientType As String, ByVal RecipientId As Integer,
                                                ByVal PrimaryAddress As String, ByVal OtherAddresses As IEnumerable(Of String))
            DeleteRecipientAddresses(Cmd, RecipientType, RecipientId)
            Dim all As New List(Of String)
            If Not String.IsNullOrWhiteSpace(PrimaryAddress) Then all.Add(PrimaryAddress.Trim())
            If OtherAddresses IsNot Nothing Then
                For Each address As String In OtherAddresses
                    If Not String.IsNullOrWhiteSpace(address) AndAlso Not all.Contains(address.Trim(), StringComparer.OrdinalIgnoreCase) Then all.Add(address.Trim())
                Next
            End If
            For i As Integer = 0 To all.Count - 1
                General.ExecuteNonQuery(Cmd,
                    "INSERT INTO HB_tblExchangeEmailAddresses (OrganizationId, RecipientType, RecipientId, EmailAddress, IsPrimary) VALUES (@OrganizationId, @RecipientType, @RecipientId, @EmailAddress, @IsPrimary)",
                    General.Param("@OrganizationId", OrganizationId), General.Param("@RecipientType", RecipientType),
                    General.Param("@RecipientId", RecipientId), General.Param("@EmailAddress", all(i)), General.Param("@IsPrimary", i = 0))
            Next
        End Sub

        ''' <summary>
        ''' The addresses recorded for a recipient other than its primary one.
        ''' </summary>
        Public Shared Function GetRecipientAddresses(ByVal Cmd As SqlCommand, ByVal RecipientType As String, ByVal RecipientId As Integer) As List(Of String)
            Dim result As New List(Of String)
            Dim table As DataTable = General.FillTable(Cmd, "Addresses",
                "SELECT EmailAddress FROM HB_tblExchangeEmailAddresses WHERE RecipientType = @RecipientType AND RecipientId = @RecipientId AND IsPrimary = 0 ORDER BY AddressId",
                General.Param("@RecipientType", RecipientType), General.Param("@RecipientId", RecipientId))
            For Each row As DataRow In table.Rows
                result.Add(row("EmailAddress").ToString())
            Next
            Return result
        End Function

        Private Shared Sub DeleteRecipientAddresses(ByVal Cmd As SqlCommand, ByVal RecipientType As String, ByVal RecipientId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeEmailAddresses WHERE RecipientType = @RecipientType AND RecipientId = @RecipientId",
                General.Param("@RecipientType", RecipientType), General.Param("@RecipientId", RecipientId))
        End Sub

#End Region

#Region "Mail contacts"

        ''' <summary>
        ''' The columns every contact query returns (the HB_tblExchangeMailContacts row).
        ''' </summary>
        Private Const ContactSelect As String =
            "SELECT MailContactID, OrganizationId, HostedOrgId, ADUserId, MailContactDisplayName, ExternalEmailAddress, PrimarySMTPEmail, " &
            "ContactLDAPUrl, CountryId, PhoneNumber, SIPAddress, Disabled, HideFromOtherALs, PendingAction, IsMailContact, IsSyncWithBackend, " &
            "SetExternalAsPrimary FROM HB_tblExchangeMailContacts "

        ''' <summary>
        ''' A mail contact (the HB_tblExchangeMailContacts row). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetMailContact(ByVal MailContactId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, ContactSelect & "WHERE MailContactID = @MailContactID",
                General.Param("@MailContactID", General.ToInt(MailContactId)))
        End Function

        ''' <summary>
        ''' The mail contact of an external address in an organisation. Throws an exception whose message
        ''' contains "No record found" when there is none.
        ''' </summary>
        Public Shared Function GetMailContactByEmail(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal ExternalEmail As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Cmd, "mail contact " & ExternalEmail,
                ContactSelect & "WHERE OrganizationId = @OrganizationId AND ExternalEmailAddress = @ExternalEmailAddress",
                General.Param("@OrganizationId", OrganizationId), General.Param("@ExternalEmailAddress", If(ExternalEmail, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The mail contacts of an organisation, by display name; SearchText matches part of the name or
        ''' of the external address (blank: all).
        ''' </summary>
        Public Shared Function GetOrganizationMailContacts(ByVal OrganizationId As Integer, ByVal SearchText As String) As DataTable
            Return General.FillTable(Nothing, "MailContacts", ContactSelect &
                "WHERE OrganizationId = @OrganizationId AND (MailContactDisplayName LIKE N'%' + @SearchText + N'%' " &
                "OR ExternalEmailAddress LIKE N'%' + @SearchText + N'%') ORDER BY MailContactDisplayName, MailContactID",
                General.Param("@OrganizationId", OrganizationId), General.Param("@SearchText", If(SearchText, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' Records a new mail contact (or mail user, IsMailContact False) and returns its MailContactID.
        ''' </summary>
        Public Shared Function InsertMailContact(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal HostedOrgId As Integer, ByVal DisplayName As String,
                                                 ByVal ExternalEmail As String, ByVal PrimarySMTPEmail As String, ByVal ContactLDAPUrl As String,
                                                 ByVal CountryId As Integer, ByVal PhoneNumber As String, ByVal HideFromOtherALs As Boolean,
                                                 ByVal IsMailContact As Boolean) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblExchangeMailContacts (OrganizationId, HostedOrgId, MailContactDisplayName, ExternalEmailAddress, PrimarySMTPEmail, " &
                "ContactLDAPUrl, CountryId, PhoneNumber, HideFromOtherALs, IsMailContact) VALUES (@OrganizationId, @HostedOrgId, @DisplayName, " &
                "@ExternalEmail, @PrimarySMTPEmail, @ContactLDAPUrl, @CountryId, @PhoneNumber, @HideFromOtherALs, @IsMailContact)",
                General.Param("@OrganizationId", OrganizationId), General.Param("@HostedOrgId", HostedOrgId),
                General.Param("@DisplayName", DisplayName), General.Param("@ExternalEmail", ExternalEmail),
                General.Param("@PrimarySMTPEmail", If(PrimarySMTPEmail, String.Empty)), General.Param("@ContactLDAPUrl", ContactLDAPUrl),
                General.Param("@CountryId", CountryId), General.Param("@PhoneNumber", If(PhoneNumber, String.Empty)),
                General.Param("@HideFromOtherALs", HideFromOtherALs), General.Param("@IsMailContact", IsMailContact))
        End Function

        ''' <summary>
        ''' Changes what the panel records of a mail contact.
        ''' </summary>
        Public Shared Sub UpdateMailContact(ByVal Cmd As SqlCommand, ByVal MailContactId As Integer, ByVal DisplayName As String, ByVal PrimarySMTPEmail As String,
                                            ByVal CountryId As Integer, ByVal PhoneNumber As String, ByVal HideFromOtherALs As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeMailContacts SET MailContactDisplayName = @DisplayName, PrimarySMTPEmail = @PrimarySMTPEmail, CountryId = @CountryId, " &
                "PhoneNumber = @PhoneNumber, HideFromOtherALs = @HideFromOtherALs WHERE MailContactID = @MailContactID",
                General.Param("@DisplayName", DisplayName), General.Param("@PrimarySMTPEmail", If(PrimarySMTPEmail, String.Empty)),
                General.Param("@CountryId", CountryId), General.Param("@PhoneNumber", If(PhoneNumber, String.Empty)),
                General.Param("@HideFromOtherALs", HideFromOtherALs), General.Param("@MailContactID", MailContactId))
        End Sub

        ''' <summary>
        ''' Records that a mail contact is disabled (True) or enabled.
        ''' </summary>
        Public Shared Sub SetMailContactDisabled(ByVal Cmd As SqlCommand, ByVal MailContactId As Integer, ByVal Disabled As Boolean)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblExchangeMailContacts SET Disabled = @Disabled WHERE MailContactID = @MailContactID",
                General.Param("@Disabled", Disabled), General.Param("@MailContactID", MailContactId))
        End Sub

        ''' <summary>
        ''' Deletes the record of a mail contact with its addresses and group memberships.
        ''' </summary>
        Public Shared Sub DeleteMailContact(ByVal Cmd As SqlCommand, ByVal MailContactId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDistributionListMembers WHERE MemberType IN (N'contact', N'mailuser') AND MemberId = @Id", General.Param("@Id", MailContactId))
            DeleteRecipientAddresses(Cmd, "contact", MailContactId)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeMailContacts WHERE MailContactID = @Id", General.Param("@Id", MailContactId))
        End Sub

#End Region

#Region "Distribution groups"

        ''' <summary>
        ''' The columns every group query returns (the HB_tblExchangeDistributionLists row).
        ''' </summary>
        Private Const GroupSelect As String =
            "SELECT DistListId, OrganizationId, DistListName, EmailAddress, DistributionListType, LDAPGroup, ManagerUPN, RequireSenderAuthentication, " &
            "CreatedDate FROM HB_tblExchangeDistributionLists "

        ''' <summary>
        ''' A distribution group (DistListId, DistListName, EmailAddress, DistributionListType, LDAPGroup…).
        ''' No row for an unknown id.
        ''' </summary>
        Public Shared Function GetDistributionList(ByVal DistListId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, GroupSelect & "WHERE DistListId = @DistListId",
                General.Param("@DistListId", General.ToInt(DistListId)))
        End Function

        ''' <summary>
        ''' The primary address of a group, or an empty string.
        ''' </summary>
        Public Shared Function GetDListPrimaryEmail(ByVal DistListId As Object) As String
            Return General.ToText(General.ExecuteScalar(Nothing, "SELECT EmailAddress FROM HB_tblExchangeDistributionLists WHERE DistListId = @DistListId",
                General.Param("@DistListId", General.ToInt(DistListId))))
        End Function

        ''' <summary>
        ''' The groups of an organisation, by name; Name and EmailAddress match part of the name and of the
        ''' address (blank: all).
        ''' </summary>
        Public Shared Function GetDistributionLists(ByVal OrganizationId As Integer, ByVal Name As String, ByVal EmailAddress As String) As DataTable
            Return General.FillTable(Nothing, "DistributionLists", GroupSelect &
                "WHERE OrganizationId = @OrganizationId AND DistListName LIKE N'%' + @Name + N'%' AND EmailAddress LIKE N'%' + @EmailAddress + N'%' " &
                "ORDER BY DistListName, DistListId",
                General.Param("@OrganizationId", OrganizationId), General.Param("@Name", If(Name, String.Empty).Trim()),
                General.Param("@EmailAddress", If(EmailAddress, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' Records a new group and returns its DistListId.
        ''' </summary>
        Public Shared Function InsertDistributionList(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal Name As String, ByVal EmailAddress As String,
                                                      ByVal ListType As Integer, ByVal LDAPGroup As String, ByVal ManagerUPN As String,
                                                      ByVal RequireSenderAuthentication As Boolean) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblExchangeDistributionLists (OrganizationId, DistListName, EmailAddress, DistributionListType, LDAPGroup, ManagerUPN, " &
                "RequireSenderAuthentication) VALUES (@OrganizationId, @Name, @EmailAddress, @ListType, @LDAPGroup, @ManagerUPN, @RequireSenderAuthentication)",
                General.Param("@OrganizationId", OrganizationId), General.Param("@Name", Name), General.Param("@EmailAddress", EmailAddress),
                General.Param("@ListType", ListType), General.Param("@LDAPGroup", LDAPGroup), General.Param("@ManagerUPN", If(ManagerUPN, String.Empty)),
                General.Param("@RequireSenderAuthentication", RequireSenderAuthentication))
        End Function

        ''' <summary>
        ''' Changes a group's name, manager and sender authentication as last set.
        ''' </summary>
        Public Shared Sub UpdateDistributionList(ByVal Cmd As SqlCommand, ByVal DistListId As Integer, ByVal Name As String, ByVal ManagerUPN As String,
                                                 ByVal RequireSenderAuthentication As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeDistributionLists SET DistListName = @Name, ManagerUPN = @ManagerUPN, RequireSenderAuthentication = @RequireSenderAuthentication " &
                "WHERE DistListId = @DistListId",
                General.Param("@Name", Name), General.Param("@ManagerUPN", If(ManagerUPN, String.Empty)),
                General.Param("@RequireSenderAuthentication", RequireSenderAuthentication), General.Param("@DistListId", DistListId))
        End Sub

        ''' <summary>
        ''' Records a group's new primary address.
        ''' </summary>
        Public Shared Sub UpdateDistributionListAddress(ByVal Cmd As SqlCommand, ByVal DistListId As Integer, ByVal EmailAddress As String)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblExchangeDistributionLists SET EmailAddress = @EmailAddress WHERE DistListId = @DistListId",
                General.Param("@EmailAddress", EmailAddress), General.Param("@DistListId", DistListId))
        End Sub

        ''' <summary>
        ''' Deletes the record of a group with its members, its addresses and its own memberships.
        ''' </summary>
        Public Shared Sub DeleteDistributionList(ByVal Cmd As SqlCommand, ByVal DistListId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDistributionListMembers WHERE DistListId = @Id OR (MemberType = N'distlist' AND MemberId = @Id)",
                General.Param("@Id", DistListId))
            DeleteRecipientAddresses(Cmd, "group", DistListId)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDistributionLists WHERE DistListId = @Id", General.Param("@Id", DistListId))
        End Sub

        ''' <summary>
        ''' The members of a group: MemberType (mailbox, contact, mailuser, distlist), MemberId and MemberEmail.
        ''' </summary>
        Public Shared Function GetDistributionListMembers(ByVal Cmd As SqlCommand, ByVal DistListId As Integer) As DataTable
            Return General.FillTable(Cmd, "DistributionListMembers",
                "SELECT MemberType, MemberId, MemberEmail FROM HB_tblExchangeDistributionListMembers WHERE DistListId = @DistListId ORDER BY Id",
                General.Param("@DistListId", DistListId))
        End Function

        ''' <summary>
        ''' Records a member of a group (nothing when it is one already).
        ''' </summary>
        Public Shared Sub AddDistributionListMember(ByVal Cmd As SqlCommand, ByVal DistListId As Integer, ByVal MemberType As String, ByVal MemberId As Integer, ByVal MemberEmail As String)
            If CInt(General.ExecuteScalar(Cmd,
                "SELECT COUNT(*) FROM HB_tblExchangeDistributionListMembers WHERE DistListId = @DistListId AND MemberType = @MemberType AND MemberId = @MemberId",
                General.Param("@DistListId", DistListId), General.Param("@MemberType", MemberType), General.Param("@MemberId", MemberId))) > 0 Then Return
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblExchangeDistributionListMembers (DistListId, MemberType, MemberId, MemberEmail) VALUES (@DistListId, @MemberType, @MemberId, @MemberEmail)",
                General.Param("@DistListId", DistListId), General.Param("@MemberType", MemberType), General.Param("@MemberId", MemberId),
                General.Param("@MemberEmail", If(MemberEmail, String.Empty)))
        End Sub

        ''' <summary>
        ''' Deletes the record of a member of a group.
        ''' </summary>
        Public Shared Sub RemoveDistributionListMember(ByVal Cmd As SqlCommand, ByVal DistListId As Integer, ByVal MemberType As String, ByVal MemberId As Integer)
            General.ExecuteNonQuery(Cmd,
                "DELETE FROM HB_tblExchangeDistributionListMembers WHERE DistListId = @DistListId AND MemberType = @MemberType AND MemberId = @MemberId",
                General.Param("@DistListId", DistListId), General.Param("@MemberType", MemberType), General.Param("@MemberId", MemberId))
        End Sub

#End Region

    End Class

End Namespace
