Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit
Imports EM = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.ExchangeManagement

''' <summary>
''' Jobs A11-A17: hosted OUs and users, Exchange organisations and domains, mailboxes and their settings,
''' mail contacts and distribution groups, through the hosted Active Directory and Exchange back end and the
''' remote agent stand-in as the servers.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ExchangeTests
    Implements IClassFixture(Of ExchangeFixture)

    Private ReadOnly _panel As ExchangeFixture

    Public Sub New(panel As ExchangeFixture)
        _panel = panel
    End Sub

    Private Shared Sub Ok(response As ResponseArguments)
        Assert.True(response.ResponseStatus, response.ResponseCode.ToString() & ": " & response.ResponseMessage)
    End Sub

    <Fact>
    Public Sub OrganizationGetsDomainsChangesItsDefaultAndIsRemoved()
        Dim added = EM.AddExchangeOrganization(New EM.ExchangeOrganization With {.OrganizationName = "northwind", .DefaultDomain = "northwind.example"}, 1, 1, "audit")
        Ok(added)
        Dim org = CInt(added.AssociatedKey)
        Ok(EM.AddExchangeDomain(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "nw.example"}, 1, "audit", False, "InternalRelay"))
        Ok(EM.SetExchangeDomainAsDefault(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "nw.example"}, 1, "audit"))
        Ok(EM.RemoveExchangeDomain(New EM.ExchangeDomain With {.OrganizationId = org, .DomainName = "northwind.example"}, 1, "audit"))
        Assert.Equal({"nw.example|InternalRelay|True"}, EM.GetExchangeDomains(org, 1).Select(Function(d) $"{d.DomainName}|{d.DomainType}|{d.IsDefault}"))
        Assert.Contains(EM.GetExchangeOrganizations(1, 1), Function(o) o.OrganizationName = "northwind" AndAlso o.DefaultDomain = "nw.example")
        Assert.Equal("northwind", RemoteServerClient.TextOf(_panel.Servers().FindObject("accepteddomain", "nw.example"), "organization"))

        Ok(EM.RemoveExchangeOrganization(1, org, "audit"))
        Assert.DoesNotContain(EM.GetExchangeOrganizations(1, 1), Function(o) o.OrganizationId = org)
        Assert.Null(_panel.Servers().FindObject("exchangeorganization", "northwind"))
    End Sub

    <Fact>
    Public Sub OrganizationOfAnotherCompanyIsRefused()
        Assert.StartsWith("Authorization_Failure", Assert.Throws(Of AuthenticationException)(Function() EM.GetMailboxListing(_panel.Fabrikam, 1, "", "")).Message)
        Dim response = EM.AddMailbox(New EM.ExchangeMailbox With {.DisplayName = "X", .UserPrincipalName = "x@fabrikam.example", .Password = ExchangeFixture.Password}, _panel.Fabrikam, 1, "audit")
        Assert.Equal(Constants.ResponseCodes.Authorization_Failure, response.ResponseCode)
        Assert.Empty(EM.GetExchangeOrganizations(3, 1))
    End Sub

    <Fact>
    Public Sub TwoMailboxesAreAddedAndListedThenTheQuotaIsReached()
        _panel.AddMailbox("amy", _panel.ContosoSmall, "small.contoso.example")
        _panel.AddMailbox("ben", _panel.ContosoSmall, "small.contoso.example")
        Assert.Equal({"AMY|amy@small.contoso.example", "BEN|ben@small.contoso.example"},
                     EM.GetMailboxListing(_panel.ContosoSmall, 1, "", "").Select(Function(m) $"{m.DisplayName}|{m.PrimaryEmailAddress}"))
        Dim user = _panel.Servers().ListObjects("aduser", New JObject(New JProperty("upn", "amy@small.contoso.example"))).Single()
        Assert.Equal("User Mailbox", RemoteServerClient.TextOf(_panel.Servers().FindObject("mailbox", RemoteServerClient.TextOf(user, "id")), "recipientTypeDetails"))

        Dim third = EM.AddMailbox(New EM.ExchangeMailbox With {.DisplayName = "Cy", .UserPrincipalName = "cy@small.contoso.example", .Password = ExchangeFixture.Password}, _panel.ContosoSmall, 1, "audit")
        Assert.Equal(Constants.ResponseCodes.OrganizationQuotaReached, third.ResponseCode)
        Assert.Equal(2, EM.GetMailboxListing(_panel.ContosoSmall, 1, "", "").Count)
    End Sub

    <Fact>
    Public Sub MailboxIsDisabledByAQueuedJobThenRemoved()
        Dim upn = _panel.AddMailbox("nia")
        Dim queued = EM.DisableMailbox(_panel.Contoso, 1, upn, True, "audit")
        Ok(queued)
        Assert.False(EM.GetMailboxListing(_panel.Contoso, 1, upn, "").Single().Disabled)
        ExchangeJobHandler.ProcessJobs(queued.AssociatedKey, True)
        Assert.Equal(CInt(RendaVik.TalriRel.DBCore.Constants.GroupOperationStatus.Completed), CInt(RendaVik.TalriRel.DBCore.Exchange2007.Standalone.GetJob(queued.AssociatedKey).Rows(0)("StatusId")))
        Assert.True(EM.GetMailboxListing(_panel.Contoso, 1, upn, "").Single().Disabled)

        Ok(EM.RemoveMailbox(_panel.Contoso, 1, upn, False, "audit"))
        Assert.Empty(EM.GetMailboxListing(_panel.Contoso, 1, upn, ""))
        Assert.Empty(_panel.Servers().ListObjects("mailbox", New JObject(New JProperty("userPrincipalName", upn))))
    End Sub

    <Fact>
    Public Sub GeneralSettingsAreSetAndRead()
        Dim upn = _panel.AddMailbox("dora")
        Ok(EM.UpdateMailboxGeneralSettings(_panel.Contoso, 1, upn, New EM.MailboxGeneralSettings With {
            .DisplayName = "Dora Day", .FirstName = "Dora", .LastName = "Day", .Department = "Sales", .HiddenFromAddressLists = True}, "audit"))
        Dim settings = EM.GetMailboxGeneralSettings(_panel.Contoso, 1, upn)
        Assert.Equal("Dora Day|Dora|Day|Sales|True", $"{settings.DisplayName}|{settings.FirstName}|{settings.LastName}|{settings.Department}|{settings.HiddenFromAddressLists}")
        Assert.Equal("Dora Day", EM.GetMailboxListing(_panel.Contoso, 1, upn, "").Single().DisplayName)
    End Sub

    <Fact>
    Public Sub AddressIsAddedAndMadePrimaryButNotOnAForeignDomain()
        Dim upn = _panel.AddMailbox("eve")
        Ok(EM.AddMailboxEmailAddress(_panel.Contoso, 1, upn, New EM.MailboxEmailAddress With {.EmailAddress = "sales@contoso.example"}, "audit"))
        Ok(EM.SetMailboxEmailAddressAsPrimary(_panel.Contoso, 1, upn, "sales@contoso.example", False, "audit"))
        Assert.Equal({"sales@contoso.example|True", "eve@contoso.example|False"},
                     EM.GetMailboxEmailAddresses(_panel.Contoso, 1, upn).Select(Function(a) $"{a.EmailAddress}|{a.IsPrimary}"))

        Dim foreign = EM.AddMailboxEmailAddress(_panel.Contoso, 1, upn, New EM.MailboxEmailAddress With {.EmailAddress = "eve@fabrikam.example"}, "audit")
        Assert.Equal(Constants.ResponseCodes.InvalidInput, foreign.ResponseCode)
        Assert.Contains("not an accepted domain", foreign.ResponseMessage)
        Dim taken = EM.AddMailboxEmailAddress(_panel.ContosoSmall, 1, "amy@small.contoso.example", New EM.MailboxEmailAddress With {.EmailAddress = "sales@contoso.example"}, "audit")
        Assert.False(taken.ResponseStatus)
    End Sub

    <Fact>
    Public Sub SendAsIsGrantedAndReadBackAndForwardingIsSet()
        Dim owner = _panel.AddMailbox("fay")
        Dim helper = _panel.AddMailbox("gus")
        Assert.Contains(helper, EM.GetMailboxSendOptionsList(_panel.Contoso, 1, owner, "Send-As options", True))
        Ok(EM.SetMailboxSendAsSettings(_panel.Contoso, 1, owner, {helper}, "audit"))
        Assert.Equal({helper}, EM.GetMailboxSendAsSettings(_panel.Contoso, 1, owner))
        Assert.False(EM.SetMailboxSendAsSettings(_panel.Contoso, 1, owner, {"nobody@contoso.example"}, "audit").ResponseStatus)

        Ok(EM.SetMailboxForwarding(_panel.Contoso, 1, owner, New EM.Forwarding With {.ForwardingEnabled = True, .ForwardTo = helper, .DeliverToMailboxAndForward = True}, "audit"))
        Dim forwarding = EM.GetMailboxForwarding(_panel.Contoso, 1, owner)
        Assert.Equal($"True|{helper}|True", $"{forwarding.ForwardingEnabled}|{forwarding.ForwardTo}|{forwarding.DeliverToMailboxAndForward}")
        Ok(EM.SetMailboxForwarding(_panel.Contoso, 1, owner, New EM.Forwarding With {.ForwardingEnabled = False}, "audit"))
        Assert.False(EM.GetMailboxForwarding(_panel.Contoso, 1, owner).ForwardingEnabled)
    End Sub

    <Fact>
    Public Sub ArchiveIsTurnedOnAndOff()
        Dim upn = _panel.AddMailbox("hal")
        Ok(EM.SetMailboxArchiveSettings(_panel.Contoso, 1, upn, New EM.ArchiveSettings With {.ArchiveEnabled = True, .ArchiveQuotaGB = 50, .ArchiveWarningQuotaGB = 45}, "audit"))
        Dim archive = EM.GetMailboxArchiveSettings(_panel.Contoso, 1, upn)
        Assert.Equal("True|In-Place Archive - HAL|50", $"{archive.ArchiveEnabled}|{archive.ArchiveName}|{archive.ArchiveQuotaGB}")
        Ok(EM.SetMailboxArchiveSettings(_panel.Contoso, 1, upn, New EM.ArchiveSettings With {.ArchiveEnabled = False}, "audit"))
        Assert.False(EM.GetMailboxArchiveSettings(_panel.Contoso, 1, upn).ArchiveEnabled)
    End Sub

    <Fact>
    Public Sub ContactIsAddedWithItsMailFlow()
        Dim sender = _panel.AddMailbox("ivy")
        Ok(EM.AddMailContact(_panel.Contoso, 1, New EM.MailContact With {.DisplayName = "Partner Jo", .ExternalEmailAddress = "jo@partner.example",
                                                                          .OptionalInformation = New EM.ContactInformation With {.Company = "Partner"}}, False, "audit"))
        Assert.Contains(sender, EM.GetAvailableMailContactAcceptRejectList(_panel.Contoso, 1))
        Ok(EM.SetMailContactMailFlowSettings(_panel.Contoso, 1, "jo@partner.example", New EM.MailContactMailflowSettings With {.AcceptMessagesOnlyFrom = {sender}, .RequireSenderAuthentication = True}, "audit"))
        Dim flow = EM.GetMailContactMailFlowSettings(_panel.Contoso, 1, "jo@partner.example")
        Assert.Equal($"{sender}|True", String.Join(",", flow.AcceptMessagesOnlyFrom) & "|" & flow.RequireSenderAuthentication)
        Assert.Equal("Partner", EM.GetMailContactOptionalInformation(_panel.Contoso, 1, "jo@partner.example").Company)
        Assert.Equal(Constants.ResponseCodes.InvalidInput, EM.AddMailContact(_panel.Contoso, 1, New EM.MailContact With {.DisplayName = "Self", .ExternalEmailAddress = "x@contoso.example"}, False, "audit").ResponseCode)
    End Sub

    <Fact>
    Public Sub GroupIsCreatedWithMembers()
        Dim kim = _panel.AddMailbox("kim")
        Dim lou = _panel.AddMailbox("lou")
        Ok(EM.CreateGroup(_panel.Contoso, 1, New EM.DistributionList With {.DisplayName = "Team", .EmailAddress = "team@contoso.example", .Members = {kim}}, "audit"))
        Ok(EM.AddGroupMember(_panel.Contoso, 1, "team@contoso.example", lou, "audit"))
        Assert.Equal({kim, lou}, EM.GetGroupMembers(_panel.Contoso, 1, "team@contoso.example"))
        Assert.Equal({"team@contoso.example"}, EM.GetMailboxGroupMembership(_panel.Contoso, 1, lou))
        Ok(EM.RemoveGroupMember(_panel.Contoso, 1, "team@contoso.example", kim, "audit"))
        Assert.Equal({lou}, EM.GetGroupListing(_panel.Contoso, 1, "Team", "").Single().Members)
    End Sub

    <Fact>
    Public Sub OUGetsAUserWhosePasswordIsReset()
        Dim created = OrganizationalUnitDetail.CreateOrganizationalUnit(New OrganizationalUnitDetail With {.OrganizationName = "Contoso Labs", .CustomerId = 601, .UPNSuffix = "labs.contoso.example"})
        Ok(created)
        Dim unit = OrganizationalUnitDetail.GetOrganizationalUnits("Labs", 601, 1, "", "", "").Single()
        Assert.Equal("contosolabs601|LDAP://hosted.example/OU=contosolabs601,DC=hosted,DC=example", $"{unit.OUInternalName}|{unit.OULDAPURL}")
        Ok(ActiveDirectoryUser.AddUser(New ActiveDirectoryUser With {.HostedOrgId = unit.OrganizationId, .UserPrincipalName = "max@labs.contoso.example",
                                                                     .UserDisplayName = "Max", .Password = "First-Pass-123"}))
        Dim user = ActiveDirectoryUser.GetUsersList(601, unit.OrganizationId, 0).Single()
        Assert.Equal(Constants.ResponseCodes.InvalidInput, ActiveDirectoryUser.ChangePassword(New ActiveDirectoryUser With {.UserId = user.UserId, .Password = "short"}).ResponseCode)
        Ok(ActiveDirectoryUser.ChangePassword(New ActiveDirectoryUser With {.UserId = user.UserId, .Password = "Second-Pass-456"}))

        Dim directory As New ActiveDirectory.HostedDirectory(New RendaVik.TalriRel.DBCore.Exchange2007.Standalone.ADDomain("9"))
        Dim path = "LDAP://hosted.example/CN=max,OU=contosolabs601,DC=hosted,DC=example"
        Assert.NotNull(directory.Bind(path, "max@labs.contoso.example", "Second-Pass-456", False))
        Assert.Null(directory.Bind(path, "max@labs.contoso.example", "First-Pass-123", False))
        Assert.Equal(Constants.ResponseCodes.OperationNotAllowed, OrganizationalUnitDetail.RemoveOrganizationalUnit(unit.OrganizationId).ResponseCode)
        Ok(ActiveDirectoryUser.RemoveUser(user.UserId))
        Ok(OrganizationalUnitDetail.RemoveOrganizationalUnit(unit.OrganizationId))
    End Sub
End Class
