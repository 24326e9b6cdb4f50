Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports AccountType = RendaVik.TalriRel.DBCore.Constants.ExchangeGroupActionsAccountType

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Mailbox permissions, forwarding, mail flow, advanced settings and group membership.
    ''' Recipients are named by address (a mailbox's primary address or UPN, a group's or contact's address);
    ''' the servers keep their LDAP paths.
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Permissions"

        ''' <summary>
        ''' Who may be given Send-As, Send-on-Behalf or Full-Access on a mailbox: the organisation's other
        ''' mailboxes and, with IncludeSecurityGroups, its mail-enabled security groups (their addresses).
        ''' Title names the list asked for in the error of an unknown mailbox.
        ''' </summary>
        Public Shared Function GetMailboxSendOptionsList(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                         ByVal Title As String, ByVal IncludeSecurityGroups As Boolean) As String()
            ' Every lookup below is scoped to this organisation context, so the mailbox and its
            ' candidates come from the same organisation.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim mailbox As MailboxRecord
            ' Only an ArgumentException from opening the mailbox is rewrapped. Its message gets
            ' the Title prefix and the original is kept as the inner exception, so Title "Send-As"
            ' and "x was not found" become "Send-As: x was not found". Other exceptions pass
            ' through unchanged.
            Try
                mailbox = OpenMailbox(org, MailboxUPN)
            Catch ex As ArgumentException
                Throw New ArgumentException(Title & ": " & ex.Message, ex)
            End Try
            ' The candidates are reduced to their addresses in the order the filter returns them.
            ' These are the same addresses that SetPermission later resolves again.
            Return (From r In PermissionCandidates(org, mailbox, IncludeSecurityGroups) Select r.Address).ToArray()
        End Function

        ''' <summary>
        ''' SetPermission shares this filter with the listing, so an address offered to the user is
        ''' exactly an address the setter will accept.
        ''' </summary>
        Private Shared Function PermissionCandidates(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal IncludeSecurityGroups As Boolean) As List(Of Recipient)
            ' Detail holds the group type as text, so the enum is turned into the text of its
            ' integer value before comparing.
            Dim securityGroup As String = CInt(Utility.Constants.DistributionListType.SecurityGroup).ToString()
            ' Keeps every mailbox except the target itself (its Id against MailboxId), plus
            ' security groups only when asked. Contacts and groups of other types never pass. With
            ' IncludeSecurityGroups False, a security group is dropped and only the other
            ' mailboxes remain.
            Return LoadRecipients(Org).FindAll(Function(r) (r.Kind = "mailbox" AndAlso r.Id <> Mailbox.MailboxId) OrElse
                                                           (IncludeSecurityGroups AndAlso r.Kind = "group" AndAlso r.Detail = securityGroup))
        End Function

        ''' <summary>
        ''' Who holds Send-on-Behalf on a mailbox (addresses).
        ''' </summary>
        Public Shared Function GetMailboxSendOnBehalfSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String()
            ' The field name picks which server property is read; Send-As uses the same reader
            ' with "sendAs".
            Return ReadMailboxRecipients(OrganizationId, CompanyId, MailboxUPN, "sendOnBehalf")
        End Function

        ''' <summary>
        ''' Who holds Send-As on a mailbox (addresses).
        ''' </summary>
        Public Shared Function GetMailboxSendAsSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String()
            Return ReadMailboxRecipients(OrganizationId, CompanyId, MailboxUPN, "sendAs")
        End Function

        ''' <summary>
        ''' The server holds the permission as a list of LDAP paths. TextList reads that field from
        ''' the mailbox's server record, and AddressesOf maps the paths to addresses through the
        ''' organisation's recipients.
        ''' </summary>
        Private Shared Function ReadMailboxRecipients(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal Field As String) As String()
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Return AddressesOf(LoadRecipients(org), TextList(ServerMailbox(org, OpenMailbox(org, MailboxUPN)), Field)).ToArray()
        End Function

        ''' <summary>
        ''' Who holds Full-Access on a mailbox: each holder's address and whether Outlook opens the mailbox for
        ''' it by itself (auto-mapping).
        ''' </summary>
        Public Shared Function GetMailboxFullAccessSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As Dictionary(Of String, Boolean)
            ' Recipients are loaded once and reused for every holder entry below.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim recipients As List(Of Recipient) = LoadRecipients(org)
            ' Keys compare case-insensitively, so two entries that map to the same address in
            ' different case leave one key, holding the auto-mapping of the later entry.
            Dim result As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            ' A missing field, or one that is not an array, yields Nothing here, and the method
            ' then returns an empty dictionary.
            Dim access As JArray = TryCast(ServerMailbox(org, OpenMailbox(org, MailboxUPN)).GetValue("fullAccess", StringComparison.OrdinalIgnoreCase), JArray)
            If access Is Nothing Then Return result
            For Each entry As JObject In access
                ' Each entry names a single LDAP path under "user". It is wrapped in a one-element
                ' array so the same path-to-address mapping used for the other permissions
                ' applies.
                For Each address As String In AddressesOf(recipients, {RemoteServer.RemoteServerClient.TextOf(entry, "user")})
                    ' Flag reads the entry's autoMapping as a Boolean for that holder.
                    result(address) = Flag(entry, "autoMapping")
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Replaces who holds Send-on-Behalf on a mailbox: other mailboxes of the organisation (addresses).
        ''' </summary>
        Public Shared Function SetMailboxSendOnBehalfSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                              ByVal OptionList As String(), ByVal AuditAccount As Object) As ResponseArguments
            ' Send-on-Behalf allows mailboxes only (IncludeSecurityGroups False). Each address is
            ' paired with False because auto-mapping applies only to fullAccess. A Nothing list
            ' becomes empty, which clears every holder.
            Return SetPermission("Set mailbox Send-on-Behalf settings", OrganizationId, CompanyId, MailboxUPN, AuditAccount, "sendOnBehalf", "SendOnBehalf", False,
                                 (From a In If(OptionList, New String() {}) Select New KeyValuePair(Of String, Boolean)(a, False)).ToList())
        End Function

        ''' <summary>
        ''' Replaces who holds Send-As on a mailbox: other mailboxes and mail-enabled security groups of the
        ''' organisation (addresses).
        ''' </summary>
        Public Shared Function SetMailboxSendAsSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                        ByVal OptionList As String(), ByVal AuditAccount As Object) As ResponseArguments
            ' Same as Send-on-Behalf except that mail-enabled security groups are also accepted.
            Return SetPermission("Set mailbox Send-As settings", OrganizationId, CompanyId, MailboxUPN, AuditAccount, "sendAs", "SendAs", True,
                                 (From a In If(OptionList, New String() {}) Select New KeyValuePair(Of String, Boolean)(a, False)).ToList())
        End Function

        ''' <summary>
        ''' Replaces who holds Full-Access on a mailbox: other mailboxes and mail-enabled security groups of the
        ''' organisation (addresses), each with its auto-mapping.
        ''' </summary>
        Public Shared Function SetMailboxFullAccessSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                            ByVal Holders As Dictionary(Of String, Boolean), ByVal AuditAccount As Object) As ResponseArguments
            ' A Nothing dictionary becomes an empty list and so removes every Full-Access holder.
            ' Otherwise the pairs keep their auto-mapping values.
            Return SetPermission("Set mailbox Full-Access settings", OrganizationId, CompanyId, MailboxUPN, AuditAccount, "fullAccess", "FullAccess", True,
                                 If(Holders Is Nothing, New List(Of KeyValuePair(Of String, Boolean)), Holders.ToList()))
        End Function

        ''' <summary>
        ''' Replaces the holders of a permission on a mailbox on its server (the field holds their LDAP paths;
        ''' fullAccess holds {user, autoMapping}) and in the panel's records.
        ''' </summary>
        Private Shared Function SetPermission(ByVal Title As String, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                              ByVal AuditAccount As Object, ByVal Field As String, ByVal Permission As String, ByVal IncludeSecurityGroups As Boolean,
                                              ByVal Holders As List(Of KeyValuePair(Of String, Boolean))) As ResponseArguments
            ' RunOnMailbox supplies the opened organisation and mailbox to the lambda under the
            ' given title, audit account and Update event.
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' Candidates are built once per call, and every listed holder must be one of
                    ' them.
                    Dim candidates As List(Of Recipient) = PermissionCandidates(org, mailbox, IncludeSecurityGroups)
                    ' Two outputs are built side by side: the JSON array written to the server
                    ' field, and the tuples (address, account type, marker) for the panel's
                    ' records.
                    Dim value As New JArray()
                    Dim records As New List(Of Tuple(Of String, AccountType, String))
                    For Each holder As KeyValuePair(Of String, Boolean) In Holders
                        ' Blank or whitespace entries are skipped silently instead of failing the
                        ' whole call.
                        If String.IsNullOrWhiteSpace(holder.Key) Then Continue For
                        ' This lookup runs before any write, so an unknown or ineligible holder
                        ' aborts the call with nothing changed on the server or in the records.
                        Dim r As Recipient = FindRecipient(candidates, holder.Key)
                        If r Is Nothing Then Throw New ArgumentException(holder.Key & " cannot be given " & Permission & " on " & mailbox.UPN & ".")
                        ' A holder whose resolved address is already recorded (case-insensitive)
                        ' is skipped. The first occurrence wins, so "A@x" then "a@x" keeps one
                        ' entry with the first one's auto-mapping.
                        If records.Exists(Function(x) String.Equals(x.Item1, r.Address, StringComparison.OrdinalIgnoreCase)) Then Continue For
                        ' fullAccess stores {user, autoMapping} objects. The other two fields
                        ' store bare LDAP paths, matching how GetMailboxFullAccessSettings and
                        ' ReadMailboxRecipients read them back.
                        If Field = "fullAccess" Then
                            value.Add(New JObject(New JProperty("user", r.DN), New JProperty("autoMapping", holder.Value)))
                        Else
                            value.Add(r.DN)
                        End If
                        ' Groups are recorded as DistributionGroup and every other kind as User.
                        ' The third item is "AutoMapping" only for a Full-Access holder with
                        ' auto-mapping on, and empty otherwise.
                        records.Add(Tuple.Create(r.Address, If(r.Kind = "group", AccountType.DistributionGroup, AccountType.User),
                                                 If(Field = "fullAccess" AndAlso holder.Value, "AutoMapping", String.Empty)))
                    Next
                    ' The whole field is replaced with the new array, so holders not listed are
                    ' removed and an empty array clears the permission.
                    ChangeMailbox(org, mailbox, New JObject(New JProperty(Field, value)))
                    ' The panel's records are written inside a transaction only after the server
                    ' change returned. A server failure therefore leaves the records untouched.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.SetMailboxPermissions(cmd, mailbox.MailboxId, Permission, records))
                    ' The count is the number of distinct holders kept after skips and duplicates.
                    Return Done(Title, Permission & " on " & mailbox.UPN & " set for " & records.Count & " recipient(s).")
                End Function)
        End Function

#End Region

#Region "Forwarding"

        ''' <summary>
        ''' Where a mailbox's mail is forwarded to.
        ''' </summary>
        Public Shared Function GetMailboxForwarding(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As Forwarding
            ' The mailbox's server record is read after checking that the mailbox belongs to the
            ' organisation.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim mailbox As JObject = ServerMailbox(org, OpenMailbox(org, MailboxUPN))
            ' The forwarding target is stored as an LDAP path and mapped back to an address
            ' through the organisation's recipients.
            Dim target As String = AddressOfDN(LoadRecipients(org), RemoteServer.RemoteServerClient.TextOf(mailbox, "forwardingAddress"))
            ' Forwarding counts as on only when an address came back. DeliverToMailboxAndForward
            ' is reported False without a target, even if the server flag is set.
            Return New Forwarding With {
                .ForwardingEnabled = target.Length > 0, .ForwardTo = target,
                .DeliverToMailboxAndForward = target.Length > 0 AndAlso Flag(mailbox, "deliverToMailboxAndForward")}
        End Function

        ''' <summary>
        ''' Forwards a mailbox's mail to another recipient of the organisation (MBForwarding.ForwardTo), also
        ''' delivering it to the mailbox with DeliverToMailboxAndForward; ForwardingEnabled False stops it.
        ''' </summary>
        Public Shared Function SetMailboxForwarding(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                    ByVal MBForwarding As Forwarding, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox forwarding"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' A Nothing argument is treated the same as ForwardingEnabled False:
                    ' forwarding is switched off.
                    If MBForwarding Is Nothing OrElse Not MBForwarding.ForwardingEnabled Then
                        ' The path is written as a JSON null, which clears it, and the
                        ' deliver-and-forward flag is reset. GetMailboxForwarding then reports
                        ' forwarding off.
                        ChangeMailbox(org, mailbox, New JObject(New JProperty("forwardingAddress", JValue.CreateNull()), New JProperty("deliverToMailboxAndForward", False)))
                        ' The panel record is cleared to match, with an empty address and both
                        ' flags False.
                        DBCore.Exchange2007.HMC40.UpdateMailboxForwarding(Nothing, mailbox.MailboxId, False, String.Empty, False)
                        Return Done(Title, "Forwarding of " & mailbox.UPN & " stopped.")
                    End If
                    ' The target may be any recipient of the organisation (mailbox, group or
                    ' contact). RequireRecipient resolves the address before anything is written.
                    Dim target As Recipient = RequireRecipient(LoadRecipients(org), MBForwarding.ForwardTo)
                    ' Only a mailbox target can equal the mailbox itself, so the self-check
                    ' compares Ids only for that kind.
                    If target.Kind = "mailbox" AndAlso target.Id = mailbox.MailboxId Then Throw New ArgumentException("A mailbox cannot forward to itself.")
                    ' The server keeps the target's LDAP path, not its address.
                    ChangeMailbox(org, mailbox, New JObject(New JProperty("forwardingAddress", target.DN), New JProperty("deliverToMailboxAndForward", MBForwarding.DeliverToMailboxAndForward)))
                    ' The record keeps the address, written after the server change.
                    DBCore.Exchange2007.HMC40.UpdateMailboxForwarding(Nothing, mailbox.MailboxId, True, target.Address, MBForwarding.DeliverToMailboxAndForward)
                    Return Done(Title, "Mail of " & mailbox.UPN & " is forwarded to " & target.Address & ".")
                End Function)
        End Function

#End Region

#Region "Mail flow and advanced settings"

        ''' <summary>
        ''' The recipients a mailbox's delivery restrictions may name: the organisation's other mailboxes and
        ''' its groups, with IncludeContacts its contacts, with IncludePublicFolders its mail-enabled public
        ''' folders; by name.
        ''' </summary>
        Public Shared Function GetMailflowAddressListing(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                         ByVal IncludeContacts As Boolean, ByVal IncludePublicFolders As Boolean) As List(Of MailflowAddress)
            ' The mailbox is opened only to know which recipient to leave out of the listing.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim mailbox As MailboxRecord = OpenMailbox(org, MailboxUPN)
            Dim result As New List(Of MailflowAddress)
            For Each r As Recipient In LoadRecipients(org)
                ' The mailbox itself is always left out, and contacts are left out unless
                ' IncludeContacts. Groups of every type stay in.
                If (r.Kind = "mailbox" AndAlso r.Id = mailbox.MailboxId) OrElse (r.Kind = "contact" AndAlso Not IncludeContacts) Then Continue For
                ' RecipientType carries the recipient's kind text as it stands ("mailbox",
                ' "group", "contact").
                result.Add(New MailflowAddress With {.DisplayName = r.Name, .EmailAddress = r.Address, .RecipientType = r.Kind})
            Next
            If IncludePublicFolders Then
                ' Public folders are not among the loaded recipients, so the server agent is asked
                ' directly for this organisation's mail-enabled folders.
                For Each folder As JObject In Agent(org).ListObjects("publicfolder", New JObject(New JProperty("organization", org.OrganizationName), New JProperty("mailEnabled", True)))
                    result.Add(New MailflowAddress With {.DisplayName = RemoteServer.RemoteServerClient.TextOf(folder, "name"),
                                                        .EmailAddress = RemoteServer.RemoteServerClient.TextOf(folder, "primarySmtpAddress"), .RecipientType = "publicfolder"})
                Next
            End If
            ' The merged list is sorted by display name without regard to case. For example,
            ' "beta", "Alpha" and "ALPHA2" come out as Alpha, ALPHA2, beta.
            Return result.OrderBy(Function(a) a.DisplayName, StringComparer.OrdinalIgnoreCase).ToList()
        End Function

        ''' <summary>
        ''' The delivery restrictions of a mailbox.
        ''' </summary>
        Public Shared Function GetMailboxMailFlowSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As MailflowSettings
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The recipients are loaded once and shared by both the accept and reject lists.
            Dim recipients As List(Of Recipient) = LoadRecipients(org)
            Dim mailbox As JObject = ServerMailbox(org, OpenMailbox(org, MailboxUPN))
            ' Both lists are held on the server as LDAP paths and returned as addresses. The size
            ' limits are read as numbers in KB, matching the property names, and the recipient
            ' limit is read as a count.
            Return New MailflowSettings With {
                .AcceptMessagesOnlyFrom = AddressesOf(recipients, TextList(mailbox, "acceptMessagesOnlyFrom")).ToArray(),
                .RejectMessagesFrom = AddressesOf(recipients, TextList(mailbox, "rejectMessagesFrom")).ToArray(),
                .RequireSenderAuthentication = Flag(mailbox, "requireSenderAuthenticationEnabled"),
                .MaxSendSizeKB = Number(mailbox, "maxSendSize"), .MaxReceiveSizeKB = Number(mailbox, "maxReceiveSize"),
                .RecipientLimits = Number(mailbox, "recipientLimits")}
        End Function

        ''' <summary>
        ''' Sets the delivery restrictions of a mailbox: the accept and reject lists name recipients of the
        ''' organisation; the limits are 0 (none) or more.
        ''' </summary>
        Public Shared Function SetMailboxMailFlowSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                          ByVal MFSettings As MailflowSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox mail flow settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' Validation happens inside the lambda before ChangeMailbox, so bad input
                    ' changes nothing.
                    If MFSettings Is Nothing Then Throw New ArgumentException("The mail flow settings are missing.")
                    ' Zero is allowed and means no limit; only negative values are refused.
                    If MFSettings.MaxSendSizeKB < 0 OrElse MFSettings.MaxReceiveSizeKB < 0 OrElse MFSettings.RecipientLimits < 0 Then Throw New ArgumentException("The limits cannot be negative.")
                    ' DNsOf maps the given addresses to LDAP paths against this list. The accept
                    ' and reject lists are replaced whole, not merged.
                    Dim recipients As List(Of Recipient) = LoadRecipients(org)
                    ChangeMailbox(org, mailbox, New JObject(
                        New JProperty("acceptMessagesOnlyFrom", DNsOf(recipients, MFSettings.AcceptMessagesOnlyFrom)),
                        New JProperty("rejectMessagesFrom", DNsOf(recipients, MFSettings.RejectMessagesFrom)),
                        New JProperty("requireSenderAuthenticationEnabled", MFSettings.RequireSenderAuthentication),
                        New JProperty("maxSendSize", MFSettings.MaxSendSizeKB), New JProperty("maxReceiveSize", MFSettings.MaxReceiveSizeKB),
                        New JProperty("recipientLimits", MFSettings.RecipientLimits)))
                    Return Done(Title, "Mail flow settings of " & mailbox.UPN & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' The storage quotas, deleted-item retention and client protocols of a mailbox.
        ''' </summary>
        Public Shared Function GetMailboxAdvancedSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As MailboxAdvancedSettings
            ' ReadMailbox returns the mailbox's server record directly, since no recipient mapping
            ' is needed here.
            Dim mailbox As JObject = ReadMailbox(OrganizationId, CompanyId, MailboxUPN)
            ' Retention defaults to 14 days when absent. OWA, ActiveSync and MAPI are stored as
            ' 1/0 numbers that default to 1 (enabled), and any value other than 1 reads as
            ' disabled. POP and IMAP are stored as Booleans.
            Return New MailboxAdvancedSettings With {
                .IssueWarningQuotaMB = Number(mailbox, "issueWarningQuota"), .ProhibitSendQuotaMB = Number(mailbox, "prohibitSendQuota"),
                .ProhibitSendReceiveQuotaMB = Number(mailbox, "prohibitSendReceiveQuota"), .RetainDeletedItemsForDays = Number(mailbox, "retainDeletedItemsFor", 14),
                .OWAEnabled = Number(mailbox, "owaEnabled", 1) = 1, .ActiveSyncEnabled = Number(mailbox, "activeSyncEnabled", 1) = 1,
                .MAPIEnabled = Number(mailbox, "mapiEnabled", 1) = 1, .POPEnabled = Flag(mailbox, "popEnabled"), .IMAPEnabled = Flag(mailbox, "imapEnabled")}
        End Function

        ''' <summary>
        ''' Sets the storage quotas (0: the database's; each set quota no larger than the next one), the
        ''' deleted-item retention (0 to 30 days) and the client protocols of a mailbox.
        ''' </summary>
        Public Shared Function SetMailboxAdvancedSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                          ByVal ASettings As MailboxAdvancedSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox advanced settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' A Nothing settings object is refused before any change is made.
                    If ASettings Is Nothing Then Throw New ArgumentException("The advanced settings are missing.")
                    ' The quotas are listed in the order warning, prohibit-send,
                    ' prohibit-send-and-receive; the ordering check relies on that order.
                    Dim quotas As Integer() = {ASettings.IssueWarningQuotaMB, ASettings.ProhibitSendQuotaMB, ASettings.ProhibitSendReceiveQuotaMB}
                    If quotas.Any(Function(q) q < 0) Then Throw New ArgumentException("The quotas cannot be negative.")
                    ' Zero quotas mean the database's own value, so they are dropped before
                    ' comparing. Only the quotas actually set must not decrease.
                    Dim setQuotas As Integer() = quotas.Where(Function(q) q > 0).ToArray()
                    ' Each remaining quota must be at least the one before it. For 100, 0, 80 the
                    ' set quotas are {100, 80} and 80 < 100 throws. For 100, 0, 0 only {100}
                    ' remains, and it passes.
                    For i As Integer = 1 To setQuotas.Length - 1
                        If setQuotas(i) < setQuotas(i - 1) Then Throw New ArgumentException("The warning quota cannot exceed the prohibit-send quota, nor that the prohibit-send-and-receive quota.")
                    Next
                    ' The bounds are inclusive: 0 and 30 are both accepted.
                    If ASettings.RetainDeletedItemsForDays < 0 OrElse ASettings.RetainDeletedItemsForDays > 30 Then Throw New ArgumentException("Deleted items are kept for 0 to 30 days.")
                    ' The protocols are written back in the same mixed form they are read in: 1/0
                    ' numbers for OWA, ActiveSync and MAPI, and Booleans for POP and IMAP.
                    ChangeMailbox(org, mailbox, New JObject(
                        New JProperty("issueWarningQuota", ASettings.IssueWarningQuotaMB), New JProperty("prohibitSendQuota", ASettings.ProhibitSendQuotaMB),
                        New JProperty("prohibitSendReceiveQuota", ASettings.ProhibitSendReceiveQuotaMB), New JProperty("retainDeletedItemsFor", ASettings.RetainDeletedItemsForDays),
                        New JProperty("owaEnabled", If(ASettings.OWAEnabled, 1, 0)), New JProperty("activeSyncEnabled", If(ASettings.ActiveSyncEnabled, 1, 0)),
                        New JProperty("mapiEnabled", If(ASettings.MAPIEnabled, 1, 0)), New JProperty("popEnabled", ASettings.POPEnabled),
                        New JProperty("imapEnabled", ASettings.IMAPEnabled)))
                    Return Done(Title, "Advanced settings of " & mailbox.UPN & " set successfully.")
                End Function)
        End Function

#End Region

#Region "Group membership"

        ''' <summary>
        ''' The groups of the organisation a mailbox may join and is not in yet (room lists for a room mailbox,
        ''' the other groups for other mailboxes), by address.
        ''' </summary>
        Public Shared Function GetAvailableGroupsForMailboxMembership(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String()
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim mailbox As MailboxRecord = OpenMailbox(org, MailboxUPN)
            ' Current membership comes from the servers' member lists, not from the panel's
            ' records.
            Dim current As List(Of Recipient) = MemberOf(org, mailbox.DN)
            ' The mailbox's type decides which groups are offered. Groups it is already in
            ' (matched by Id) are removed from the offer.
            Return (From g In GroupsAMemberMayJoin(org, "mailbox", mailbox.MailboxType)
                    Where Not current.Exists(Function(c) c.Id = g.Id) Select g.Address).ToArray()
        End Function

        ''' <summary>
        ''' The groups of the organisation a mailbox is a member of, by address.
        ''' </summary>
        Public Shared Function GetMailboxGroupMembership(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String()
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Return (From g In MemberOf(org, OpenMailbox(org, MailboxUPN).DN) Select g.Address).ToArray()
        End Function

        ''' <summary>
        ''' Makes a mailbox a member of exactly the groups listed (addresses): it joins the new ones and leaves
        ''' the others.
        ''' </summary>
        Public Shared Function SetMailboxGroupMembership(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                         ByVal GroupEmails As String(), ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox group membership"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Groups,
                Function(org, mailbox)
                    ' The allowed groups depend on whether this is a room mailbox. Any listed
                    ' group outside them aborts the call before any join or leave.
                    Dim allowed As List(Of Recipient) = GroupsAMemberMayJoin(org, "mailbox", mailbox.MailboxType)
                    Dim wanted As New List(Of Recipient)
                    ' A Nothing list is treated as empty, which makes the mailbox leave every
                    ' group it is in.
                    For Each address As String In If(GroupEmails, New String() {})
                        If String.IsNullOrWhiteSpace(address) Then Continue For
                        Dim group As Recipient = FindRecipient(allowed, address)
                        If group Is Nothing Then Throw New ArgumentException(mailbox.UPN & " cannot be a member of " & address & ".")
                        ' A group already collected is not collected again, so the joins below act
                        ' once per group.
                        If Not wanted.Contains(group) Then wanted.Add(group)
                    Next
                    ' The mailbox is resolved as a recipient because the join and leave helpers
                    ' need its kind, Id, LDAP path and address.
                    Dim member As Recipient = RequireRecipient(LoadRecipients(org), mailbox.UPN)
                    Dim current As List(Of Recipient) = MemberOf(org, mailbox.DN)
                    ' Joins are written first, one group at a time, each to the server and then to
                    ' the records.
                    For Each group As Recipient In wanted
                        If Not current.Exists(Function(c) c.Id = group.Id) Then AddGroupMemberNow(org, group, member)
                    Next
                    ' Every current group not wanted is left, including groups outside the allowed
                    ' set. A room mailbox found in an ordinary group is therefore removed from it.
                    For Each group As Recipient In current
                        If Not wanted.Exists(Function(w) w.Id = group.Id) Then RemoveGroupMemberNow(org, group, member)
                    Next
                    ' The count is the number of groups wanted, not the number of changes made.
                    Return Done(Title, mailbox.UPN & " is a member of " & wanted.Count & " group(s).")
                End Function)
        End Function

        ''' <summary>
        ''' The groups of the organisation whose members (on the server) include the LDAP path.
        ''' </summary>
        Friend Shared Function MemberOf(ByVal Org As OrganizationContext, ByVal DN As String) As List(Of Recipient)
            ' Only recipients of kind "group" can match; the servers' groups are then matched to
            ' these.
            Dim groups As List(Of Recipient) = LoadRecipients(Org).FindAll(Function(r) r.Kind = "group")
            Dim result As New List(Of Recipient)
            ' One listing call returns every group of the organisation, and each group's member
            ' list is scanned for the path.
            For Each server As JObject In Agent(Org).ListObjects("distributiongroup", New JObject(New JProperty("organization", Org.OrganizationName)))
                ' Paths are compared without regard to case, matching how members are added and
                ' removed below.
                If TextList(server, "members").Exists(Function(m) String.Equals(m, DN, StringComparison.OrdinalIgnoreCase)) Then
                    Dim id As String = RemoteServer.RemoteServerClient.TextOf(server, "id")
                    ' A server group is matched to a recipient through its "id", compared with the
                    ' recipient's LDAP path. Server groups without a matching recipient are left
                    ' out.
                    Dim group As Recipient = groups.Find(Function(g) String.Equals(g.DN, id, StringComparison.OrdinalIgnoreCase))
                    If group IsNot Nothing Then result.Add(group)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' The groups a recipient (kind, and a mailbox's type) may join: room lists take room mailboxes only,
        ''' the other groups take every recipient but room mailboxes.
        ''' </summary>
        Friend Shared Function GroupsAMemberMayJoin(ByVal Org As OrganizationContext, ByVal Kind As String, ByVal MailboxType As String) As List(Of Recipient)
            ' Detail holds the group type as text, so the room-list type is compared as the text
            ' of its integer value.
            Dim room As String = CInt(Utility.Constants.DistributionListType.Room).ToString()
            ' Only a mailbox whose type is "Room Mailbox" (any case) counts as a room. Contacts
            ' and groups are never rooms.
            Dim isRoom As Boolean = Kind = "mailbox" AndAlso String.Equals(MailboxType, "Room Mailbox", StringComparison.OrdinalIgnoreCase)
            ' A group qualifies when "is a room list" equals "is a room". A room mailbox gets only
            ' room lists; any other recipient gets every group except room lists.
            Return LoadRecipients(Org).FindAll(Function(r) r.Kind = "group" AndAlso (r.Detail = room) = isRoom)
        End Function

        ''' <summary>
        ''' Adds a recipient to a group's members on the server and in the panel's records (nothing when it is
        ''' one already).
        ''' </summary>
        Friend Shared Sub AddGroupMemberNow(ByVal Org As OrganizationContext, ByVal Group As Recipient, ByVal Member As Recipient)
            ' Only a group can be its own member, so the Id check applies only when the member is
            ' a group.
            If Member.Kind = "group" AndAlso Member.Id = Group.Id Then Throw New ArgumentException("A group cannot be a member of itself.")
            ' The class name is needed because VB ignores case, so the local "agent" would
            ' otherwise hide the shared Agent function.
            Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(Org)
            ' The group's full member list is read and, when changed, written back whole. The
            ' server field is replaced rather than appended to.
            Dim members As List(Of String) = TextList(agent.FindObject("distributiongroup", Group.DN), "members")
            ' The case-insensitive check avoids writing to the server when the path is already a
            ' member.
            If Not members.Exists(Function(m) String.Equals(m, Member.DN, StringComparison.OrdinalIgnoreCase)) Then
                members.Add(Member.DN)
                agent.ChangeObject("distributiongroup", Group.DN, New JObject(New JProperty("members", New JArray(members.ToArray()))))
            End If
            ' The record call runs whether or not the server list changed, passing the member's
            ' type name, Id and address.
            DBCore.Exchange2007.HMC40.AddDistributionListMember(Nothing, Group.Id, MemberTypeName(Member), Member.Id, Member.Address)
        End Sub

        ''' <summary>
        ''' Removes a recipient from a group's members on the server and in the panel's records.
        ''' </summary>
        Friend Shared Sub RemoveGroupMemberNow(ByVal Org As OrganizationContext, ByVal Group As Recipient, ByVal Member As Recipient)
            Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(Org)
            Dim members As List(Of String) = TextList(agent.FindObject("distributiongroup", Group.DN), "members")
            ' RemoveAll removes every case variant of the path. The list is written back only when
            ' at least one entry went.
            If members.RemoveAll(Function(m) String.Equals(m, Member.DN, StringComparison.OrdinalIgnoreCase)) > 0 Then
                agent.ChangeObject("distributiongroup", Group.DN, New JObject(New JProperty("members", New JArray(members.ToArray()))))
            End If
            ' The record removal runs even when the server list held no such member.
            DBCore.Exchange2007.HMC40.RemoveDistributionListMember(Nothing, Group.Id, MemberTypeName(Member), Member.Id)
        End Sub

        ''' <summary>
        ''' The member type the group-member records and jobs use: mailbox, distlist, contact or mailuser.
        ''' </summary>
        Friend Shared Function MemberTypeName(ByVal Member As Recipient) As String
            ' These names are the member types the group-member records expect. The recipient's
            ' own kind is used only where it already matches.
            Select Case Member.Kind
                ' Groups are recorded as "distlist", not by their kind "group".
                Case "group" : Return "distlist"
                ' For a contact, Detail holds the record type to use, which the summary names as
                ' contact or mailuser.
                Case "contact" : Return Member.Detail
                ' Remaining kinds, such as "mailbox", pass through unchanged.
                Case Else : Return Member.Kind
            End Select
        End Function

#End Region

    End Class

End Namespace
