Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.DataModels.OCS
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit

''' <summary>
''' Skype for Business through TalriRelService as the panel calls it (a request with a session and the API
''' user's MPHeader, company 1): its users, phone groups and numbers, SIP domains, policies, resources and
''' DIDs; the Skype4B server is the remote agent stand-in.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class LyncTests
    Implements IClassFixture(Of LyncFixture)

    ''' <summary>
    ''' This is the default password for User; the bulk test passes "short" instead so that one of
    ''' its two users fails.
    ''' </summary>
    Private Const Password = "Str0ng!Passw0rd-1"
    Private ReadOnly _lync As LyncFixture

    ''' <summary>
    ''' IClassFixture shares one LyncFixture, with its database and agent, across this class's
    ''' tests, so each test makes its own subscription and uses its own phone numbers to keep clear
    ''' of the others' data.
    ''' </summary>
    Public Sub New(lync As LyncFixture)
        _lync = lync
    End Sub

    ''' <summary>
    ''' Every number is given country 1, area "20" and type "Geographic", the same values the
    ''' free-pool queries in the first test look up.
    ''' </summary>
    Private Shared Function Numbers(ParamArray texts As String()) As List(Of OCSPhoneNumber)
        Return texts.Select(Function(t) New OCSPhoneNumber With {.PhoneNumber = t, .CountryId = 1, .Area = "20", .NumberType = "Geographic"}).ToList()
    End Function

    Private Function Customer(subscription As Integer) As Integer
        Return _lync.Scalar("SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @p0", subscription)
    End Function

    ''' <summary>A phone group of the subscription's customer with the numbers, put in the provider's pool first.</summary>
    Private Function GroupWith(subscription As Integer, ParamArray texts As String()) As Integer
        ' The steps must run in this order: a number has to be in the provider's pool before it
        ' can join a group. The new group's id is read back through the customer, and every step
        ' is asserted so a failure shows which one broke.
        Assert.True(_lync.Service().AddPhoneNumbersToAvailablePool(Numbers(texts)).ResponseStatus)
        Assert.True(_lync.Service().AddLyncPhoneGroup(New PhoneGroup With {.CustomerId = Customer(subscription), .PhoneGroupName = "Main"}).ResponseStatus)
        Dim group = _lync.Service().GetLyncPhoneGroup(Customer(subscription)).PhoneGroupId
        Assert.True(_lync.Service().AddLyncPhoneNumbers(group, Numbers(texts)).ResponseStatus)
        Return group
    End Function

    Private Shared Function User(name As String, Optional number As String = "", Optional password As String = Password) As LyncUser
        Return New LyncUser With {.SIPAddress = name, .FirstName = name, .LastName = "Lee", .Password = password, .PhoneNumber = number}
    End Function

    <Fact>
    Public Sub PhoneNumbersGoFromThePoolToAPhoneGroupAndAreListed()
        Dim group = GroupWith(_lync.NewSubscription(), "+31 20 555-0101", "+31205550102")
        ' Spaces and dashes are removed on the way in, so "+31 20 555-0101" is stored and listed
        ' as "+31205550101".
        Assert.Equal({"+31205550101", "+31205550102"}, _lync.Service().GetLyncPhoneNumbers(group).Select(Function(n) n.PhoneNumber))
        Assert.Equal(2, _lync.Service().GetLyncPhoneGroups().Single(Function(g) g.PhoneGroupId = group).NumberCount)
        ' A number that is in a group no longer appears in the provider's free pool.
        Assert.DoesNotContain(_lync.Service().GetFreePhoneNumbersFromProviderPool(1, "20", "geographic"), Function(n) n.PhoneNumber = "+31205550101")

        Assert.True(_lync.Service().DeleteLyncPhoneGroup(group).ResponseStatus)
        ' Deleting the group puts its numbers back into the free pool.
        Assert.Contains(_lync.Service().GetFreePhoneNumbersFromProviderPool(1, "20", "geographic"), Function(n) n.PhoneNumber = "+31205550101")
    End Sub

    <Fact>
    Public Sub NumberAssignedAlreadyAndGroupOfAnotherCompanyAreRefused()
        GroupWith(_lync.NewSubscription(), "+31205550201")
        Dim other = GroupWith(_lync.NewSubscription(), "+31205550202")
        ' The number already belongs to the first subscription's group, so adding it to a second
        ' group is refused with InvalidGroupId.
        Dim taken = _lync.Service().AddLyncPhoneNumbers(other, Numbers("+31205550201"))
        Assert.Equal(ResponseCodes.InvalidGroupId, taken.ResponseCode)
        Assert.StartsWith("The number +31205550201 is assigned to another phone group already.", taken.ResponseMessage)
        ' A number that is in a phone group cannot be removed from the provider's pool.
        Assert.Equal(ResponseCodes.GeneralFailure, _lync.Service().DeletePhoneNumbersFromProviderPool(Numbers("+31205550202")).ResponseCode)

        ' Moving the group to company 2 directly in the database makes it foreign to the API user
        ' of company 1, and both deletes must then return the same code and message.
        _lync.Execute("UPDATE HB_tblOCSPhoneGroups SET CompanyId = 2 WHERE PhoneGroupId = @p0", other)
        For Each refused In {_lync.Service().DeleteLyncPhoneNumbers(other, Numbers("+31205550202")), _lync.Service().DeleteLyncPhoneGroup(other)}
            Assert.Equal({ResponseCodes.InvalidGroupId.ToString(), "Invalid phone group, record does not belong to current company."}, {refused.ResponseCode.ToString(), refused.ResponseMessage})
        Next
        ' a refused change is not audited as done
        Assert.Equal(0, _lync.Scalar("SELECT COUNT(*) FROM HB_tblAuditLog WHERE Title LIKE 'Delete%successfully%' AND Data LIKE @p0", "%PhoneGroupId=" & other & ",%"))
        ' For a foreign group, reading the numbers throws instead of returning a refusal response.
        Assert.Throws(Of Exception)(Function() _lync.Service().GetLyncPhoneNumbers(other))
        ' The refused delete left the number row in its group.
        Assert.Equal(1, _lync.Scalar("SELECT COUNT(*) FROM HB_tblOCSPhoneNumbers WHERE PhoneGroupId = @p0", other))
    End Sub

    <Fact>
    Public Sub SIPDomainsAreAddedMadeDefaultAndDeleted()
        Dim subscription = _lync.NewSubscription()
        ' The domain name is stored in lower case, and True makes it the default.
        Assert.True(_lync.Service().AddSIPDomain(subscription, "Second.Example.TEST", True).ResponseStatus)
        Assert.Equal({"second.example.test", LyncFixture.Domain(subscription)}, _lync.Service().GetSIPDomains(subscription))
        ' The default SIP domain cannot be deleted. Once the original domain is made default
        ' again, the delete goes through and also removes the domain from the agent.
        Assert.False(_lync.Service().DeleteSIPDomain(subscription, "second.example.test").ResponseStatus)

        Assert.True(_lync.Service().SetDefaultSIPDomain(subscription, LyncFixture.Domain(subscription)).ResponseStatus)
        Assert.True(_lync.Service().DeleteSIPDomain(subscription, "second.example.test").ResponseStatus)
        Assert.Equal({LyncFixture.Domain(subscription)}, _lync.Service().GetSIPDomains(subscription))
        Assert.Null(_lync.Agent.FindObject("sipdomain", "second.example.test"))
    End Sub

    <Fact>
    Public Sub UserIsAddedWithANumberAndReadBack()
        Dim subscription = _lync.NewSubscription()
        GroupWith(subscription, "+31205550301")
        ' The names come from the package and the "Voice pack" add-on that NewSubscription sells.
        Assert.Equal({"Skype Basic", "Voice pack"}, _lync.Service().GetLyncPackageAndAddonsForNewUserAssignment(subscription).Select(Function(p) p.Name))
        Dim added = _lync.Service().AddLyncUser(subscription, User("ann", "+31205550301"))
        Assert.True(added.ResponseStatus, added.ResponseMessage)

        ' AssociatedKey carries the new user's id. The display name is the first and last name,
        ' and the password always comes back empty.
        Dim ann = _lync.Service().GetLyncUser(subscription, CInt(added.AssociatedKey))
        Assert.Equal({"ann@" & LyncFixture.Domain(subscription), "ann Lee", "+31205550301", ""}, {ann.SIPAddress, ann.DisplayName, ann.PhoneNumber, ann.Password})
        Assert.True(ann.EnterpriseVoiceEnabled)
        ' The user added with a number reads back as Enterprise Voice enabled, and the agent's
        ' csuser gets lineUri "tel:" followed by the number.
        Assert.Equal("tel:+31205550301", RemoteServerClient.TextOf(_lync.Agent.FindObject("csuser", ann.SIPAddress), "lineUri"))
        ' A number that is held by one user is refused for another user with InvalidLogic.
        Dim again = _lync.Service().AddLyncUser(subscription, User("bob", "+31205550301"))
        Assert.Equal(ResponseCodes.InvalidLogic, again.ResponseCode)
        Assert.Contains("assigned to another user", again.ResponseMessage)
        Assert.True(_lync.Service().SetLyncUserPassword(subscription, New LyncUser With {.LyncUserId = ann.LyncUserId, .Password = "An0ther!Passw0rd"}).ResponseStatus)
        ' The agent's csuser shows the password change.
        Assert.Equal("An0ther!Passw0rd", RemoteServerClient.TextOf(_lync.Agent.FindObject("csuser", ann.SIPAddress), "password"))

        Assert.True(_lync.Service().DeleteLyncUser(subscription, ann.LyncUserId).ResponseStatus)
        Assert.Null(_lync.Agent.FindObject("csuser", ann.SIPAddress))
        ' Deleting the user removes it from the agent and frees its number, which is then the only
        ' number this subscription can assign.
        Assert.Equal("+31205550301", _lync.Service().GetLyncPhoneNumbersForAssignment(subscription).Single().PhoneNumber)
    End Sub

    <Fact>
    Public Sub BulkAddIsAJobWhoseStatusNamesWhatFailed()
        Dim subscription = _lync.NewSubscription()
        ' The call only queues a job and reports success even though one user will fail;
        ' AssociatedKey is the job's id.
        Dim bulk = _lync.Service().AddLyncBulkUsers(subscription, New List(Of LyncUser) From {User("cy"), User("cat", password:="short")})
        Assert.True(bulk.ResponseStatus)

        Dim status = _lync.Service().GetJobStatus(subscription, bulk.AssociatedKey)
        ' The status gives done and failed counts out of the total, followed by the name of each
        ' failed user and its error; only the user that was created is listed.
        Assert.StartsWith("Operation was successfull. Job Status: Failed: 1 of 2 done. 1 failed: cat: ", status.ResponseMessage)
        Assert.Equal({"cy@" & LyncFixture.Domain(subscription)}, _lync.Service().GetLyncUsers(subscription).Select(Function(u) u.SIPAddress))
        ' A job looked up under another subscription gives InvalidValue, so a job's status is tied
        ' to its subscription.
        Assert.Equal(ResponseCodes.InvalidValue, _lync.Service().GetJobStatus(_lync.NewSubscription(), bulk.AssociatedKey).ResponseCode)
    End Sub

    <Fact>
    Public Sub PoliciesAreReadBackAndGivenToTheUsers()
        Dim subscription = _lync.NewSubscription()
        _lync.Agent.PutObject("cspolicy", "ConferencingPolicy/Gold", Nothing)
        _lync.Agent.PutObject("cspolicy", "VoicePolicy/International", Nothing)
        Dim id = CInt(_lync.Service().AddLyncUser(subscription, User("dee")).AssociatedKey)
        Dim addon = _lync.Service().GetLyncSoldAddons(subscription).Single().SoldAddonId

        Assert.True(_lync.Service().SetLyncSubscriptionPolicies(subscription, New Policies With {.ConferencingPolicy = "Gold"}).ResponseStatus)
        Assert.True(_lync.Service().SetLyncSoldAddonPolicies(subscription, addon, New Policies With {.VoicePolicy = "International"}).ResponseStatus)
        Assert.Equal("Gold", _lync.Service().GetLyncSubscriptionPolicies(subscription).ConferencingPolicy)
        Assert.Equal("International", _lync.Service().GetLyncAddonPolicies(subscription, addon).VoicePolicy)
        Dim dee = _lync.Service().GetLyncUser(subscription, id)
        ' The user was added before the subscription policy was set, yet reads back with Gold. The
        ' add-on's voice policy only applies once the add-on is on the user, through EditLyncUser.
        Assert.Equal({"Gold", ""}, {dee.Policies.ConferencingPolicy, dee.Policies.VoicePolicy})
        dee.SoldAddonIds.Add(addon)
        Assert.True(_lync.Service().EditLyncUser(subscription, dee).ResponseStatus)
        Assert.Equal("International", _lync.Service().GetLyncUser(subscription, id).Policies.VoicePolicy)
        Assert.Equal(ResponseCodes.InvalidParameter, _lync.Service().SetLyncSubscriptionPolicies(subscription, New Policies With {.ClientPolicy = "Unknown"}).ResponseCode)
    End Sub

    <Fact>
    Public Sub ResourcesAndDIDsOfASubscription()
        ' users:=1 sets resource 800 to 1, so the second add is refused with a message that names
        ' the limit.
        Dim subscription = _lync.NewSubscription(users:=1)
        _lync.Service().AddLyncUser(subscription, User("eve"))
        Assert.Contains("the 1 users it may have", _lync.Service().AddLyncUser(subscription, User("fay")).ResponseMessage)
        ' Quantity 0 is refused and 3 is accepted; the read-back gives Quantity 3 and Used 1, the
        ' one user eve.
        Assert.Equal(ResponseCodes.InvalidParameter, _lync.Service().SetLyncSubscriptionResources(subscription, {New ResourceInfo With {.ResourceId = 800, .Quantity = 0}}.ToList()).ResponseCode)
        Assert.True(_lync.Service().SetLyncSubscriptionResources(subscription, {New ResourceInfo With {.ResourceId = 800, .Quantity = 3}}.ToList()).ResponseStatus)
        Assert.Equal({3, 1}, _lync.Service().GetLyncSubscriptionResources(subscription).Where(Function(r) r.ResourceId = 800).Select(Function(r) {r.Quantity, r.Used}).Single())
        Dim addon = _lync.Service().GetLyncSoldAddons(subscription).Single().SoldAddonId
        ' This raises the add-on's resource 801 from the 2 that NewSubscription gives it to 4.
        Assert.True(_lync.Service().SetLyncSoldAddonResources(subscription, addon, {New ResourceInfo With {.ResourceId = 801, .Quantity = 4}}.ToList()).ResponseStatus)
        Assert.Equal(4, _lync.Service().GetLyncAddonResources(subscription, addon).Single().Quantity)

        Assert.True(_lync.Service().SetLyncSubscriptionDIDSpecification(subscription, {New DIDSet With {.CountryId = 1, .Area = "20", .Quantity = 5}}.ToList()).ResponseStatus)
        Assert.Equal(5, _lync.Service().GetLyncSubscriptionDIDSpecification(subscription).Single().Quantity)
        ' The DID specification set on the subscription does not show up on its add-on, so the two
        ' are stored separately.
        Assert.Empty(_lync.Service().GetLyncAddonDIDSpecification(subscription, addon))
    End Sub

End Class
