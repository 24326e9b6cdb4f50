Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Mail contacts and mail users: recipients of an organisation whose mail goes to an external
    ''' address, named by that address. On the servers a contact is a "mailcontact" object at its LDAP path.
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Contact access"

        ''' <summary>
        ''' A mail contact of an organisation as the panel recorded it.
        ''' </summary>
        Friend Class ContactRecord
            ''' <summary>
            ''' Key of the contact's panel record; the delete and update calls below identify the
            ''' contact by this value.
            ''' </summary>
            Public MailContactId As Integer
            ''' <summary>
            ''' LDAP path read from the ContactLDAPUrl column; every agent call in this file uses it
            ''' as the server id of the "mailcontact" object.
            ''' </summary>
            Public DN As String
            ''' <summary>
            ''' External address as recorded; callers look a contact up by this value, and success
            ''' messages quote it.
            ''' </summary>
            Public ExternalEmail As String
            ''' <summary>
            ''' Recorded internal address. SetMailContactGeneralSettings compares a requested
            ''' internal address with this value to decide whether the address has to be checked as
            ''' free.
            ''' </summary>
            Public PrimaryEmail As String
            Public DisplayName As String
            ''' <summary>
            ''' Read from the IsMailContact column; AddMailContact passes Not IsMailUser as the
            ''' final insert argument.
            ''' </summary>
            Public IsMailContact As Boolean
        End Class

        ''' <summary>
        ''' The organisation's contact of an external address; throws ArgumentException when it has none.
        ''' </summary>
        Private Shared Function OpenContact(ByVal Org As OrganizationContext, ByVal ExternalEmail As String) As ContactRecord
            ' Only a DataException whose message contains "No record found" becomes the
            ' ArgumentException below; any other failure propagates unchanged.
            Try
                Using dr As SqlDataReader = DBCore.Exchange2007.HMC40.GetMailContactByEmail(Nothing, Org.OrganizationId, ExternalEmail)
                    dr.Read()
                    ' Every column is read from the first row, and text columns go through
                    ' ToString, so database nulls arrive as empty strings.
                    Return New ContactRecord With {
                        .MailContactId = CInt(dr("MailContactID")), .DN = dr("ContactLDAPUrl").ToString(), .ExternalEmail = dr("ExternalEmailAddress").ToString(),
                        .PrimaryEmail = dr("PrimarySMTPEmail").ToString(), .DisplayName = dr("MailContactDisplayName").ToString(), .IsMailContact = CBool(dr("IsMailContact"))}
                End Using
            Catch ex As DataException When ex.Message.Contains("No record found")
                Throw New ArgumentException("The organization " & Org.OrganizationName & " has no mail contact " & ExternalEmail & ".")
            End Try
        End Function

        ''' <summary>
        ''' Fetches the live server object of a contact, not the panel record. The contact is first
        ''' resolved through OpenContact to get its DN, so an unknown address raises the same
        ''' ArgumentException as the other operations.
        ''' </summary>
        Private Shared Function ReadContact(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String) As JObject
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The agent reply wraps the object in an "object" member; only that member is
            ' returned.
            Return CType(Agent(org).Send("get", New JObject(New JProperty("kind", "mailcontact"), New JProperty("id", OpenContact(org, ExternalEmail).DN)))("object"), JObject)
        End Function

        ''' <summary>
        ''' Shares the same Run path as the other operations, but adds a contact lookup.
        ''' </summary>
        Private Shared Function RunOnContact(ByVal Title As String, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String, ByVal AuditAccount As Object,
                                             ByVal Item As EventItem, ByVal Work As Func(Of OrganizationContext, ContactRecord, ResponseArguments)) As ResponseArguments
            ' The lookup runs inside the delegate handed to Run, so a missing contact surfaces
            ' within Run, after the organisation has been opened, rather than before.
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, Item, Function(org) Work(org, OpenContact(org, ExternalEmail)))
        End Function

#End Region

