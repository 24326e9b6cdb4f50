Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.TalriRel.DataModels.OCS
Imports RendaVik.TalriRel.RemoteServer
Imports Xunit

''' <summary>
''' Jobs A18, A19 and A20: Skype4B users, phone groups and numbers, policies and resources,
''' through the classes the web methods call (LyncManagement, PhoneGroup) in a request of
''' company 1; the Skype4B server is the remote agent stand-in.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class LyncTests
    Implements IClassFixture(Of LyncFixture)

    Private Const Password = "Str0ng!Passw0rd-1"
    Private ReadOnly _lync As LyncFixture
    Private ReadOnly _request As New WebRequest()

    Public Sub New(lync As LyncFixture)
        _lync = lync
    End Sub

    Private Shared Function Numbers(ParamArray texts As String()) As List(Of OCSPhoneNumber)
        Return texts.Select(Function(t) New OCSPhoneNumber With {.PhoneNumber = t, .CountryId = 1, .Area = "20", .NumberType = "Geographic"}).ToList()
    End Function

    ''' <summary>A phone group of the subscription's customer with the numbers, put in the provider's pool first.</summary>
    Private Function GroupWith(subscription As Integer, ParamArray texts As String()) As Integer
        PhoneGroup.AddPhoneNumbersToAvailablePool(Numbers(texts))
        Dim group As New PhoneGroup With {.CustomerId = _lync.Scalar("SELECT CustomerId FROM HB_tblSubscriptions WHERE Id = @p0", subscription), .PhoneGroupName = "Main"}
        PhoneGroup.AddPhoneGroup(group, 1)
        PhoneGroup.AddPhoneNumbers(group.PhoneGroupId, Numbers(texts))
        Return group.PhoneGroupId
    End Function

    Private Shared Function User(name As String, Optional number As String = "", Optional password As String = Password) As LyncUser
        Return New LyncUser With {.SIPAddress = name, .FirstName = name, .LastName = "Lee", .Password = password, .PhoneNumber = number}
    End Function

    <Fact>
    Public Sub PhoneNumbersGoFromThePoolToAPhoneGroupAndAreListed()
        Dim group = GroupWith(_lync.NewSubscription(), "+31 20 555-0101", "+31205550102")
        Assert.Equal({"+31205550101", "+31205550102"}, PhoneGroup.GetPhoneNumbers(group).Select(Function(n) n.PhoneNumber))
        Assert.Equal(2, PhoneGroup.GetPhoneGroups(1).Single(Function(g) g.PhoneGroupId = group).NumberCount)
        Assert.DoesNotContain(PhoneGroup.GetFreePhoneNumbersFromProviderPool(1, "20", "geographic"), Function(n) n.PhoneNumber = "+31205550101")

        PhoneGroup.DeletePhoneGroup(group)
        Assert.Contains(PhoneGroup.GetFreePhoneNumbersFromProviderPool(1, "20", "geographic"), Function(n) n.PhoneNumber = "+31205550101")
    End Sub

    <Fact>
    Public Sub NumberAssignedAlreadyIsRefused()
        GroupWith(_lync.NewSubscription(), "+31205550201")
        Dim other = GroupWith(_lync.NewSubscription(), "+31205550202")
        Assert.Contains("assigned to another phone group", Assert.Throws(Of ArgumentException)(Sub() PhoneGroup.AddPhoneNumbers(other, Numbers("+31205550201"))).Message)
        Assert.Throws(Of InvalidOperationException)(Sub() PhoneGroup.DeletePhoneNumbersFromAvailablePool(Numbers("+31205550202")))
        Assert.Contains("exists already", Assert.Throws(Of ArgumentException)(Sub() PhoneGroup.AddPhoneNumbersToAvailablePool(Numbers("+31205550202"))).Message)
    End Sub

    <Fact>
    Public Sub UserIsAddedWithANumberAndReadBack()
        Dim subscription = _lync.NewSubscription()
        GroupWith(subscription, "+31205550301")
        Dim lync As New LyncManagement(1, subscription)
        Dim id = lync.AddLyncUser(User("ann", "+31205550301"))

        Dim added = lync.GetUser(id)
        Assert.Equal({"ann@" & LyncFixture.Domain(subscription), "ann Lee", "+31205550301", ""}, {added.SIPAddress, added.DisplayName, added.PhoneNumber, added.Password})
        Assert.True(added.EnterpriseVoiceEnabled)
        Assert.Equal("tel:+31205550301", RemoteServerClient.TextOf(_lync.Agent.FindObject("csuser", added.SIPAddress), "lineUri"))
        Assert.Contains("assigned to another user", Assert.Throws(Of ArgumentException)(Function() lync.AddLyncUser(User("bob", "+31205550301"))).Message)

        lync.RemoveLyncUser(id)
        Assert.Null(_lync.Agent.FindObject("csuser", added.SIPAddress))
        Assert.Equal("+31205550301", lync.GetPhoneNumbersForAssignment().Single().PhoneNumber)
    End Sub

    <Fact>
    Public Sub BulkAddIsAJobWhoseStatusNamesWhatFailed()
        Dim subscription = _lync.NewSubscription()
        Dim lync As New LyncManagement(1, subscription)
        Dim job = lync.AddBulkLyncUser(New List(Of LyncUser) From {User("cy"), User("cat", password:="short")})

        Assert.StartsWith("Failed: 1 of 2 done. 1 failed: cat: ", lync.GetJobStatus(job))
        Assert.Equal({"cy@" & LyncFixture.Domain(subscription)}, lync.GetUsers().Select(Function(u) u.SIPAddress))
        Assert.Throws(Of ArgumentException)(Function() New LyncManagement(1, _lync.NewSubscription()).GetJobStatus(job))
    End Sub

    <Fact>
    Public Sub PoliciesAreReadBackAndGivenToTheUsers()
        Dim subscription = _lync.NewSubscription()
        _lync.Agent.PutObject("cspolicy", "ConferencingPolicy/Gold", Nothing)
        _lync.Agent.PutObject("cspolicy", "VoicePolicy/International", Nothing)
        Dim lync As New LyncManagement(1, subscription)
        Dim id = lync.AddLyncUser(User("dee"))
        Dim addon = lync.GetSoldAddons().Single().SoldAddonId

        lync.SetSubscriptionPolicies(New Policies With {.ConferencingPolicy = "Gold"})
        lync.SetSoldAddonPolicies(addon, New Policies With {.VoicePolicy = "International"})
        Assert.Equal("Gold", lync.GetSubscriptionPolicies().ConferencingPolicy)
        Assert.Equal("International", lync.GetAddonPolicies(addon).VoicePolicy)
        Dim dee = lync.GetUser(id)
        Assert.Equal({"Gold", ""}, {dee.Policies.ConferencingPolicy, dee.Policies.VoicePolicy})
        dee.SoldAddonIds.Add(addon)
        lync.EditLyncUser(dee)
        Assert.Equal({"Gold", "International"}, {lync.GetUser(id).Policies.ConferencingPolicy, lync.GetUser(id).Policies.VoicePolicy})
        Assert.Throws(Of ArgumentException)(Sub() lync.SetSubscriptionPolicies(New Policies With {.ClientPolicy = "Unknown"}))
    End Sub

    <Fact>
    Public Sub ResourcesBoundTheUsers()
        Dim subscription = _lync.NewSubscription(users:=1)
        Dim lync As New LyncManagement(1, subscription)
        lync.AddLyncUser(User("eve"))
        Assert.Contains("the 1 users it may have", Assert.Throws(Of InvalidOperationException)(Function() lync.AddLyncUser(User("fay"))).Message)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() lync.SetSubscriptionResources({New ResourceInfo With {.ResourceId = 800, .Quantity = 0}}.ToList()))
        lync.SetSubscriptionResources({New ResourceInfo With {.ResourceId = 800, .Quantity = 3}}.ToList())
        Assert.Equal({3, 1}, lync.GetSubscriptionResources().Where(Function(r) r.ResourceId = 800).Select(Function(r) {r.Quantity, r.Used}).Single())
    End Sub

End Class
