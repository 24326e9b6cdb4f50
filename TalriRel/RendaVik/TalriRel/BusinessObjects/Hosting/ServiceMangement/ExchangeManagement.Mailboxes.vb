Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports JobAction = RendaVik.TalriRel.DBCore.Constants.ExchangeJobActionType

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Mailboxes: listing, adding, disabling, enabling and removing them, their general settings,
    ''' addresses, password, language, time zone and database.
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Mailbox access"

        ''' <summary>
        ''' A mailbox of an organisation as the panel recorded it.
        ''' </summary>
        Friend Class MailboxRecord
            ''' <summary>
            ''' Key of the panel's mailbox row (column MailboxID); the job queue, the listing and
            ''' every record update address the mailbox by it.
            ''' </summary>
            Public MailboxId As Integer
            ''' <summary>
            ''' Panel id of the directory user that owns the mailbox; the password and UPN changes
            ''' update that user's record through it.
            ''' </summary>
            Public ADUserId As Integer
            ''' <summary>
            ''' Filled from the UserLDAPUrl column, this LDAP path is the id every call to the
            ''' Exchange agent uses for the mailbox and for references to it.
            ''' </summary>
            Public DN As String
            ''' <summary>
            ''' The sign-in name that public methods take to find the mailbox; SaveMailboxAddresses
            ''' keeps it among the mailbox's addresses.
            ''' </summary>
            Public UPN As String
            Public EmailAddress As String
            Public DisplayName As String
            ''' <summary>
            ''' Recipient type as stored, one of the MailboxTypes spellings when written by
            ''' AddMailbox.
            ''' </summary>
            Public MailboxType As String
            Public Database As String
            ''' <summary>
            ''' Mirrors the server's "disabled" flag; SetMailboxDisabled changes both together.
            ''' </summary>
            Public Disabled As Boolean
        End Class

        ''' <summary>
        ''' The organisation's mailbox of a UPN; throws ArgumentException when it has none.
        ''' </summary>
        Friend Shared Function OpenMailbox(ByVal Org As OrganizationContext, ByVal UPN As String) As MailboxRecord
            ' The lookup is scoped to the organisation, so a UPN that exists only in another
            ' organisation is reported as missing too.
            Try
                Using dr As SqlDataReader = DBCore.Exchange2007.HMC40.GetMailboxByUPN(Nothing, Org.OrganizationId, UPN)
                    dr.Read()
                    Return New MailboxRecord With {
                        .MailboxId = CInt(dr("MailboxID")), .ADUserId = CInt(dr("ADUserId")), .DN = dr("UserLDAPUrl").ToString(),
                        .UPN = dr("UPN").ToString(), .EmailAddress = dr("EmailAddress").ToString(), .DisplayName = dr("MailboxDisplayName").ToString(),
                        .MailboxType = dr("MailboxType").ToString(), .Database = dr("DatabaseName").ToString(), .Disabled = CBool(dr("Disabled"))}
                End Using
            Catch ex As DataException When ex.Message.Contains("No record found")
                ' GetMailboxByUPN reports a missing row as a DataException whose message contains
                ' "No record found"; only that case is turned into an ArgumentException, and any
                ' other data error passes through unchanged.
                Throw New ArgumentException("The organization " & Org.OrganizationName & " has no mailbox " & UPN & ".")
            End Try
        End Function

        ''' <summary>
        ''' The organisation's mailbox of a MailboxId; throws ArgumentException when it has none.
        ''' </summary>
        Friend Shared Function OpenMailbox(ByVal Org As OrganizationContext, ByVal MailboxId As Integer) As MailboxRecord
            ' Stays empty unless the detail row exists and belongs to Org, so an unknown id and a
            ' mailbox of another organisation give the same ArgumentException.
            Dim upn As String = String.Empty
            Using dr As SqlDataReader = DBCore.Exchange2007.HMC40.GetMBDetail(MailboxId)
                If dr.Read() AndAlso CInt(dr("OrganizationID")) = Org.OrganizationId Then upn = dr("UPN").ToString()
            End Using
            If upn.Length = 0 Then Throw New ArgumentException("The organization " & Org.OrganizationName & " has no mailbox " & MailboxId & ".")
            ' Resolving through the UPN overload means both overloads build the record from the
            ' same query and columns.
            Return OpenMailbox(Org, upn)
        End Function

        ''' <summary>
        ''' The mailbox as the Exchange server keeps it; throws RemoteServerException when the server has none.
        ''' </summary>
        Friend Shared Function ServerMailbox(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord) As JObject
            ' Asks the agent for the object of kind "mailbox" whose id is the recorded LDAP path
            ' and returns the "object" member of the answer as the server's current view of the
            ' mailbox.
            Return CType(Agent(Org).Send("get", New JObject(New JProperty("kind", "mailbox"), New JProperty("id", Mailbox.DN)))("object"), JObject)
        End Function

        ''' <summary>
        ''' Reads a mailbox of the company's organisation from its server.
        ''' </summary>
        Private Shared Function ReadMailbox(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal UPN As String) As JObject
            ' The organisation is opened for the company first, so the mailbox lookup that follows
            ' is limited to that organisation.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Return ServerMailbox(org, OpenMailbox(org, UPN))
        End Function

        ''' <summary>
        ''' Changes fields of a mailbox on its server.
        ''' </summary>
        Friend Shared Sub ChangeMailbox(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal Fields As JObject)
            ' Only the given Fields are passed to the agent's ChangeObject, together with the
            ' mailbox's LDAP path.
            Agent(Org).ChangeObject("mailbox", Mailbox.DN, Fields)
        End Sub

        ''' <summary>
        ''' Runs a change of a mailbox of the company's organisation (see Run).
        ''' </summary>
        Private Shared Function RunOnMailbox(ByVal Title As String, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal UPN As String, ByVal AuditAccount As Object,
                                             ByVal Item As EventItem, ByVal Work As Func(Of OrganizationContext, MailboxRecord, ResponseArguments)) As ResponseArguments
            ' The mailbox is looked up inside the work given to Run, so an unknown UPN fails
            ' within Run just as the work's own ArgumentExceptions do.
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, Item, Function(org) Work(org, OpenMailbox(org, UPN)))
        End Function

#End Region

#Region "Lifecycle"

        ''' <summary>
        ''' The mailboxes of an organisation of the company's customer, by display name; UPNOrEmail and
        ''' DisplayName match part of the UPN or primary address and of the display name (blank: all).
        ''' </summary>
        Public Shared Function GetMailboxListing(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal UPNOrEmail As String, ByVal DisplayName As String) As List(Of ExchangeMailbox)
            ' The organisation is opened for the company before listing, so only that
            ' organisation's rows are read; the UPN/e-mail and display-name filtering is left to
            ' GetMailboxes.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim result As New List(Of ExchangeMailbox)
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetMailboxes(org.OrganizationId, UPNOrEmail, DisplayName).Rows
                ' Each row becomes one ExchangeMailbox, in the order GetMailboxes returns them;
                ' these values come from the panel's records, not from the server.
                result.Add(New ExchangeMailbox With {
                    .MailboxId = CInt(row("MailboxID")), .DisplayName = row("MailboxDisplayName").ToString(), .UserPrincipalName = row("UPN").ToString(),
                    .Alias = row("Alias").ToString(), .PrimaryEmailAddress = row("EmailAddress").ToString(), .MailboxType = row("MailboxType").ToString(),
                    .Database = row("DatabaseName").ToString(), .Disabled = CBool(row("Disabled"))})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds a mailbox to an organisation of the company's customer. The subscription's quota of the
        ''' mailbox's type must allow one more (else OrganizationQuotaReached); its addresses must be on
        ''' accepted domains of the organisation and free. A directory user of the UPN in the organisation's
        ''' hosted organisation is given the mailbox; otherwise the user is made (with ExMailbox.Password, which
        ''' must meet the organisation's password policy). AssociatedKey is the new MailboxId.
        ''' </summary>
        Public Shared Function AddMailbox(ByVal ExMailbox As ExchangeMailbox, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Add mailbox"
            ' All validation, the quota check, the directory and server calls and the panel writes
            ' run inside Run's work, in this order, so a failed check stops before anything is
            ' created.
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, EventItem.AddMailbox,
                Function(org)
                    If ExMailbox Is Nothing Then Throw New ArgumentException("The mailbox is missing.")
                    ' A blank type means "User Mailbox"; anything else is trimmed before matching.
                    Dim mailboxType As String = If(String.IsNullOrWhiteSpace(ExMailbox.MailboxType), "User Mailbox", ExMailbox.MailboxType.Trim())
                    ' Matching ignores case and replaces the input with the spelling listed in
                    ' MailboxTypes, so later comparisons such as the "enabled" test compare exact
                    ' spellings; the result is Nothing when no entry matches.
                    mailboxType = Array.Find(MailboxTypes, Function(t) String.Equals(t, mailboxType, StringComparison.OrdinalIgnoreCase))
                    If mailboxType Is Nothing Then Throw New ArgumentException("""" & ExMailbox.MailboxType & """ is not a mailbox type: use " & String.Join(", ", MailboxTypes) & ".")
                    Dim displayName As String = If(ExMailbox.DisplayName, String.Empty).Trim()
                    If displayName.Length = 0 Then Throw New ArgumentException("The display name is missing.")

                    ' The UPN is trimmed and lowercased. When it is blank it is built from the
                    ' alias and the organisation's default domain, e.g. alias " Ann " with default
                    ' domain D gives "ann@D".
                    Dim upn As String = If(ExMailbox.UserPrincipalName, String.Empty).Trim().ToLowerInvariant()
                    If upn.Length = 0 Then upn = If(ExMailbox.Alias, String.Empty).Trim().ToLowerInvariant() & "@" & org.DefaultDomain
                    ' The checked address returned by RequireAddress replaces upn and is used
                    ' everywhere below.
                    upn = RequireAddress(upn, "The user principal name")
                    ' Without an alias, the part of the UPN before its first "@" is used, e.g.
                    ' "ann@D" gives "ann"; a given alias is trimmed and lowercased.
                    Dim mailboxAlias As String = If(String.IsNullOrWhiteSpace(ExMailbox.Alias), upn.Substring(0, upn.IndexOf("@"c)), ExMailbox.Alias.Trim().ToLowerInvariant())
                    ' Because the alias is already lowercased, uppercase input passes; only
                    ' letters a–z, digits and the listed punctuation are allowed, so spaces, "@"
                    ' and non-ASCII letters are refused.
                    If Not Regex.IsMatch(mailboxAlias, "^[a-z0-9!#$%&'*+/=?^_`{|}~.-]+$") Then Throw New ArgumentException("""" & mailboxAlias & """ is not a valid alias.")
                    ' The primary address defaults to the UPN; a given one is checked and
                    ' normalised by RequireFreeOrganizationAddress below.
                    Dim primary As String = If(String.IsNullOrWhiteSpace(ExMailbox.PrimaryEmailAddress), upn, ExMailbox.PrimaryEmailAddress)

                    ' The quota is counted per resource code of the mailbox type, so each type has
                    ' its own limit.
                    Dim resourceCode As String = DBCore.Exchange2007.Common.GetMailboxResourceCode(mailboxType)
                    If Not DBCore.Exchange2007.Common.AddMailboxAllowed(Nothing, org.ExchHostingId, CompanyId, resourceCode) Then
                        ' This is a refusal rather than an exception and happens before any
                        ' directory, server or panel change. The message appends "es" to the type,
                        ' e.g. "User Mailbox" gives "User Mailboxes".
                        Return Refused(Title, ResponseCodes.OrganizationQuotaReached, "The subscription's quota of " & mailboxType & "es is reached.")
                    End If
                    ' The primary address must be on an accepted domain and unused. The UPN is
                    ' checked separately only when it differs, so an address shared by both is
                    ' checked once.
                    primary = RequireFreeOrganizationAddress(org, primary, "The primary e-mail address")
                    If Not String.Equals(upn, primary, StringComparison.OrdinalIgnoreCase) Then RequireFreeOrganizationAddress(org, upn, "The user principal name")
                    ' A blank database is sent as an empty string. A given name must match one of
                    ' the organisation's available databases, ignoring case, but the caller's
                    ' spelling is what is sent and stored.
                    Dim database As String = If(ExMailbox.Database, String.Empty).Trim()
                    If database.Length > 0 AndAlso Not GetAvailableMailboxDatabases(org.OrganizationId, CompanyId).Contains(database, StringComparer.OrdinalIgnoreCase) Then
                        Throw New ArgumentException("The database " & database & " is not a mailbox database of the organization's servers.")
                    End If

                    ' The directory user: the hosted organisation's user of the UPN, or a new one.
                    Dim domain As New DBCore.Exchange2007.Standalone.ADDomain(CStr(org.ADDomainId))
                    ' The directory client works on the organisation's AD domain; it is needed
                    ' only when a new user is created below.
                    Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(domain)
                    ' An id greater than zero means the UPN already has a directory user in the
                    ' panel; zero later triggers the insert of a new user record.
                    Dim adUserId As Integer = DBCore.ActiveDirectory.GetADUserIdByUPN(Nothing, upn)
                    Dim userUrl As String
                    If adUserId > 0 Then
                        Using user As SqlDataReader = DBCore.ActiveDirectory.GetADUser(adUserId)
                            user.Read()
                            ' An existing user is reused only when it belongs to this
                            ' organisation's hosted organisation. Its password is left as it is,
                            ' and ExMailbox.Password is neither checked nor used on this path.
                            If CInt(user("HostedOrgId")) <> org.HostedOrgId Then Throw New ArgumentException("The user " & upn & " belongs to another hosted organization.")
                            userUrl = user("UserLDAPURL").ToString()
                        End Using
                    Else
                        ' An empty result means the password meets the hosted organisation's
                        ' policy; any other text is the reason it fails and becomes the error
                        ' message.
                        Dim problem As String = SaaSHosting.ActiveDirectoryUser.PasswordProblem(org.HostedOrgId, 1, ExMailbox.Password)
                        If problem.Length > 0 Then Throw New ArgumentException(problem)
                        ' The new user's CN is the escaped alias, placed under the organisation's
                        ' OU.
                        userUrl = ChildLDAPURL(org.OULDAPURL, "CN=" & EscapeRDN(mailboxAlias))
                        ' Only "User Mailbox" and "Linked Mailbox" users are created enabled;
                        ' every other type gets a disabled account. The user is not forced to
                        ' change the password at next sign-in.
                        directory.SaveUser(userUrl, New JObject(
                            New JProperty("upn", upn), New JProperty("samAccountName", mailboxAlias), New JProperty("displayName", displayName),
                            New JProperty("firstName", If(ExMailbox.FirstName, String.Empty)), New JProperty("lastName", If(ExMailbox.LastName, String.Empty)),
                            New JProperty("enabled", mailboxType = "User Mailbox" OrElse mailboxType = "Linked Mailbox"), New JProperty("mustChangePassword", False)),
                            ExMailbox.Password)
                    End If

                    ' The mailbox is created for the user's LDAP path. When the UPN differs from
                    ' the primary address, it is added as a secondary address, so the user's
                    ' sign-in name also receives mail.
                    Agent(org).CreateObject("mailbox", userUrl, New JObject(
                        New JProperty("organization", org.OrganizationName), New JProperty("userPrincipalName", upn),
                        New JProperty("displayName", displayName), New JProperty("alias", mailboxAlias), New JProperty("primarySmtpAddress", primary),
                        New JProperty("emailAddresses", ProxyAddresses(primary, If(upn = primary, New String() {}, {upn}))),
                        New JProperty("recipientTypeDetails", mailboxType), New JProperty("database", database),
                        New JProperty("firstName", If(ExMailbox.FirstName, String.Empty)), New JProperty("lastName", If(ExMailbox.LastName, String.Empty)),
                        New JProperty("disabled", False)))

                    Dim mailboxId As Integer
                    ' The panel is written only after the directory and server calls have
                    ' returned, and its writes share one transaction, so either all or none of
                    ' them are recorded.
                    DBCore.General.InTransaction(
                        Sub(cmd)
                            ' A user record is inserted only for a directory user created above;
                            ' the id of a reused user is kept.
                            If adUserId = 0 Then
                                adUserId = DBCore.ActiveDirectory.InsertADUser(cmd, org.ADDomainId, org.HostedOrgId, org.CustomerId, userUrl, upn, displayName,
                                                                              ExMailbox.FirstName, ExMailbox.LastName, String.Empty, 1)
                            End If
                            mailboxId = DBCore.Exchange2007.HMC40.InsertMailbox(cmd, org.OrganizationId, adUserId, displayName, upn, mailboxAlias, primary, mailboxType, database)
                            ' Records the mailbox's primary address and its UPN as addresses in
                            ' the panel so that later free-address checks see them.
                            DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, org.OrganizationId, "mailbox", mailboxId, primary, {upn})
                        End Sub)
                    ' The new MailboxId, as text, is the response's AssociatedKey.
                    Return Done(Title, "Mailbox " & upn & " added successfully.", CStr(mailboxId))
                End Function)
        End Function

        ''' <summary>
        ''' Disables a mailbox (mail is refused, the user cannot sign in to it). With AddJob the change is
        ''' queued as a group job (AssociatedKey: the job id) that ExchangeJobHandler carries out.
        ''' </summary>
        Public Shared Function DisableMailbox(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal AddJob As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' With AddJob nothing changes now and the job id is returned; otherwise the server and
            ' the record are changed at once.
            Return RunOnMailbox("Disable mailbox", OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.DisableMailbox,
                Function(org, mailbox) If(AddJob, QueueMailboxJob(org, mailbox, JobAction.DisableMailbox, "Disable mailbox", AuditAccount), SetMailboxDisabled(org, mailbox, True)))
        End Function

        ''' <summary>
        ''' Enables a disabled mailbox; with AddJob the change is queued (see DisableMailbox).
        ''' </summary>
        Public Shared Function EnableMailbox(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal AddJob As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' Same choice as DisableMailbox, with the enable job action and the flag set to False.
            Return RunOnMailbox("Enable mailbox", OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.EnableMailbox,
                Function(org, mailbox) If(AddJob, QueueMailboxJob(org, mailbox, JobAction.EnableMailbox, "Enable mailbox", AuditAccount), SetMailboxDisabled(org, mailbox, False)))
        End Function

        ''' <summary>
        ''' Removes a mailbox (its directory user stays): it leaves its groups and the permissions of other
        ''' mailboxes. With AddJob the removal is queued (see DisableMailbox).
        ''' </summary>
        Public Shared Function RemoveMailbox(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal AddJob As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' Queued removal returns the job id; otherwise RemoveMailboxNow clears references,
            ' removes the mailbox and deletes its record at once.
            Return RunOnMailbox("Remove mailbox", OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.RemoveMailbox,
                Function(org, mailbox) If(AddJob, QueueMailboxJob(org, mailbox, JobAction.RemoveMailbox, "Remove mailbox", AuditAccount), RemoveMailboxNow(org, mailbox)))
        End Function

        ''' <summary>
        ''' Records a group job for the mailbox and returns its id as AssociatedKey. The description
        ''' reads, e.g., "Disable mailbox Ann [ann@D]."; a missing audit account is stored as an
        ''' empty string.
        ''' </summary>
        Private Shared Function QueueMailboxJob(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal Action As JobAction, ByVal Title As String, ByVal AuditAccount As Object) As ResponseArguments
            Dim jobId As String = DBCore.Exchange2007.Standalone.Insert_ExchangeGroupJobs(Title & " " & Mailbox.DisplayName & " [" & Mailbox.UPN & "].",
                CStr(Org.CompanyId), CStr(Org.CustomerId), CStr(Org.ExchHostingId), CStr(Org.OrganizationId), CStr(Mailbox.MailboxId), CInt(Action), Date.Now,
                If(AuditAccount Is Nothing, String.Empty, AuditAccount.ToString()), String.Empty, DBCore.Constants.ExchangeGroupActionsAccountType.User,
                "[" & Mailbox.DisplayName & " - " & Mailbox.UPN & "]")
            Return Done(Title, Title & " of " & Mailbox.UPN & " queued.", jobId)
        End Function

        ''' <summary>
        ''' Disables (True) or enables a mailbox now.
        ''' </summary>
        Friend Shared Function SetMailboxDisabled(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal Disabled As Boolean) As ResponseArguments
            ' The server is changed first, so a failure there leaves the panel's Disabled flag as
            ' it was.
            ChangeMailbox(Org, Mailbox, New JObject(New JProperty("disabled", Disabled)))
            ' Only the Disabled argument is given a value here; the other fields are passed as
            ' Nothing.
            DBCore.Exchange2007.HMC40.UpdateMailbox(Nothing, Mailbox.MailboxId, Nothing, Nothing, Nothing, Nothing, Disabled)
            Return Done(If(Disabled, "Disable mailbox", "Enable mailbox"), "Mailbox " & Mailbox.UPN & If(Disabled, " disabled", " enabled") & " successfully.")
        End Function

        ''' <summary>
        ''' Removes a mailbox now: from its groups and from the permissions, forwarding and delivery
        ''' restrictions of the organisation's other recipients, then the mailbox itself.
        ''' </summary>
        Friend Shared Function RemoveMailboxNow(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord) As ResponseArguments
            ' One agent client serves both the reference clean-up and the removal.
            Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(Org)
            ' References are cleared while the mailbox still exists, so that no group, mailbox or
            ' contact of the organisation still names its path once it is gone.
            RemoveRecipientReferences(Org, agent, Mailbox.DN)
            agent.RemoveObject("mailbox", Mailbox.DN)
            ' The panel row is deleted last, only after the server has removed the mailbox; the
            ' directory user and its record are left in place.
            DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.DeleteMailbox(cmd, Mailbox.MailboxId))
            Return Done("Remove mailbox", "Mailbox " & Mailbox.UPN & " removed successfully.")
        End Function

        ''' <summary>
        ''' Takes a recipient (its LDAP path) out of everything of the organisation that names it before it
        ''' goes: group members, managers, moderators and Send-As; mailbox Send-As, Send-on-Behalf, Full-Access
        ''' and forwarding; the delivery restrictions of mailboxes, groups and contacts.
        ''' </summary>
        Friend Shared Sub RemoveRecipientReferences(ByVal Org As OrganizationContext, ByVal Agent As RemoteServer.RemoteServerClient, ByVal DN As String)
            ' Every listing is filtered by the organisation's name, so recipients of other
            ' organisations are never changed.
            Dim where As New JObject(New JProperty("organization", Org.OrganizationName))
            ' These multi-valued fields hold recipient paths; each one is scanned on every object.
            Dim lists As String() = {"members", "acceptMessagesOnlyFrom", "rejectMessagesFrom", "sendAs", "sendOnBehalf", "moderatedBy", "bypassModerationFrom"}
            For Each kind As String In {"distributiongroup", "mailbox", "mailcontact"}
                For Each obj As JObject In Agent.ListObjects(kind, where)
                    Dim id As String = RemoteServer.RemoteServerClient.TextOf(obj, "id")
                    ' The departing recipient itself is skipped; its own lists are not edited.
                    If String.Equals(id, DN, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim changes As New JObject()
                    For Each field As String In lists
                        Dim values As List(Of String) = TextList(obj, field)
                        ' A field is sent only when something was removed, and then as its full
                        ' remaining list; e.g. members [A, X, B] with DN X becomes [A, B]. Matches
                        ' ignore case.
                        If values.RemoveAll(Function(v) String.Equals(v, DN, StringComparison.OrdinalIgnoreCase)) > 0 Then changes(field) = New JArray(values.ToArray())
                    Next
                    For Each field As String In {"forwardingAddress", "managedBy"}
                        ' These single-valued fields are cleared to null only when they name the
                        ' recipient.
                        If String.Equals(RemoteServer.RemoteServerClient.TextOf(obj, field), DN, StringComparison.OrdinalIgnoreCase) Then changes(field) = JValue.CreateNull()
                    Next
                    ' Full-access entries are objects whose "user" names the grantee; the field
                    ' name is matched ignoring case, and objects without the array are left alone.
                    Dim access As JArray = TryCast(obj.GetValue("fullAccess", StringComparison.OrdinalIgnoreCase), JArray)
                    If access IsNot Nothing Then
                        Dim kept As New JArray(access.Where(Function(a) Not String.Equals(RemoteServer.RemoteServerClient.TextOf(CType(a, JObject), "user"), DN, StringComparison.OrdinalIgnoreCase)))
                        ' The array is replaced only when at least one entry was dropped.
                        If kept.Count < access.Count Then changes("fullAccess") = kept
                    End If
                    ' Each object that named the recipient gets a single ChangeObject with all of
                    ' its changes; objects that did not name it cause no call.
                    If changes.Count > 0 Then Agent.ChangeObject(kind, id, changes)
                Next
            Next
        End Sub

#End Region

#Region "General settings"

        ''' <summary>
        ''' The general settings of a mailbox of the company's organisation, as its server keeps them.
        ''' </summary>
        Public Shared Function GetMailboxGeneralSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As MailboxGeneralSettings
            ' These settings come from the server's current copy of the mailbox, not from the
            ' panel's records.
            Dim mailbox As JObject = ReadMailbox(OrganizationId, CompanyId, MailboxUPN)
            Dim text As Func(Of String, String) = Function(f) RemoteServer.RemoteServerClient.TextOf(mailbox, f)
            Return New MailboxGeneralSettings With {
                .DisplayName = text("displayName"), .FirstName = text("firstName"), .Initials = text("initials"), .LastName = text("lastName"),
                .Alias = text("alias"), .HiddenFromAddressLists = Flag(mailbox, "hiddenFromAddressLists"), .Company = text("company"),
                .Department = text("department"), .JobTitle = text("title"), .BusinessPhone = text("phone"), .MobilePhone = text("mobilePhone"),
                .Fax = text("fax"), .Address = text("streetAddress"), .City = text("city"), .State = text("stateOrProvince"),
                .ZipCode = text("postalCode"), .Country = text("countryOrRegion"), .Notes = text("notes")}
        End Function

        ''' <summary>
        ''' Sets the general settings of a mailbox (the display name may not be empty; the alias, when given,
        ''' must be valid).
        ''' </summary>
        Public Shared Function UpdateMailboxGeneralSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                            ByVal MGSettings As MailboxGeneralSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Update mailbox general settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.UpdateMailboxGeneralSettings,
                Function(org, mailbox)
                    ' The display name is the only required field; a missing settings object is
                    ' refused with the same message.
                    If MGSettings Is Nothing OrElse String.IsNullOrWhiteSpace(MGSettings.DisplayName) Then Throw New ArgumentException("The display name is missing.")
                    ' Missing values are sent as empty strings rather than being left out, so
                    ' every listed field is written on each update.
                    Dim fields As New JObject(
                        New JProperty("displayName", MGSettings.DisplayName.Trim()), New JProperty("firstName", If(MGSettings.FirstName, String.Empty)),
                        New JProperty("initials", If(MGSettings.Initials, String.Empty)), New JProperty("lastName", If(MGSettings.LastName, String.Empty)),
                        New JProperty("hiddenFromAddressLists", MGSettings.HiddenFromAddressLists), New JProperty("company", If(MGSettings.Company, String.Empty)),
                        New JProperty("department", If(MGSettings.Department, String.Empty)), New JProperty("title", If(MGSettings.JobTitle, String.Empty)),
                        New JProperty("phone", If(MGSettings.BusinessPhone, String.Empty)), New JProperty("mobilePhone", If(MGSettings.MobilePhone, String.Empty)),
                        New JProperty("fax", If(MGSettings.Fax, String.Empty)), New JProperty("streetAddress", If(MGSettings.Address, String.Empty)),
                        New JProperty("city", If(MGSettings.City, String.Empty)), New JProperty("stateOrProvince", If(MGSettings.State, String.Empty)),
                        New JProperty("postalCode", If(MGSettings.ZipCode, String.Empty)), New JProperty("countryOrRegion", If(MGSettings.Country, String.Empty)),
                        New JProperty("notes", If(MGSettings.Notes, String.Empty)))
                    ' A blank alias is not sent, which keeps the server's current alias; a given
                    ' one is lowercased and checked against the same pattern AddMailbox uses.
                    If Not String.IsNullOrWhiteSpace(MGSettings.Alias) Then
                        Dim mailboxAlias As String = MGSettings.Alias.Trim().ToLowerInvariant()
                        If Not Regex.IsMatch(mailboxAlias, "^[a-z0-9!#$%&'*+/=?^_`{|}~.-]+$") Then Throw New ArgumentException("""" & MGSettings.Alias & """ is not a valid alias.")
                        fields("alias") = mailboxAlias
                    End If
                    ChangeMailbox(org, mailbox, fields)
                    ' Only the display name is copied into the panel's record; the other fields
                    ' live on the server alone.
                    DBCore.Exchange2007.HMC40.UpdateMailbox(Nothing, mailbox.MailboxId, MGSettings.DisplayName.Trim(), Nothing, Nothing, Nothing, Nothing)
                    Return Done(Title, "General settings of " & mailbox.UPN & " updated successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Sets a mailbox's password (its directory user's), which must meet the organisation's password policy.
        ''' </summary>
        Public Shared Function UpdateMailboxPassword(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal Password As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Update mailbox password"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.ResetPassword,
                Function(org, mailbox)
                    ' Uses the same policy check as AddMailbox, so a refused password stops before
                    ' the directory is touched.
                    Dim problem As String = SaaSHosting.ActiveDirectoryUser.PasswordProblem(org.HostedOrgId, 1, Password)
                    If problem.Length > 0 Then Throw New ArgumentException(problem)
                    Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(New DBCore.Exchange2007.Standalone.ADDomain(CStr(org.ADDomainId)))
                    ' The new password is set on the mailbox's directory user, again without
                    ' forcing a change at next sign-in.
                    directory.SaveUser(mailbox.DN, New JObject(New JProperty("mustChangePassword", False)), Password)
                    DBCore.ActiveDirectory.SetADUserState(Nothing, mailbox.ADUserId, Nothing, Nothing, True)
                    Return Done(Title, "Password of " & mailbox.UPN & " updated successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Sets a mailbox's language (one of GetMailboxLanguages) and time zone (one of GetMailboxTimeZones).
        ''' </summary>
        Public Shared Function SetMailboxLanguageAndTimeZone(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                             ByVal Language As String, ByVal TimeZone As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox language and time zone"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.UpdateMailboxGeneralSettings,
                Function(org, mailbox)
                    ' The language must match an entry of GetMailboxLanguages, ignoring case and
                    ' surrounding spaces, and the listed spelling is what gets sent; a Nothing
                    ' input is compared as an empty string.
                    Dim lang As String = Array.Find(GetMailboxLanguages(), Function(l) String.Equals(l, If(Language, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
                    If lang Is Nothing Then Throw New ArgumentException("""" & Language & """ is not a mailbox language.")
                    ' The time zone is matched against GetMailboxTimeZones in the same way.
                    Dim zone As String = Array.Find(GetMailboxTimeZones(), Function(z) String.Equals(z, If(TimeZone, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
                    If zone Is Nothing Then Throw New ArgumentException("""" & TimeZone & """ is not a mailbox time zone.")
                    ' Both values are sent together in one change and are kept only on the server,
                    ' not in the panel's records.
                    ChangeMailbox(org, mailbox, New JObject(New JProperty("language", lang), New JProperty("timeZone", zone)))
                    Return Done(Title, "Language and time zone of " & mailbox.UPN & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' The mailbox database a mailbox is in.
        ''' </summary>
        Public Shared Function GetMailboxDatabase(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String
            ' Reads the live "database" field from the server rather than the panel's DatabaseName
            ' column, which SetMailboxDatabase keeps in step.
            Return RemoteServer.RemoteServerClient.TextOf(ReadMailbox(OrganizationId, CompanyId, MailboxUPN), "database")
        End Function

        ''' <summary>
        ''' Moves a mailbox to another database of the organisation's servers; with SkipCorruptedMessages up to
        ''' NumberOfMessagesToSkip corrupted items may be left behind (the move's bad-item limit).
        ''' </summary>
        Public Shared Function SetMailboxDatabase(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal DatabaseName As String,
                                                  ByVal SkipCorruptedMessages As Boolean, ByVal NumberOfMessagesToSkip As Integer, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox database"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' The target must be one of the organisation's available databases, matched
                    ' ignoring case; the listed spelling is the one sent and stored.
                    Dim database As String = Array.Find(GetAvailableMailboxDatabases(org.OrganizationId, org.CompanyId),
                                                        Function(d) String.Equals(d, If(DatabaseName, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
                    If database Is Nothing Then Throw New ArgumentException("The database " & DatabaseName & " is not a mailbox database of the organization's servers.")
                    ' The count is checked only when skipping is asked for, because otherwise the
                    ' limit sent is 0.
                    If SkipCorruptedMessages AndAlso NumberOfMessagesToSkip < 0 Then Throw New ArgumentException("The number of messages to skip cannot be negative.")
                    ' The bad-item limit is NumberOfMessagesToSkip when skipping and 0 otherwise,
                    ' e.g. True with 5 sends 5 and False with 5 sends 0.
                    Dim answer As JObject = Agent(org).ChangeObject("mailbox", mailbox.DN, New JObject(
                        New JProperty("database", database), New JProperty("lastMoveBadItemLimit", If(SkipCorruptedMessages, NumberOfMessagesToSkip, 0))), Nothing, True)
                    DBCore.Exchange2007.HMC40.UpdateMailbox(Nothing, mailbox.MailboxId, Nothing, Nothing, Nothing, database, Nothing)
                    ' The id of the "job" object in the agent's answer becomes AssociatedKey.
                    Return Done(Title, "Mailbox " & mailbox.UPN & " moved to " & database & ".", RemoteServer.RemoteServerClient.TextOf(CType(answer("job"), JObject), "id"))
                End Function)
        End Function

#End Region

#Region "E-mail addresses"

        ''' <summary>
        ''' The e-mail addresses of a mailbox, the primary one first.
        ''' </summary>
        Public Shared Function GetMailboxEmailAddresses(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As List(Of MailboxEmailAddress)
            ' AddressList turns the server's addresses into MailboxEmailAddress items through the
            ' given factory.
            Return AddressList(ReadMailbox(OrganizationId, CompanyId, MailboxUPN), Function(address, primary) New MailboxEmailAddress With {.EmailAddress = address, .IsPrimary = primary})
        End Function

        ''' <summary>
        ''' Adds an e-mail address to a mailbox (as its primary one when MBEmailAddress.IsPrimary). The address
        ''' must be on an accepted domain of the organisation and used by no recipient.
        ''' </summary>
        Public Shared Function AddMailboxEmailAddress(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                      ByVal MBEmailAddress As MailboxEmailAddress, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Add mailbox e-mail address"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Add,
                Function(org, mailbox)
                    If MBEmailAddress Is Nothing Then Throw New ArgumentException("The e-mail address is missing.")
                    ' The address is checked for an accepted domain and for being unused before
                    ' the mailbox's current addresses are read.
                    Dim address As String = RequireFreeOrganizationAddress(org, MBEmailAddress.EmailAddress, "The e-mail address")
                    ' AddAddress works on the server's current copy of the mailbox and saves
                    ' through SaveMailboxAddresses with NewUPN Nothing, so the UPN is not changed.
                    Return AddAddress(Title, ServerMailbox(org, mailbox), address, MBEmailAddress.IsPrimary, mailbox.UPN, Sub(primary, others) SaveMailboxAddresses(org, mailbox, primary, others, Nothing))
                End Function)
        End Function

        ''' <summary>
        ''' Removes an e-mail address of a mailbox; its primary address and its UPN cannot be removed.
        ''' </summary>
        Public Shared Function RemoveMailboxEmailAddress(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                         ByVal MBEmailAddress As MailboxEmailAddress, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Remove mailbox e-mail address"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Delete,
                Function(org, mailbox)
                    ' A missing MailboxEmailAddress is checked as an empty address, so
                    ' RequireAddress reports it.
                    Dim address As String = RequireAddress(If(MBEmailAddress Is Nothing, String.Empty, MBEmailAddress.EmailAddress), "The e-mail address")
                    ' The UPN message is passed only when the address equals the UPN (ignoring
                    ' case); otherwise Nothing is passed in its place.
                    Return RemoveAddress(Title, ServerMailbox(org, mailbox), address, mailbox.UPN, "The primary address " & address & " cannot be removed: make another address primary first.",
                                         If(String.Equals(address, mailbox.UPN, StringComparison.OrdinalIgnoreCase), "The address " & address & " is the mailbox's user principal name.", Nothing),
                                         "The mailbox " & mailbox.UPN & " has no address " & address & ".", Sub(primary, others) SaveMailboxAddresses(org, mailbox, primary, others, Nothing))
                End Function)
        End Function

        ''' <summary>
        ''' Makes one of a mailbox's addresses its primary address, and with AlsoUPN its user principal name too
        ''' (the user then signs in with it).
        ''' </summary>
        Public Shared Function SetMailboxEmailAddressAsPrimary(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                               ByVal EmailAddress As String, ByVal AlsoUPN As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox e-mail address as primary"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    Dim address As String = RequireAddress(EmailAddress, "The e-mail address")
                    ' The current addresses are read from the server, not the panel, so the swap
                    ' starts from what the server holds.
                    Dim server As JObject = ServerMailbox(org, mailbox)
                    Dim primary As String = RemoteServer.RemoteServerClient.TextOf(server, "primarySmtpAddress")
                    Dim others As List(Of String) = SecondaryAddresses(server)
                    ' When the address is already primary, the secondary list stays as it is and
                    ' only the optional UPN change applies.
                    If Not String.Equals(address, primary, StringComparison.OrdinalIgnoreCase) Then
                        If others.RemoveAll(Function(a) String.Equals(a, address, StringComparison.OrdinalIgnoreCase)) = 0 Then
                            Throw New ArgumentException("The mailbox " & mailbox.UPN & " has no address " & address & ": add it first.")
                        End If
                        ' The old primary address is kept as a secondary; e.g. primary P with
                        ' others [A, B] and address A gives primary A with others [B, P].
                        others.Add(primary)
                    End If
                    ' With AlsoUPN the chosen address also becomes the UPN of the mailbox and of
                    ' its directory user.
                    SaveMailboxAddresses(org, mailbox, address, others, If(AlsoUPN, address, Nothing))
                    Return Done(Title, address & " is now the primary address" & If(AlsoUPN, " and user principal name", "") & " of " & mailbox.DisplayName & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Saves a mailbox's addresses on its server and in the panel's records; a new UPN (NewUPN) is given to
        ''' the mailbox and its directory user.
        ''' </summary>
        Private Shared Sub SaveMailboxAddresses(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal Primary As String, ByVal Others As List(Of String), ByVal NewUPN As String)
            ' The UPN that will be in force (the new one, or else the current one) must remain one
            ' of the mailbox's addresses.
            Dim upn As String = If(NewUPN, Mailbox.UPN)
            ' It is added as a secondary unless it is already listed or is the primary; e.g.
            ' making A both primary and UPN adds nothing.
            If Not Others.Contains(upn, StringComparer.OrdinalIgnoreCase) AndAlso Not String.Equals(upn, Primary, StringComparison.OrdinalIgnoreCase) Then Others.Add(upn)
            Dim fields As New JObject(New JProperty("primarySmtpAddress", Primary), New JProperty("emailAddresses", ProxyAddresses(Primary, Others)))
            If NewUPN IsNot Nothing Then
                fields("userPrincipalName") = NewUPN
                ' The directory user gets the new UPN before the mailbox is changed on the server;
                ' without a new UPN the directory is not touched.
                Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(New DBCore.Exchange2007.Standalone.ADDomain(CStr(Org.ADDomainId)))
                directory.SaveUser(Mailbox.DN, New JObject(New JProperty("upn", NewUPN)), Nothing)
            End If
            ChangeMailbox(Org, Mailbox, fields)
            ' The panel's mailbox row, its recorded addresses and, when it changed, the user's UPN
            ' are updated together in one transaction after the server change.
            DBCore.General.InTransaction(
                Sub(cmd)
                    ' NewUPN is Nothing when the UPN is unchanged.
                    DBCore.Exchange2007.HMC40.UpdateMailbox(cmd, Mailbox.MailboxId, Nothing, NewUPN, Primary, Nothing, Nothing)
                    DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, Org.OrganizationId, "mailbox", Mailbox.MailboxId, Primary, Others)
                    If NewUPN IsNot Nothing Then DBCore.ActiveDirectory.UpdateADUserUPN(cmd, Mailbox.ADUserId, NewUPN)
                End Sub)
        End Sub

#End Region

        ''' <summary>
        ''' The hexadecimal SHA-256 of a secret with the object it protects (the servers keep no PINs).
        ''' </summary>
        Friend Shared Function SecretHash(ByVal Owner As String, ByVal Secret As String) As String
            ' Hashes the lowercased owner, a colon and the secret as UTF-8, e.g. owner "Ann" gives
            ' "ann:" followed by the secret, so the owner's case does not change the result.
            Using sha As SHA256 = SHA256.Create()
                Dim hash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(Owner.ToLowerInvariant() & ":" & Secret))
                ' The 32 hash bytes become 64 lowercase hexadecimal characters once BitConverter's
                ' dashes are removed.
                Return BitConverter.ToString(hash).Replace("-", String.Empty).ToLowerInvariant()
            End Using
        End Function

    End Class

End Namespace