#Region "Contacts"

        ''' <summary>
        ''' The mail contacts and mail users of an organisation, by name; SearchText matches part of the name
        ''' or of the external address (blank: all).
        ''' </summary>
        Public Shared Function GetMailContacts(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal SearchText As String) As List(Of MailContact)
            ' The rest of the method uses the id of the opened organisation rather than the raw
            ' parameter.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim result As New List(Of MailContact)
            ' Reads the panel's records only, without asking the servers, so the list reflects
            ' what was last recorded. Both the search text and the blank case are left to the
            ' query.
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetOrganizationMailContacts(org.OrganizationId, SearchText).Rows
                result.Add(New MailContact With {
                    .DisplayName = row("MailContactDisplayName").ToString(), .ExternalEmailAddress = row("ExternalEmailAddress").ToString(),
                    .PrimaryEmailAddress = row("PrimarySMTPEmail").ToString(), .HiddenFromAddressLists = CBool(row("HideFromOtherALs")),
                    .Disabled = CBool(row("Disabled")), .CountryId = CInt(row("CountryId")), .PhoneNumber = row("PhoneNumber").ToString()})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds a mail contact (or, with IsMailUser, a mail user) to an organisation: its external address
        ''' (not on an accepted domain of the organisation, not a contact of it yet), display name and,
        ''' optionally, an address inside the organisation and optional information. AssociatedKey is the new
        ''' MailContactID.
        ''' </summary>
        Public Shared Function AddMailContact(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MC As MailContact, ByVal IsMailUser As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' Checks come first, then the server object is created, then the panel records are
            ' written. A duplicate gives a Refused response, while bad input throws.
            Const Title As String = "Add mail contact"
            Return Run(Title, OrganizationId, CompanyId, AuditAccount, EventItem.Add,
                Function(org)
                    If MC Is Nothing OrElse String.IsNullOrWhiteSpace(MC.DisplayName) Then Throw New ArgumentException("The display name is missing.")
                    ' RequireAddress's return value is used from here on in place of the raw
                    ' input.
                    Dim external As String = RequireAddress(MC.ExternalEmailAddress, "The external address")
                    Dim domain As String = external.Substring(external.IndexOf("@"c) + 1)
                    ' Refuses only a domain registered to this same organisation; a domain
                    ' belonging to another organisation is accepted as external.
                    If DBCore.Exchange2007.HMC40.GetDomainOrganizationId(Nothing, domain) = org.OrganizationId Then
                        Throw New ArgumentException("The external address " & external & " is on an accepted domain of the organization.")
                    End If
                    ' Compared against every recipient of the organisation, not only contacts, so
                    ' the address may not match any existing recipient.
                    If FindRecipient(LoadRecipients(org), external) IsNot Nothing Then
                        Return Refused(Title, ResponseCodes.DuplicateEntry, "The organization " & org.OrganizationName & " has a recipient " & external & " already.")
                    End If
                    ' An empty string stands for "no internal address" in every later step. A
                    ' given address has to pass RequireFreeOrganizationAddress, whose result is
                    ' used.
                    Dim internal As String = If(String.IsNullOrWhiteSpace(MC.PrimaryEmailAddress), String.Empty, RequireFreeOrganizationAddress(org, MC.PrimaryEmailAddress, "The internal address"))
                    ' The object is named by its escaped display name under the organisation's OU
                    ' path, and this path is stored as the contact's DN.
                    Dim path As String = ChildLDAPURL(org.OULDAPURL, "CN=" & EscapeRDN(MC.DisplayName))
                    Dim fields As JObject = ContactFields(MC)
                    fields("organization") = org.OrganizationName
                    fields("externalEmailAddress") = external
                    fields("primarySmtpAddress") = If(internal.Length > 0, internal, external)
                    fields("emailAddresses") = If(internal.Length > 0, ProxyAddresses(internal, {}), New JArray())
                    ' The same server kind "mailcontact" is used for both; only this field and the
                    ' recorded flag tell a mail user from a mail contact.
                    fields("recipientType") = If(IsMailUser, "MailUser", "MailContact")
                    fields("disabled") = False
                    ' The server object is created before the transaction, so a failure in the
                    ' insert does not remove it.
                    Agent(org).CreateObject("mailcontact", path, fields)
                    Dim contactId As Integer
                    ' The insert and the address record are written in one transaction. contactId
                    ' is captured from inside the lambda for the response.
                    DBCore.General.InTransaction(
                        Sub(cmd)
                            ' The display name is trimmed here and in ContactFields, so the server
                            ' and the panel hold the same text.
                            contactId = DBCore.Exchange2007.HMC40.InsertMailContact(cmd, org.OrganizationId, org.HostedOrgId, MC.DisplayName.Trim(), external, internal, path,
                                                                                    MC.CountryId, MC.PhoneNumber, MC.HiddenFromAddressLists, Not IsMailUser)
                            ' Recipient addresses are recorded only when an internal address was
                            ' given.
                            If internal.Length > 0 Then DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, org.OrganizationId, "contact", contactId, internal, New String() {})
                        End Sub)
                    Return Done(Title, If(IsMailUser, "Mail user ", "Mail contact ") & external & " added successfully.", CStr(contactId))
                End Function)
        End Function

        ''' <summary>
        ''' The server fields of a contact's names, visibility, phone and optional information.
        ''' </summary>
        Private Shared Function ContactFields(ByVal MC As MailContact) As JObject
            ' Missing optional information becomes an empty ContactInformation. Null strings
            ' become empty strings, so the server always receives every key, and setting a field
            ' to nothing sends "" for it.
            Dim info As ContactInformation = If(MC.OptionalInformation, New ContactInformation())
            Return New JObject(
                New JProperty("displayName", MC.DisplayName.Trim()), New JProperty("firstName", If(MC.FirstName, String.Empty)),
                New JProperty("lastName", If(MC.LastName, String.Empty)), New JProperty("hiddenFromAddressLists", MC.HiddenFromAddressLists),
                New JProperty("countryId", MC.CountryId), New JProperty("phone", If(MC.PhoneNumber, String.Empty)),
                New JProperty("company", If(info.Company, String.Empty)), New JProperty("department", If(info.Department, String.Empty)),
                New JProperty("title", If(info.JobTitle, String.Empty)), New JProperty("streetAddress", If(info.Address, String.Empty)),
                New JProperty("city", If(info.City, String.Empty)), New JProperty("stateOrProvince", If(info.State, String.Empty)),
                New JProperty("postalCode", If(info.ZipCode, String.Empty)), New JProperty("countryOrRegion", If(info.Country, String.Empty)),
                New JProperty("businessPhone", If(info.BusinessPhone, String.Empty)), New JProperty("mobilePhone", If(info.MobilePhone, String.Empty)),
                New JProperty("fax", If(info.Fax, String.Empty)))
        End Function

        ''' <summary>
        ''' Removes a mail contact: it leaves its groups and the delivery restrictions and forwarding of the
        ''' organisation's recipients (RemoveRecipientReferences), then goes.
        ''' </summary>
        Public Shared Function RemoveMailContact(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String, ByVal AuditAccount As Object) As ResponseArguments
            ' References are removed first, then the server object, then the panel record. If a
            ' step fails, the later steps do not run.
            Const Title As String = "Remove mail contact"
            Return RunOnContact(Title, OrganizationId, CompanyId, ExternalEmail, AuditAccount, EventItem.Delete,
                Function(org, contact)
                    ' The local is named agent, which hides the Agent function, so the function is
                    ' called through the class name. The same client serves both the reference
                    ' cleanup and the removal.
                    Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(org)
                    RemoveRecipientReferences(org, agent, contact.DN)
                    agent.RemoveObject("mailcontact", contact.DN)
                    ' The panel record is deleted only after both server calls have returned.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.DeleteMailContact(cmd, contact.MailContactId))
                    Return Done(Title, "Mail contact " & contact.ExternalEmail & " removed successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Enables (Enable) or disables a mail contact.
        ''' </summary>
        Public Shared Function UpdateMailContactStatus(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String, ByVal Enable As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' Enable picks the title, the event item and the value sent. The server field holds
            ' the opposite: Enable=True sends disabled=False.
            Dim title As String = If(Enable, "Enable mail contact", "Disable mail contact")
            Return RunOnContact(title, OrganizationId, CompanyId, ExternalEmail, AuditAccount, If(Enable, EventItem.Enable, EventItem.Disable),
                Function(org, contact)
                    Agent(org).ChangeObject("mailcontact", contact.DN, New JObject(New JProperty("disabled", Not Enable)))
                    ' A single statement with no transaction (Nothing command), run after the
                    ' server change.
                    DBCore.Exchange2007.HMC40.SetMailContactDisabled(Nothing, contact.MailContactId, Not Enable)
                    Return Done(title, "Mail contact " & contact.ExternalEmail & If(Enable, " enabled.", " disabled."))
                End Function)
        End Function

#End Region

#Region "Settings"

        ''' <summary>
        ''' The general settings of a mail contact (with its optional information).
        ''' </summary>
        Public Shared Function GetMailContactGeneralSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String) As MailContact
            ' Values come from the live server object, unlike GetMailContacts, which reads panel
            ' records.
            Dim contact As JObject = ReadContact(OrganizationId, CompanyId, ExternalEmail)
            ' Shorthand for reading a text field of the fetched object.
            Dim text As Func(Of String, String) = Function(f) RemoteServer.RemoteServerClient.TextOf(contact, f)
            ' PrimaryEmailAddress is reported only when emailAddresses is non-empty. A contact
            ' without an internal address stores its external address as primarySmtpAddress (see
            ' AddMailContact), and this rule shows it as blank instead of repeating the external
            ' address.
            Return New MailContact With {
                .DisplayName = text("displayName"), .FirstName = text("firstName"), .LastName = text("lastName"),
                .ExternalEmailAddress = text("externalEmailAddress"), .PrimaryEmailAddress = If(TextList(contact, "emailAddresses").Count > 0, text("primarySmtpAddress"), String.Empty),
                .HiddenFromAddressLists = Flag(contact, "hiddenFromAddressLists"), .Disabled = Flag(contact, "disabled"), .CountryId = Number(contact, "countryId"),
                .PhoneNumber = text("phone"), .OptionalInformation = ContactInformationOf(contact)}
        End Function

        ''' <summary>
        ''' The optional information of a mail contact.
        ''' </summary>
        Public Shared Function GetMailContactOptionalInformation(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String) As ContactInformation
            ' Same fetch as GetMailContactGeneralSettings, mapped through ContactInformationOf
            ' only.
            Return ContactInformationOf(ReadContact(OrganizationId, CompanyId, ExternalEmail))
        End Function

        ''' <summary>
        ''' Reverses the optional-information part of ContactFields field by field, e.g. server
        ''' "title" goes to JobTitle and "postalCode" to ZipCode.
        ''' </summary>
        Private Shared Function ContactInformationOf(ByVal Contact As JObject) As ContactInformation
            Dim text As Func(Of String, String) = Function(f) RemoteServer.RemoteServerClient.TextOf(Contact, f)
            Return New ContactInformation With {
                .Company = text("company"), .Department = text("department"), .JobTitle = text("title"), .Address = text("streetAddress"),
                .City = text("city"), .State = text("stateOrProvince"), .ZipCode = text("postalCode"), .Country = text("countryOrRegion"),
                .BusinessPhone = text("businessPhone"), .MobilePhone = text("mobilePhone"), .Fax = text("fax")}
        End Function

        ''' <summary>
        ''' Sets the general settings of a mail contact: names, visibility, phone, optional information, and
        ''' (with IsMailUser) whether it is a mail user. Its external address stays; an internal address, when
        ''' changed, must be on an accepted domain and free.
        ''' </summary>
        Public Shared Function SetMailContactGeneralSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String,
                                                             ByVal MC As MailContact, ByVal IsMailUser As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            ' The contact is looked up by its external address, which is never changed here. Only
            ' names, visibility, phone, information, type and internal address are rewritten.
            Const Title As String = "Set mail contact general settings"
            Return RunOnContact(Title, OrganizationId, CompanyId, ExternalEmail, AuditAccount, EventItem.Update,
                Function(org, contact)
                    If MC Is Nothing OrElse String.IsNullOrWhiteSpace(MC.DisplayName) Then Throw New ArgumentException("The display name is missing.")
                    ' The requested internal address is trimmed and lower-cased before any
                    ' comparison.
                    Dim internal As String = If(MC.PrimaryEmailAddress, String.Empty).Trim().ToLowerInvariant()
                    ' An address equal to the recorded one, ignoring case, skips the freedom
                    ' check, since it already belongs to this contact and would otherwise be
                    ' rejected as taken.
                    If internal.Length > 0 AndAlso Not String.Equals(internal, contact.PrimaryEmail, StringComparison.OrdinalIgnoreCase) Then
                        internal = RequireFreeOrganizationAddress(org, internal, "The internal address")
                    End If
                    Dim fields As JObject = ContactFields(MC)
                    ' A blank internal address clears it: primary falls back to the external
                    ' address and emailAddresses becomes empty, matching what AddMailContact
                    ' writes for a contact without one.
                    fields("primarySmtpAddress") = If(internal.Length > 0, internal, contact.ExternalEmail)
                    fields("emailAddresses") = If(internal.Length > 0, ProxyAddresses(internal, {}), New JArray())
                    ' Sending the other type switches a contact to a mail user or back.
                    fields("recipientType") = If(IsMailUser, "MailUser", "MailContact")
                    Agent(org).ChangeObject("mailcontact", contact.DN, fields)
                    ' The panel is updated after the server change, in one transaction.
                    DBCore.General.InTransaction(
                        Sub(cmd)
                            DBCore.Exchange2007.HMC40.UpdateMailContact(cmd, contact.MailContactId, MC.DisplayName.Trim(), internal, MC.CountryId, MC.PhoneNumber, MC.HiddenFromAddressLists)
                            ' Runs even with an empty internal address, unlike AddMailContact,
                            ' which calls it only when one exists.
                            DBCore.Exchange2007.HMC40.SetRecipientAddresses(cmd, org.OrganizationId, "contact", contact.MailContactId, internal, New String() {})
                        End Sub)
                    Return Done(Title, "General settings of " & contact.ExternalEmail & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' The delivery restrictions of a mail contact.
        ''' </summary>
        Public Shared Function GetMailContactMailFlowSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String) As MailContactMailflowSettings
            ' Opens the organisation once and reuses it both for the recipient list and for the
            ' contact fetch that ReadContact would otherwise repeat.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The recipient list is needed to turn the DNs stored in the accept and reject lists
            ' back into addresses.
            Dim recipients As List(Of Recipient) = LoadRecipients(org)
            Dim contact As JObject = CType(Agent(org).Send("get", New JObject(New JProperty("kind", "mailcontact"), New JProperty("id", OpenContact(org, ExternalEmail).DN)))("object"), JObject)
            Return New MailContactMailflowSettings With {
                .AcceptMessagesOnlyFrom = AddressesOf(recipients, TextList(contact, "acceptMessagesOnlyFrom")).ToArray(),
                .RejectMessagesFrom = AddressesOf(recipients, TextList(contact, "rejectMessagesFrom")).ToArray(),
                .RequireSenderAuthentication = Flag(contact, "requireSenderAuthenticationEnabled"), .MaxReceiveSizeKB = Number(contact, "maxReceiveSize")}
        End Function

        ''' <summary>
        ''' Sets the delivery restrictions of a mail contact: the accept and reject lists name mailboxes and
        ''' groups of the organisation (GetAvailableMailContactAcceptRejectList).
        ''' </summary>
        Public Shared Function SetMailContactMailFlowSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal ExternalEmail As String,
                                                              ByVal MCMF As MailContactMailflowSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mail contact mail flow settings"
            Return RunOnContact(Title, OrganizationId, CompanyId, ExternalEmail, AuditAccount, EventItem.Update,
                Function(org, contact)
                    ' A null settings object and a negative size throw. A size of zero is passed
                    ' on as it is.
                    If MCMF Is Nothing Then Throw New ArgumentException("The mail flow settings are missing.")
                    If MCMF.MaxReceiveSizeKB < 0 Then Throw New ArgumentException("The message size limit cannot be negative.")
                    ' Contacts are filtered out with the same Kind test as
                    ' GetAvailableMailContactAcceptRejectList, so the lists are resolved only
                    ' against mailboxes and groups.
                    Dim senders As List(Of Recipient) = LoadRecipients(org).FindAll(Function(r) r.Kind <> "contact")
                    ' The accept and reject entries are converted to DNs before sending. Only the
                    ' server object changes; no panel record is written for mail flow.
                    Agent(org).ChangeObject("mailcontact", contact.DN, New JObject(
                        New JProperty("acceptMessagesOnlyFrom", DNsOf(senders, MCMF.AcceptMessagesOnlyFrom)),
                        New JProperty("rejectMessagesFrom", DNsOf(senders, MCMF.RejectMessagesFrom)),
                        New JProperty("requireSenderAuthenticationEnabled", MCMF.RequireSenderAuthentication),
                        New JProperty("maxReceiveSize", MCMF.MaxReceiveSizeKB)))
                    Return Done(Title, "Mail flow settings of " & contact.ExternalEmail & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Who a mail contact's accept and reject lists may name: the organisation's mailboxes and groups
        ''' (addresses), by name.
        ''' </summary>
        Public Shared Function GetAvailableMailContactAcceptRejectList(ByVal OrganizationId As Integer, ByVal CompanyId As Object) As List(Of String)
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' Recipients are sorted by name but only their addresses are returned. For example, a
            ' group "Sales" and a mailbox "Ann" give Ann's address first.
            Return (From r In LoadRecipients(org) Where r.Kind <> "contact" Order By r.Name Select r.Address).ToList()
        End Function

#End Region

    End Class

End Namespace
