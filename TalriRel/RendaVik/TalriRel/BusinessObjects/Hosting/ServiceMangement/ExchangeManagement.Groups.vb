Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports ListType = RendaVik.TalriRel.Utility.Constants.DistributionListType

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Distribution groups, named by their primary address. On the servers a group is a
    ''' "distributiongroup" object at its LDAP path, whose "members" are its members' LDAP paths.
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Group access"

        ''' <summary>
        ''' The organisation's group of an address (any of its addresses); throws ArgumentException otherwise.
        ''' </summary>
        Private Shared Function OpenGroup(ByVal Org As OrganizationContext, ByVal GroupEmail As String) As Recipient
            ' Only recipients of Kind "group" are searched, so a mailbox or contact address never
            ' resolves to a group.
            Dim group As Recipient = FindRecipient(LoadRecipients(Org).FindAll(Function(r) r.Kind = "group"), GroupEmail)
            If group Is Nothing Then Throw New ArgumentException("The organization " & Org.OrganizationName & " has no group " & GroupEmail & ".")
            Return group
        End Function

        ''' <summary>
        ''' Sends a "get" for the distributiongroup at the group's DN and unwraps the "object"
        ''' member. Members, Send-As and settings come from this live read, not from the recipient
        ''' list.
        ''' </summary>
        Private Shared Function ServerGroup(ByVal Org As OrganizationContext, ByVal Group As Recipient) As JObject
            Return CType(Agent(Org).Send("get", New JObject(New JProperty("kind", "distributiongroup"), New JProperty("id", Group.DN)))("object"), JObject)
        End Function

        Private Shared Function RunOnGroup(ByVal Title As String, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal AuditAccount As Object,
                                           ByVal Item As EventItem, ByVal Work As Func(Of OrganizationContext, Recipient, ResponseArguments)) As ResponseArguments
            ' The group is resolved inside the lambda given to Run, so the lookup happens under
            ' the same title, audit account and event item as the work.
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, Item, Function(org) Work(org, OpenGroup(org, GroupEmail)))
        End Function

        ''' <summary>
        ''' The recipients a group of a type may hold: room mailboxes for a room list; otherwise every other
        ''' mailbox, contact and mail user, and the groups that are not room lists.
        ''' </summary>
        Friend Shared Function GroupMemberCandidates(ByVal Org As OrganizationContext, ByVal GroupType As ListType) As List(Of Recipient)
            ' A group recipient's Detail holds its type number as text (AddGroupMember parses it
            ' with CInt). So a room list is spotted by comparing Detail with Room's number as a
            ' string.
            Dim room As String = CInt(ListType.Room).ToString()
            Dim isRoomList As Boolean = GroupType = ListType.Room
            Return LoadRecipients(Org).FindAll(Function(r)
                                                   ' A room mailbox is a mailbox whose Detail is "Room
                                                   ' Mailbox", ignoring case.
                                                   Dim isRoomMailbox As Boolean = r.Kind = "mailbox" AndAlso String.Equals(r.Detail, "Room Mailbox", StringComparison.OrdinalIgnoreCase)
                                                   ' A room list admits room mailboxes and nothing
                                                   ' else.
                                                   If isRoomList Then Return isRoomMailbox
                                                   ' Any other type admits every recipient except room
                                                   ' mailboxes and groups that are themselves room
                                                   ' lists.
                                                   Return Not isRoomMailbox AndAlso Not (r.Kind = "group" AndAlso r.Detail = room)
                                               End Function)
        End Function

#End Region

#Region "Groups"

        ''' <summary>
        ''' The groups of an organisation with their members (addresses), by name; Name and EmailAddress match
        ''' part of the name and of the address (blank: all).
        ''' </summary>
        Public Shared Function GetGroupListing(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal Name As String, ByVal EmailAddress As String) As List(Of DistributionList)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim recipients As List(Of Recipient) = LoadRecipients(org)
            ' All of the organisation's server groups are fetched in one list call and matched to
            ' rows below, rather than one get per group.
            Dim servers As List(Of JObject) = Agent(org).ListObjects("distributiongroup", New JObject(New JProperty("organization", org.OrganizationName)))
            Dim result As New List(Of DistributionList)
            ' The database rows decide which groups are listed and supply name, address, type and
            ' sender authentication. The Name and EmailAddress filters are applied in that query.
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetDistributionLists(org.OrganizationId, Name, EmailAddress).Rows
                Dim path As String = row("LDAPGroup").ToString()
                ' Each row is joined to its server object by the LDAP path stored in LDAPGroup,
                ' ignoring case. The manager and members come from that object.
                Dim server As JObject = servers.Find(Function(s) String.Equals(RemoteServer.RemoteServerClient.TextOf(s, "id"), path, StringComparison.OrdinalIgnoreCase))
                result.Add(New DistributionList With {
                    .DisplayName = row("DistListName").ToString(), .EmailAddress = row("EmailAddress").ToString(),
                    .DistributionListType = CType(CInt(row("DistributionListType")), ListType),
                    .ManagedBy = AddressOfDN(recipients, RemoteServer.RemoteServerClient.TextOf(server, "managedBy")),
                    .RequireSenderAuthentication = CBool(row("RequireSenderAuthentication")),
                    .Members = AddressesOf(recipients, TextList(server, "members")).ToArray()})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Creates a group in an organisation: its name, primary address (on an accepted domain, free), type,
        ''' manager (a mailbox) and first members (which its type admits). AssociatedKey is the new DistListId.
        ''' </summary>
        Public Shared Function CreateGroup(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal DL As DistributionList, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Create group"
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, EventItem.DistributionList,
                Function(org)
                    If DL Is Nothing OrElse String.IsNullOrWhiteSpace(DL.DisplayName) Then Throw New ArgumentException("The group name is missing.")
                    ' Enum.IsDefined refuses integers cast into ListType that name no member.
                    If Not [Enum].IsDefined(GetType(ListType), DL.DistributionListType) Then Throw New ArgumentException("Unknown group type " & CInt(DL.DistributionListType) & ".")
                    ' The address is checked before the manager and members, so a taken address
                    ' fails first.
                    Dim address As String = RequireFreeOrganizationAddress(org, DL.EmailAddress, "The group address")
                    Dim recipients As List(Of Recipient) = LoadRecipients(org)
                    Dim manager As Recipient = Nothing
                    ' The manager is optional. When it is blank, an empty string is stored as
                    ' managedBy on the server and in the database.
                    If Not String.IsNullOrWhiteSpace(DL.ManagedBy) Then
                        manager = FindRecipient(recipients.FindAll(Function(r) r.Kind = "mailbox"), DL.ManagedBy)
                        If manager Is Nothing Then Throw New ArgumentException("The manager " & DL.ManagedBy & " is not a mailbox of the organization.")
                    End If
                    ' Members are checked against the candidates for the requested type. For a
                    ' room list, only room mailboxes are found.
                    Dim candidates As List(Of Recipient) = GroupMemberCandidates(org, DL.DistributionListType)
                    Dim members As New List(Of Recipient)
                    ' A null member array counts as empty, and blank entries are skipped rather
                    ' than refused.
                    For Each memberAddress As String In If(DL.Members, New String() {})
                        If String.IsNullOrWhiteSpace(memberAddress) Then Continue For
                        Dim member As Recipient = FindRecipient(candidates, memberAddress)
                        If member Is Nothing Then Throw New ArgumentException(memberAddress & " cannot be a member of a group of type " & DL.DistributionListType.ToString() & ".")
                        ' members.Contains keeps each found recipient once in the list written
                        ' below.
                        If Not members.Contains(member) Then members.Add(member)
                    Next
                    ' The display name goes through EscapeRDN before it becomes the CN under the
                    ' organisation's OU.
                    Dim path As String = ChildLDAPURL(org.OULDAPURL, "CN=" & EscapeRDN(DL.DisplayName))
                    ' The server object is created first. Its DN list of members and its path are
                    ' what the database rows below record.
                    Agent(org).CreateObject("distributiongroup", path, New JObject(
                        New JProperty("organization", org.OrganizationName), New JProperty("displayName", DL.DisplayName.Trim()),
                        New JProperty("primarySmtpAddress", address), New JProperty("emailAddresses", ProxyAddresses(address, {})),
                        New JProperty("groupType", DL.DistributionListType.ToString()), New JProperty("managedBy", If(manager Is Nothing, String.Empty, manager.DN)),
                        New JProperty("requireSenderAuthenticationEnabled", DL.RequireSenderAuthentication),
                        New JProperty("members", New JArray((From m In members Select m.DN).ToArray()))))
                    Dim groupId As Integer
                    ' The list row, its address and its member rows are written inside one
                    ' InTransaction call.
                    DBCore.General.InTransaction(
                        Sub(cmd)
                            ' The new DistListId is taken from the insert and captured by the
                            ' lambda for the address and member rows and for the response.
                            groupId = DBCore.Exchange2007.HMC40.InsertDistributionList(cmd, org.OrganizationId, DL.DisplayName.Trim(), address, CInt(DL.DistributionListType), path,
                                                                                       If(manager Is Nothing, String.Empty, manager.UPN), DL.RequireSenderAuthentication)
                            ' The group's primary address is registered with no other addresses.
                            DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, org.OrganizationId, "group", groupId, address, New String() {})
                            For Each member As Recipient In members
                                ' Each member row records its type name, id and address.
                                DBCore.Exchange2007.HMC40.AddDistributionListMember(cmd, groupId, MemberTypeName(member), member.Id, member.Address)
                            Next
                        End Sub)
                    ' The new DistListId is returned as the response's third argument.
                    Return Done(Title, "Group " & address & " created successfully.", CStr(groupId))
                End Function)
        End Function

        ''' <summary>
        ''' Removes a group: it leaves the groups it is a member of and the permissions and restrictions that
        ''' name it (RemoveRecipientReferences), then goes.
        ''' </summary>
        Public Shared Function RemoveGroup(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal EmailAddress As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Remove group"
            Return RunOnGroup(Title, OrganizationId, CompanyId, EmailAddress, AuditAccount, EventItem.Delete,
                Function(org, group)
                    ' The local variable is named agent, so the shared Agent function has to be
                    ' called through the class name here.
                    Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(org)
                    ' References to the group elsewhere are removed before the group object
                    ' itself.
                    RemoveRecipientReferences(org, agent, group.DN)
                    agent.RemoveObject("distributiongroup", group.DN)
                    ' The database row goes last, after the server object is removed.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.DeleteDistributionList(cmd, group.Id))
                    Return Done(Title, "Group " & group.Address & " removed successfully.")
                End Function)
        End Function

#End Region

#Region "Members"

        ''' <summary>
        ''' The members of a group (addresses).
        ''' </summary>
        Public Shared Function GetGroupMembers(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal EmailAddress As String) As List(Of String)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The server's members are LDAP paths; AddressesOf maps them back to addresses through
            ' the recipient list.
            Return AddressesOf(LoadRecipients(org), TextList(ServerGroup(org, OpenGroup(org, EmailAddress)), "members"))
        End Function

        ''' <summary>
        ''' Who may be a member of a group of a type (addresses), by name.
        ''' </summary>
        Public Shared Function GetAvailableGroupMembers(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal DistListType As ListType) As List(Of String)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' Candidates are sorted by name, but their addresses are what is returned.
            Return (From r In GroupMemberCandidates(org, DistListType) Order By r.Name Select r.Address).ToList()
        End Function

        ''' <summary>
        ''' Makes a recipient of the organisation (which the group's type admits) a member of a group.
        ''' </summary>
        Public Shared Function AddGroupMember(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal MemberEmail As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Add group member"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataAddition,
                Function(org, group)
                    ' The group's Detail is parsed into its ListType to pick candidates, so a room
                    ' list accepts only room mailboxes here as well.
                    Dim member As Recipient = FindRecipient(GroupMemberCandidates(org, CType(CInt(group.Detail), ListType)), MemberEmail)
                    If member Is Nothing Then Throw New ArgumentException(MemberEmail & " cannot be a member of " & group.Address & ".")
                    AddGroupMemberNow(org, group, member)
                    Return Done(Title, member.Address & " is a member of " & group.Address & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Takes a member out of a group.
        ''' </summary>
        Public Shared Function RemoveGroupMember(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal MemberEmail As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Remove group member"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataDelete,
                Function(org, group)
                    ' The member is looked up among all recipients, not the candidates. A member
                    ' the type no longer admits can therefore still be removed.
                    Dim member As Recipient = RequireRecipient(LoadRecipients(org), MemberEmail)
                    ' Membership is checked on the live server group, by DN and ignoring case.
                    If Not TextList(ServerGroup(org, group), "members").Exists(Function(m) String.Equals(m, member.DN, StringComparison.OrdinalIgnoreCase)) Then
                        Throw New ArgumentException(MemberEmail & " is not a member of " & group.Address & ".")
                    End If
                    RemoveGroupMemberNow(org, group, member)
                    Return Done(Title, member.Address & " removed from " & group.Address & ".")
                End Function)
        End Function

#End Region

#Region "Addresses"

        ''' <summary>
        ''' The e-mail addresses of a group, the primary one first.
        ''' </summary>
        Public Shared Function GetGroupEmails(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String) As List(Of GroupEmailAddress)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The lambda turns each address and its primary flag into a GroupEmailAddress.
            Return AddressList(ServerGroup(org, OpenGroup(org, GroupEmail)), Function(address, primary) New GroupEmailAddress With {.EmailAddress = address, .IsPrimary = primary})
        End Function

        ''' <summary>
        ''' Adds an address to a group (its primary one with ObjEmail.IsPrimary): on an accepted domain of the
        ''' organisation and used by no recipient.
        ''' </summary>
        Public Shared Function AddGroupEmail(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal ObjEmail As GroupEmailAddress, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Add group e-mail address"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataModification,
                Function(org, group)
                    If ObjEmail Is Nothing Then Throw New ArgumentException("The e-mail address is missing.")
                    ' The new address must be free in the organisation and on an accepted domain
                    ' before it is added.
                    Dim address As String = RequireFreeOrganizationAddress(org, ObjEmail.EmailAddress, "The e-mail address")
                    ' The SaveGroupAddresses callback receives the resulting primary address and
                    ' the other addresses, and writes them to the server and the database.
                    Return AddAddress(Title, ServerGroup(org, group), address, ObjEmail.IsPrimary, group.Name, Sub(primary, others) SaveGroupAddresses(org, group, primary, others))
                End Function)
        End Function

        ''' <summary>
        ''' Removes an address of a group other than its primary one.
        ''' </summary>
        Public Shared Function RemoveGroupEmail(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal EmailAddress As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Remove group e-mail address"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataModification,
                Function(org, group)
                    Dim address As String = RequireAddress(EmailAddress, "The e-mail address")
                    Return RemoveAddress(Title, ServerGroup(org, group), address, group.Name, "The primary address " & address & " cannot be removed.", Nothing,
                                         "The group has no address " & address & ".", Sub(primary, others) SaveGroupAddresses(org, group, primary, others))
                End Function)
        End Function

        Private Shared Sub SaveGroupAddresses(ByVal Org As OrganizationContext, ByVal Group As Recipient, ByVal Primary As String, ByVal Others As List(Of String))
            ' The server gets the primary address and the full proxy list built from primary and
            ' others.
            Agent(Org).ChangeObject("distributiongroup", Group.DN, New JObject(New JProperty("primarySmtpAddress", Primary), New JProperty("emailAddresses", ProxyAddresses(Primary, Others))))
            ' The database follows in one transaction, after the server change.
            DBCore.General.InTransaction(
                Sub(cmd)
                    ' Both the recipient address table and the list's own address column are
                    ' updated, so they agree on the primary address.
                    DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, Org.OrganizationId, "group", Group.Id, Primary, Others)
                    DBCore.Exchange2007.HMC40.UpdateDistributionListAddress(cmd, Group.Id, Primary)
                End Sub)
        End Sub

#End Region

#Region "Settings"

        ''' <summary>
        ''' The advanced settings of a group.
        ''' </summary>
        Public Shared Function GetGroupAdvancedSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String) As GroupAdvancedSettings
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim server As JObject = ServerGroup(org, OpenGroup(org, GroupEmail))
            Return New GroupAdvancedSettings With {
                .DisplayName = RemoteServer.RemoteServerClient.TextOf(server, "displayName"), .Notes = RemoteServer.RemoteServerClient.TextOf(server, "notes"),
                .ManagedBy = AddressOfDN(LoadRecipients(org), RemoteServer.RemoteServerClient.TextOf(server, "managedBy")), .HiddenFromAddressLists = Flag(server, "hiddenFromAddressLists"),
                .RequireSenderAuthentication = Flag(server, "requireSenderAuthenticationEnabled"), .MaxReceiveSizeKB = Number(server, "maxReceiveSize")}
        End Function

        ''' <summary>
        ''' Sets the advanced settings of a group (the manager must be a mailbox of the organisation).
        ''' </summary>
        Public Shared Function SetGroupAdvancedSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal GAS As GroupAdvancedSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set group advanced settings"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataModification,
                Function(org, group)
                    If GAS Is Nothing Then Throw New ArgumentException("The advanced settings are missing.")
                    ' A negative size is refused; 0 passes and is written as is.
                    If GAS.MaxReceiveSizeKB < 0 Then Throw New ArgumentException("The message size limit cannot be negative.")
                    ' A blank display name keeps the group's current name.
                    Dim name As String = If(String.IsNullOrWhiteSpace(GAS.DisplayName), group.Name, GAS.DisplayName.Trim())
                    Dim manager As Recipient = Nothing
                    If Not String.IsNullOrWhiteSpace(GAS.ManagedBy) Then
                        manager = FindRecipient(LoadRecipients(org).FindAll(Function(r) r.Kind = "mailbox"), GAS.ManagedBy)
                        If manager Is Nothing Then Throw New ArgumentException("The manager " & GAS.ManagedBy & " is not a mailbox of the organization.")
                    End If
                    ' Null notes are written as empty, and a blank manager clears managedBy.
                    Agent(org).ChangeObject("distributiongroup", group.DN, New JObject(
                        New JProperty("displayName", name), New JProperty("notes", If(GAS.Notes, String.Empty)),
                        New JProperty("managedBy", If(manager Is Nothing, String.Empty, manager.DN)), New JProperty("hiddenFromAddressLists", GAS.HiddenFromAddressLists),
                        New JProperty("requireSenderAuthenticationEnabled", GAS.RequireSenderAuthentication), New JProperty("maxReceiveSize", GAS.MaxReceiveSizeKB)))
                    ' This update is passed Nothing instead of a command from InTransaction.
                    DBCore.Exchange2007.HMC40.UpdateDistributionList(Nothing, group.Id, name, If(manager Is Nothing, String.Empty, manager.UPN), GAS.RequireSenderAuthentication)
                    Return Done(Title, "Advanced settings of " & group.Address & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Who may send as a group: the organisation's mailboxes (addresses), by name.
        ''' </summary>
        Public Shared Function GetGroupAvailableSendAs(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String) As List(Of String)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The result is discarded. The call makes an unknown group throw ArgumentException
            ' instead of returning the mailbox list.
            OpenGroup(org, GroupEmail)
            ' Any mailbox of the organisation is offered, sorted by name.
            Return (From r In LoadRecipients(org) Where r.Kind = "mailbox" Order By r.Name Select r.Address).ToList()
        End Function

        ''' <summary>
        ''' Who holds Send-As on a group (addresses).
        ''' </summary>
        Public Shared Function GetGroupSendAsSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String) As List(Of String)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Return AddressesOf(LoadRecipients(org), TextList(ServerGroup(org, OpenGroup(org, GroupEmail)), "sendAs"))
        End Function

        ''' <summary>
        ''' Replaces who holds Send-As on a group: mailboxes of the organisation (addresses).
        ''' </summary>
        Public Shared Function SetGroupSendAsSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String, ByVal SendAs As List(Of String), ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set group Send-As settings"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataModification,
                Function(org, group)
                    ' The whole sendAs list is replaced with the DNs of the given addresses,
                    ' matched among the organisation's mailboxes only.
                    Dim holders As JArray = DNsOf(LoadRecipients(org).FindAll(Function(r) r.Kind = "mailbox"), SendAs)
                    Agent(org).ChangeObject("distributiongroup", group.DN, New JObject(New JProperty("sendAs", holders)))
                    ' The count is of the DNs actually written.
                    Return Done(Title, "Send-As on " & group.Address & " set for " & holders.Count & " mailbox(es).")
                End Function)
        End Function

        ''' <summary>
        ''' The moderation of a group.
        ''' </summary>
        Public Shared Function GetGroupMessageApprovalSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String) As MessageApprovalSettings
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim recipients As List(Of Recipient) = LoadRecipients(org)
            Dim server As JObject = ServerGroup(org, OpenGroup(org, GroupEmail))
            ' An unset notification choice is reported as "Always".
            Dim notify As String = RemoteServer.RemoteServerClient.TextOf(server, "sendModerationNotifications")
            Return New MessageApprovalSettings With {
                .ModerationEnabled = Flag(server, "moderationEnabled"), .ModeratedBy = AddressesOf(recipients, TextList(server, "moderatedBy")).ToArray(),
                .BypassModerationFrom = AddressesOf(recipients, TextList(server, "bypassModerationFrom")).ToArray(),
                .SendModerationNotifications = If(notify.Length = 0, "Always", notify)}
        End Function

        ''' <summary>
        ''' The accepted notification choices, written in this spelling and listed in this order in
        ''' the error.
        ''' </summary>
        Private Shared ReadOnly ModerationNotifications As String() = {"Always", "Internal", "Never"}

        ''' <summary>
        ''' Sets the moderation of a group: moderation needs at least one moderator (a mailbox of the
        ''' organisation); the senders whose mail bypasses it are recipients of the organisation.
        ''' </summary>
        Public Shared Function SetGroupMessageApprovalSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal GroupEmail As String,
                                                               ByVal MAS As MessageApprovalSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set group message approval settings"
            Return RunOnGroup(Title, OrganizationId, CompanyId, GroupEmail, AuditAccount, EventItem.DListDataModification,
                Function(org, group)
                    If MAS Is Nothing Then Throw New ArgumentException("The message approval settings are missing.")
                    Dim recipients As List(Of Recipient) = LoadRecipients(org)
                    Dim moderators As JArray = DNsOf(recipients.FindAll(Function(r) r.Kind = "mailbox"), MAS.ModeratedBy)
                    ' Moderation on with no moderators is refused. Moderation off with moderators
                    ' listed is accepted and written.
                    If MAS.ModerationEnabled AndAlso moderators.Count = 0 Then Throw New ArgumentException("A moderated group needs a moderator.")
                    ' The choice is trimmed and matched ignoring case: "never" becomes "Never". A
                    ' null choice is refused even when moderation is off.
                    Dim notify As String = Array.Find(ModerationNotifications, Function(n) String.Equals(n, If(MAS.SendModerationNotifications, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
                    If notify Is Nothing Then Throw New ArgumentException("""" & MAS.SendModerationNotifications & """ is not a notification choice: use " & String.Join(", ", ModerationNotifications) & ".")
                    Agent(org).ChangeObject("distributiongroup", group.DN, New JObject(
                        New JProperty("moderationEnabled", MAS.ModerationEnabled), New JProperty("moderatedBy", moderators),
                        New JProperty("bypassModerationFrom", DNsOf(recipients, MAS.BypassModerationFrom)), New JProperty("sendModerationNotifications", notify)))
                    ' The message reports the requested on or off state.
                    Return Done(Title, "Message approval of " & group.Address & If(MAS.ModerationEnabled, " enabled.", " disabled."))
                End Function)
        End Function

#End Region

    End Class

End Namespace
