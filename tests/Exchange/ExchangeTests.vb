Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit
Imports EM = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

''' <summary>
''' Hosted OUs and users, Exchange organisations and domains, mailboxes and their settings, mail
''' contacts and distribution groups, through TalriRelService with the API user's MPHeader, with the remote
''' agent stand-in as the directory and Exchange servers.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ExchangeTests
    Implements IClassFixture(Of ExchangeFixture)

    ''' <summary>
    ''' The shared Exchange fixture; the organisations Contoso, ContosoSmall and Fabrikam and the
    ''' mailboxes added by earlier tests stay in place across tests.
    ''' </summary>
    Private ReadOnly _panel As ExchangeFixture

    Public Sub New(panel As ExchangeFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' The failure message carries both the code and the text, so a failing call shows why it
    ''' failed.
    ''' </summary>
    Private Shared Sub Ok(response As ResponseArguments)
        Assert.True(response.ResponseStatus, response.ResponseCode.ToString() & ": " & response.ResponseMessage)
    End Sub

    <Fact>
    Public Sub OrganizationGetsDomainsChangesItsDefaultAndIsRemoved()
        ' The second argument names the subscription the organisation is sold under. Subscription
        ' 1 is Contoso's package without a mailbox limit.
        Dim added = _panel.Service().AddExchangeOrganization(New EM.ExchangeOrganization With {.OrganizationName = "northwind", .DefaultDomain = "northwind.example"}, 1)
        Ok(added)
        Dim org = CInt(added.AssociatedKey)
        Ok(_panel.Service().AddExchangeDomain(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "nw.example", .DomainType = "InternalRelay"}))
        ' The default moves to nw.example first, and then the original default is removed, leaving
        ' nw.example as the only domain and the default.
        Ok(_panel.Service().SetExchangeDomainAsDefault(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "nw.example"}))
        Ok(_panel.Service().RemoveExchangeDomain(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "northwind.example"}))
        Assert.Equal({"nw.example|InternalRelay|True"}, _panel.Service().GetExchangeDomains(org).Select(Function(d) $"{d.DomainName}|{d.DomainType}|{d.IsDefault}"))
        Assert.Contains(_panel.Service().GetExchangeOrganizations(1), Function(o) o.OrganizationName = "northwind" AndAlso o.DefaultDomain = "nw.example")
        ' The server's accepted-domain record names its organisation, so the panel and the server
        ' agree.
        Assert.Equal("northwind", RemoteServerClient.TextOf(_panel.Servers().FindObject("accepteddomain", "nw.example"), "organization"))

        ' Removing the organisation drops it from the panel's list and deletes the server's
        ' organisation object.
        Ok(_panel.Service().RemoveExchangeOrganization(org))
        Assert.DoesNotContain(_panel.Service().GetExchangeOrganizations(1), Function(o) o.OrganizationId = org)
        Assert.Null(_panel.Servers().FindObject("exchangeorganization", "northwind"))
    End Sub

    <Fact>
    Public Sub OrganizationOfAnotherCompanyIsRefused()
        ' Reading another company's mailboxes throws an AuthenticationException whose message
        ' starts with the code. Adding a mailbox there instead returns the code in the response.
        Assert.StartsWith("Authorization_Failure", Assert.Throws(Of AuthenticationException)(Function() _panel.Service().GetMailboxListing(_panel.Fabrikam, "", "")).Message)
        Dim response = _panel.Service().AddExchangeMailbox(New EM.ExchangeMailbox With {.DisplayName = "X", .UserPrincipalName = "x@fabrikam.example", .Password = ExchangeFixture.MailboxPassword}, _panel.Fabrikam)
        Assert.Equal(ResponseCodes.Authorization_Failure, response.ResponseCode)
        ' Subscription 3 is Fabrikam's, under company 2, so company 1's API user sees no
        ' organisations in it.
        Assert.Empty(_panel.Service().GetExchangeOrganizations(3))
    End Sub

    <Fact>
    Public Sub TwoMailboxesAreAddedAndListedThenTheQuotaIsReached()
        ' ContosoSmall is sold from package 2, whose resource 285 allows two mailboxes, so these
        ' two fill it.
        _panel.AddMailbox("amy", _panel.ContosoSmall, "small.contoso.example")
        _panel.AddMailbox("ben", _panel.ContosoSmall, "small.contoso.example")
        Assert.Equal({"AMY|amy@small.contoso.example", "BEN|ben@small.contoso.example"},
                     _panel.Service().GetMailboxListing(_panel.ContosoSmall, "", "").Select(Function(m) $"{m.DisplayName}|{m.PrimaryEmailAddress}"))
        ' The server's directory user is found by UPN, and its id is the key of its mailbox
        ' object.
        Dim user = _panel.Servers().ListObjects("aduser", New JObject(New JProperty("upn", "amy@small.contoso.example"))).Single()
        Assert.Equal("User Mailbox", RemoteServerClient.TextOf(_panel.Servers().FindObject("mailbox", RemoteServerClient.TextOf(user, "id")), "recipientTypeDetails"))

        ' A third mailbox is refused with OrganizationQuotaReached, and the listing still holds
        ' two.
        Dim third = _panel.Service().AddExchangeMailbox(New EM.ExchangeMailbox With {.DisplayName = "Cy", .UserPrincipalName = "cy@small.contoso.example", .Password = ExchangeFixture.MailboxPassword}, _panel.ContosoSmall)
        Assert.Equal(ResponseCodes.OrganizationQuotaReached, third.ResponseCode)
        Assert.Equal(2, _panel.Service().GetMailboxListing(_panel.ContosoSmall, "", "").Length)
    End Sub

    <Fact>
    Public Sub MailboxIsDisabledByAQueuedJobThenRemoved()
        Dim upn = _panel.AddMailbox("nia")
        ' With True, the disable is only queued, so the listing still shows the mailbox enabled.
        Dim queued = _panel.Service().DisableExchangeMailbox(_panel.Contoso, upn, True)
        Ok(queued)
        Assert.False(_panel.Service().GetMailboxListing(_panel.Contoso, "", upn).Single().Disabled)
        ' The response's key is the queued job's id; processing it completes the job and disables
        ' the mailbox.
        ExchangeJobHandler.ProcessJobs(queued.AssociatedKey, True)
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.GroupOperationStatus.Completed), CInt(RendaVik.TalriRel.DBCore.Exchange2007.Standalone.GetJob(queued.AssociatedKey).Rows(0)("StatusId")))
        Assert.True(_panel.Service().GetMailboxListing(_panel.Contoso, "", upn).Single().Disabled)

        ' Removal clears the mailbox both from the panel's listing and from the server.
        Ok(_panel.Service().RemoveExchangeMailbox(_panel.Contoso, upn, False))
        Assert.Empty(_panel.Service().GetMailboxListing(_panel.Contoso, "", upn))
        Assert.Empty(_panel.Servers().ListObjects("mailbox", New JObject(New JProperty("userPrincipalName", upn))))
    End Sub

    <Fact>
    Public Sub GeneralSettingsAreSetAndRead()
        Dim upn = _panel.AddMailbox("dora")
        ' Sets the general settings of dora's mailbox, including hiding it from the address lists.
        Ok(_panel.Service().UpdateMailboxGeneralSettings(_panel.Contoso, upn, New EM.MailboxGeneralSettings With {
            .DisplayName = "Dora Day", .FirstName = "Dora", .LastName = "Day", .Department = "Sales", .HiddenFromAddressLists = True}))
        Dim settings = _panel.Service().GetMailboxGeneralSettings(_panel.Contoso, upn)
        Assert.Equal("Dora Day|Dora|Day|Sales|True", $"{settings.DisplayName}|{settings.FirstName}|{settings.LastName}|{settings.Department}|{settings.HiddenFromAddressLists}")
        ' The listing picks up the changed display name, not only the settings call.
        Assert.Equal("Dora Day", _panel.Service().GetMailboxListing(_panel.Contoso, "", upn).Single().DisplayName)
    End Sub

    <Fact>
    Public Sub AddressIsAddedAndMadePrimaryButNotOnAForeignDomain()
        Dim upn = _panel.AddMailbox("eve")
        Ok(_panel.Service().AddMailboxEmailAddress(_panel.Contoso, upn, New EM.MailboxEmailAddress With {.EmailAddress = "sales@contoso.example"}))
        ' After the switch, the listing puts the primary address first and keeps the UPN address
        ' as secondary.
        Ok(_panel.Service().SetMailboxEmailAddressAsPrimary(_panel.Contoso, upn, "sales@contoso.example"))
        Assert.Equal({"sales@contoso.example|True", "eve@contoso.example|False"},
                     _panel.Service().GetMailboxEmailAddresses(_panel.Contoso, upn).Select(Function(a) $"{a.EmailAddress}|{a.IsPrimary}"))
        Ok(_panel.Service().AddMailboxEmailAddress(_panel.Contoso, upn, New EM.MailboxEmailAddress With {.EmailAddress = "info@contoso.example"}))
        ' An added address can be removed again, but the UPN address cannot, and its refusal gives
        ' the reason as text.
        Ok(_panel.Service().RemoveMailboxEmailAddress(_panel.Contoso, upn, New EM.MailboxEmailAddress With {.EmailAddress = "info@contoso.example"}))
        Assert.Equal("The address eve@contoso.example is the mailbox's user principal name.",
                     _panel.Service().RemoveMailboxEmailAddress(_panel.Contoso, upn, New EM.MailboxEmailAddress With {.EmailAddress = upn}).ResponseMessage)

        ' fabrikam.example is accepted only for Fabrikam's organisation, so Contoso's mailbox is
        ' refused with InvalidInput.
        Dim foreign = _panel.Service().AddMailboxEmailAddress(_panel.Contoso, upn, New EM.MailboxEmailAddress With {.EmailAddress = "eve@fabrikam.example"})
        Assert.Equal(ResponseCodes.InvalidInput, foreign.ResponseCode)
        Assert.Contains("not an accepted domain", foreign.ResponseMessage)
        Dim taken = _panel.Service().AddMailboxEmailAddress(_panel.ContosoSmall, "amy@small.contoso.example", New EM.MailboxEmailAddress With {.EmailAddress = "sales@contoso.example"})
        Assert.False(taken.ResponseStatus)
    End Sub

    <Fact>
    Public Sub SendAsIsGrantedAndReadBackAndForwardingIsSet()
        Dim owner = _panel.AddMailbox("fay")
        Dim helper = _panel.AddMailbox("gus")
        ' The send-as options include the organisation's other mailboxes, so gus can be granted.
        Assert.Contains(helper, _panel.Service().GetMailboxSendAsOptionsList(_panel.Contoso, owner))
        Ok(_panel.Service().SetMailboxSendAsSettings(_panel.Contoso, owner, {helper}))
        Assert.Equal({helper}, _panel.Service().GetMailboxSendAsSettings(_panel.Contoso, owner))
        ' A recipient that does not exist is refused.
        Assert.False(_panel.Service().SetMailboxSendAsSettings(_panel.Contoso, owner, {"nobody@contoso.example"}).ResponseStatus)

        ' Forwarding to gus while still delivering to the mailbox; turning forwarding off later
        ' needs no target.
        Ok(_panel.Service().SetMailboxForwarding(_panel.Contoso, owner, New EM.Forwarding With {.ForwardingEnabled = True, .ForwardTo = helper, .DeliverToMailboxAndForward = True}))
        Dim forwarding = _panel.Service().GetMailboxForwarding(_panel.Contoso, owner)
        Assert.Equal($"True|{helper}|True", $"{forwarding.ForwardingEnabled}|{forwarding.ForwardTo}|{forwarding.DeliverToMailboxAndForward}")
        Ok(_panel.Service().SetMailboxForwarding(_panel.Contoso, owner, New EM.Forwarding With {.ForwardingEnabled = False}))
        Assert.False(_panel.Service().GetMailboxForwarding(_panel.Contoso, owner).ForwardingEnabled)
    End Sub

    <Fact>
    Public Sub ArchiveIsTurnedOnAndOff()
        Dim upn = _panel.AddMailbox("hal")
        ' Only the quota is read back; the warning quota is set but not checked.
        Ok(_panel.Service().SetMailboxArchiveSettings(_panel.Contoso, upn, New EM.ArchiveSettings With {.ArchiveEnabled = True, .ArchiveQuotaGB = 50, .ArchiveWarningQuotaGB = 45}))
        Dim archive = _panel.Service().GetMailboxArchiveSettings(_panel.Contoso, upn)
        ' The archive's name is built from the display name, which AddMailbox sets to the alias in
        ' upper case, giving "In-Place Archive - HAL".
        Assert.Equal("True|In-Place Archive - HAL|50", $"{archive.ArchiveEnabled}|{archive.ArchiveName}|{archive.ArchiveQuotaGB}")
        Ok(_panel.Service().SetMailboxArchiveSettings(_panel.Contoso, upn, New EM.ArchiveSettings With {.ArchiveEnabled = False}))
        Assert.False(_panel.Service().GetMailboxArchiveSettings(_panel.Contoso, upn).ArchiveEnabled)
    End Sub

    <Fact>
    Public Sub ContactIsAddedWithItsMailFlow()
        Dim sender = _panel.AddMailbox("ivy")
        ' A contact for an outside address, with a company in its optional information.
        Ok(_panel.Service().AddMailContact(_panel.Contoso, New EM.MailContact With {.DisplayName = "Partner Jo", .ExternalEmailAddress = "jo@partner.example",
                                                                                    .OptionalInformation = New EM.ContactInformation With {.Company = "Partner"}}))
        ' The organisation's mailboxes are among the senders a contact can accept or reject.
        Assert.Contains(sender, _panel.Service().GetAvailableMailContactAcceptRejectList(_panel.Contoso))
        Ok(_panel.Service().SetMailContactMailFlowSettings(_panel.Contoso, "jo@partner.example", New EM.MailContactMailflowSettings With {.AcceptMessagesOnlyFrom = {sender}, .RequireSenderAuthentication = True}))
        Dim flow = _panel.Service().GetMailContactMailFlowSettings(_panel.Contoso, "jo@partner.example")
        Assert.Equal($"{sender}|True", String.Join(",", flow.AcceptMessagesOnlyFrom) & "|" & flow.RequireSenderAuthentication)
        Assert.Equal("Partner", _panel.Service().GetMailContactOptionalInformation(_panel.Contoso, "jo@partner.example").Company)
        ' A contact whose address lies on the organisation's own domain is refused with
        ' InvalidInput.
        Assert.Equal(ResponseCodes.InvalidInput, _panel.Service().AddMailContact(_panel.Contoso, New EM.MailContact With {.DisplayName = "Self", .ExternalEmailAddress = "x@contoso.example"}).ResponseCode)
    End Sub

    <Fact>
    Public Sub GroupIsCreatedWithMembers()
        Dim kim = _panel.AddMailbox("kim")
        Dim lou = _panel.AddMailbox("lou")
        Ok(_panel.Service().CreateGroup(_panel.Contoso, New EM.DistributionList With {.DisplayName = "Team", .EmailAddress = "team@contoso.example", .Members = {kim}}))
        Ok(_panel.Service().AddGroupMember(_panel.Contoso, "team@contoso.example", lou))
        ' Members come back as UPNs in the order they were added.
        Assert.Equal({kim, lou}, _panel.Service().GetGroupMembers(_panel.Contoso, "team@contoso.example"))
        ' Group membership can also be read from the member's side.
        Assert.Equal({"team@contoso.example"}, _panel.Service().GetMailboxGroupMembership(_panel.Contoso, lou))
        Ok(_panel.Service().RemoveGroupMember(_panel.Contoso, "team@contoso.example", kim))
        ' The group listing reflects the member removal, leaving only lou.
        Assert.Equal({lou}, _panel.Service().GetGroupListing(_panel.Contoso).Single(Function(g) g.EmailAddress = "team@contoso.example").Members)
        ' crew@ is added as the group's primary address.
        Ok(_panel.Service().AddGroupEmail(_panel.Contoso, "team@contoso.example", New EM.GroupEmailAddress With {.EmailAddress = "crew@contoso.example", .IsPrimary = True}))
        Ok(_panel.Service().RemoveGroupEmail(_panel.Contoso, "crew@contoso.example", "team@contoso.example"))
        ' After the removal call, the group is found by crew@ and holds only that address, now
        ' primary, so team@ is gone.
        Assert.Equal({"crew@contoso.example|True"}, _panel.Service().GetGroupEmails(_panel.Contoso, "crew@contoso.example").Select(Function(a) $"{a.EmailAddress}|{a.IsPrimary}"))
    End Sub

    <Fact>
    Public Sub OUGetsAUserWhosePasswordIsReset()
        ' The unit's internal name is built from the organisation name lower-cased without its
        ' space, followed by the customer id: "Contoso Labs" and 601 give contosolabs601.
        Ok(_panel.Service().CreateOrganizationalUnit(New OrganizationalUnitDetail With {.OrganizationName = "Contoso Labs", .CustomerId = 601, .UPNSuffix = "labs.contoso.example"}))
        ' Finds the unit by searching for "Labs" among customer 601's units.
        Dim unit = _panel.Service().GetOrgUnits("Labs", 601, "", "", "").Single()
        Assert.Equal("contosolabs601|LDAP://OU=contosolabs601,DC=hosted,DC=example", $"{unit.OUInternalName}|{unit.OULDAPURL}")
        Ok(_panel.Service().AddADUser(New ActiveDirectoryUser With {.HostedOrgId = unit.OrganizationId, .UserPrincipalName = "max@labs.contoso.example",
                                                                     .UserDisplayName = "Max", .Password = "First-Pass-123"}))
        Dim user = _panel.Service().GetActiveDirectoryUsers(601, unit.OrganizationId, 0).Single()
        ' A too-short password is refused with InvalidInput, so the first password stays in force
        ' until the next call.
        Assert.Equal(ResponseCodes.InvalidInput, _panel.Service().ChangePassword(New ActiveDirectoryUser With {.UserId = user.UserId, .Password = "short"}).ResponseCode)
        Ok(_panel.Service().ChangePassword(New ActiveDirectoryUser With {.UserId = user.UserId, .Password = "Second-Pass-456"}))

        ' Binds to the server's directory through domain 9 directly, bypassing the service, to
        ' check which password the account really takes.
        Dim directory As New ActiveDirectory.HostedDirectory(New RendaVik.TalriRel.DBCore.Exchange2007.Standalone.ADDomain("9"))
        ' The user's object sits in the unit's OU under the common name max.
        Dim path = "LDAP://CN=max,OU=contosolabs601,DC=hosted,DC=example"
        Assert.NotNull(directory.Bind(path, "max@labs.contoso.example", "Second-Pass-456", False))
        Assert.Null(directory.Bind(path, "max@labs.contoso.example", "First-Pass-123", False))
        ' The unit cannot be removed while it still holds a user; once max is removed, it can be.
        Assert.Equal(ResponseCodes.OperationNotAllowed, _panel.Service().RemoveOrganizationalUnit(unit.OrganizationId).ResponseCode)
        Ok(_panel.Service().RemoveUser(user.UserId))
        Ok(_panel.Service().RemoveOrganizationalUnit(unit.OrganizationId))
    End Sub
End Class
