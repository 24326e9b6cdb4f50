Imports System.Net
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports ServiceActions = RendaVik.TalriRel.BusinessObjects.Hosting.Constants.ServiceActions
Imports Xunit

''' <summary>
''' WHMCS services through TalriRelService as a WHMCS module calls them: add-ons subscribed to a WHMCS service and
''' cancelled or deleted, a service suspended and terminated (its MimeCast account deleted at the MimeCast API's
''' stand-in), a WHMCS user's password reset and the user deleted; customer WHMCS client 511 of company 1.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class WhmcsServiceTests
    Implements IClassFixture(Of WhmcsFixture)

    Private ReadOnly _db As WhmcsFixture
    ''' <summary>
    ''' Shared, so the WHMCS client 511 customer is created only once across all instances; 0 means
    ''' it has not been created yet.
    ''' </summary>
    Private Shared _customerId As Integer

    Public Sub New(db As WhmcsFixture)
        _db = db
        If _customerId = 0 Then _customerId = NewCustomer(511, "walt@example.test")
    End Sub

    ''' <summary>
    ''' Creates a customer through the service call itself and returns AssociatedKey as its id. A
    ''' failed create fails the calling test at once.
    ''' </summary>
    Private Function NewCustomer(whmcsUserId As Integer, login As String) As Integer
        Dim created = _db.Service().CreateCustomer(New RendaVik.TalriRel.BusinessObjects.Customer With {.FirstName = "Walt", .LastName = "Hm", .PassportLogin = login,
                                                    .PassportPassword = "Pw-walt1", .WHMCS_UserId = whmcsUserId, .Country = New RendaVik.TalriRel.BusinessObjects.CountryInfo With {.CountryISOCode = "NL"}})
        Assert.True(created.ResponseStatus, created.ResponseMessage)
        Return CInt(created.AssociatedKey)
    End Function

    ''' <summary>A web-hosting subscription of the customer that WHMCS service whmcsId of company stands for.</summary>
    Private Function MappedSubscription(whmcsId As Integer, Optional company As Integer = 1) As Integer
        ' Inserts a type 1 subscription for the shared customer in the given company. MAX(Id) then
        ' picks it back up, which relies on no other insert running in between; classes in one
        ' xUnit collection do not run in parallel.
        _db.Execute("INSERT INTO HB_tblSubscriptions (PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (1, @p0, @p1, N'Web')", _customerId, company)
        Dim id = CInt(_db.Scalar("SELECT MAX(Id) FROM HB_tblSubscriptions"))
        ' Mapping type 1 ties the WHMCS service id to that subscription in that company.
        _db.Execute("INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId) VALUES (@p0, @p1, @p2, 1)", company, whmcsId, id)
        Return id
    End Function

    Private Function AddOnCancelled(soldAddOnId As Integer) As Boolean
        Return CBool(_db.Scalar("SELECT IsCancelled FROM HB_tblSoldAddOns WHERE SoldAddOnId = @p0", soldAddOnId))
    End Function

    <Fact>
    Public Sub AWHMCSAddOnIsSubscribedToItsServiceThenCancelledOrDeleted()
        ' Gives add-on type 1 the WHMCS add-on id 31, so that add-on "31" can be resolved.
        _db.Execute("UPDATE HB_tblAddOnTypes SET WHMCS_AddOnId = 31 WHERE AddOnTypeId = 1")
        Dim subscription = MappedSubscription(9101)
        ' The arguments are (WHMCS add-on id 7001, WHMCS user 511, parent WHMCS service 9101,
        ' WHMCS add-on 31).
        Dim subscribed = _db.Service().SubscribeWHMCSAddOn("7001", "511", "9101", "31")
        Assert.True(subscribed.ResponseStatus, subscribed.ResponseMessage)
        Dim sold = CInt(subscribed.AssociatedKey)
        ' The sold add-on hangs off the subscription that service 9101 is mapped to.
        Assert.Equal(subscription, CInt(_db.Scalar("SELECT AccountId FROM HB_tblSoldAddOns WHERE SoldAddOnId = @p0", sold)))
        ' The add-on's own WHMCS id 7001 is mapped to the sold add-on under hosting type 15.
        Assert.Equal(sold, CInt(_db.Scalar("SELECT MPHostingId FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = 7001 AND MPHostingTypeId = 15")))

        ' A different WHMCS user, 512, cannot cancel it, and the add-on stays active.
        Assert.Equal(ResponseCodes.TalriRelAccountNotFound, _db.Service().CancelWHMCSAddOn("7001", "512", "9101", "31").ResponseCode)
        Assert.False(AddOnCancelled(sold))
        Dim cancelled = _db.Service().CancelWHMCSAddOn("7001", "511", "9101", "31")
        Assert.True(cancelled.ResponseStatus, cancelled.ResponseMessage)
        Assert.True(AddOnCancelled(sold))
        ' AssociatedKey of a cancel is the queue row's id; the row queues a Cancel for the sold
        ' add-on with type 15.
        Assert.Equal("Cancel", _db.Scalar("SELECT Action FROM HB_tblServiceQueue WHERE QueueId = @p0 AND AccountId = @p1 AND PackageTypeId = 15", CInt(cancelled.AssociatedKey), sold))
        ' Cancelling an add-on that is already cancelled fails.
        Assert.False(_db.Service().CancelWHMCSAddOn("7001", "511", "9101", "31").ResponseStatus)

        Dim other = CInt(_db.Service().SubscribeWHMCSAddOn("7002", "511", "9101", "31").AssociatedKey)
        ' Deletion needs only the add-on's WHMCS id and leaves the sold add-on marked cancelled.
        ' An unmapped id such as 7999 gives DataNotFound.
        Assert.True(_db.Service().DeleteWHMCSAddOn("7002").ResponseStatus)
        Assert.True(AddOnCancelled(other))
        Assert.Equal(ResponseCodes.DataNotFound, _db.Service().DeleteWHMCSAddOn("7999").ResponseCode)
    End Sub

    <Fact>
    Public Sub AnAddOnIsRefusedForAnotherUserAnUnknownAddOnOrAServiceOfAnotherCompany()
        MappedSubscription(9111)
        MappedSubscription(9112, company:=2)
        ' An unknown user, an unknown add-on 99 and a service mapped in company 2 all give the
        ' same code.
        Assert.Equal(ResponseCodes.TalriRelAccountNotFound, _db.Service().SubscribeWHMCSAddOn("7011", "512", "9111", "31").ResponseCode)
        Assert.Equal(ResponseCodes.TalriRelAccountNotFound, _db.Service().SubscribeWHMCSAddOn("7011", "511", "9111", "99").ResponseCode)
        Assert.Equal(ResponseCodes.TalriRelAccountNotFound, _db.Service().SubscribeWHMCSAddOn("7011", "511", "9112", "31").ResponseCode)
        ' None of the three refusals left a mapping behind.
        Assert.Equal(0, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = 7011")))
        ' With a wrong password this call throws rather than returning a failed response.
        Assert.Throws(Of AuthenticationException)(Function() _db.Service(password:="wrong").SubscribeWHMCSAddOn("7011", "511", "9111", "31"))
    End Sub

    <Fact>
    Public Sub AWHMCSServiceIsSuspendedThenTerminatedWithItsMimeCastAccount()
        Dim subscription = MappedSubscription(9201)
        ' A mail-security account of the shared customer, on domain walt.test, with 5 users.
        Dim account As New RendaVik.TalriRel.DBCore.MimeCastAccount With {.CompanyId = 1, .CustomerId = _customerId, .UserName = "Walt Hm",
            .PrimaryDomainName = "walt.test", .Password = "Mc-Pass1", .NumberOfUsers = 5, .PackagesIds = "12,15"}
        ' SaveUpdateAccount(True, …) returns text, and the absence of "errors" in it is taken as
        ' success.
        Dim saved = account.SaveUpdateAccount(True, RendaVik.TalriRel.DBCore.SystemSettings.GetSystemAuditAccount(_customerId, 1))
        Assert.DoesNotContain("errors", saved)
        ' After the save, the account must exist at the mail-security API.
        Assert.Equal(HttpStatusCode.OK, MimeCastAccountStatus(account.AccountCode))

        Assert.True(_db.Service().UpdateWHMCSAccount("9201", ServiceActions.Suspend, Nothing, "walt.test").ResponseStatus)
        Assert.True(CBool(_db.Scalar("SELECT IsSuspended FROM HB_tblSubscriptions WHERE Id = @p0", subscription)))

        ' Termination cancels the subscription, deletes the remote account so it answers 404,
        ' marks the local row deleted and removes the WHMCS mapping.
        Dim terminated = _db.Service().UpdateWHMCSAccount("9201", ServiceActions.Terminate, Nothing, "walt.test")
        Assert.True(terminated.ResponseStatus, terminated.ResponseMessage)
        Assert.True(CBool(_db.Scalar("SELECT IsCancelled FROM HB_tblSubscriptions WHERE Id = @p0", subscription)))
        Assert.Equal(HttpStatusCode.NotFound, MimeCastAccountStatus(account.AccountCode))
        Assert.True(CBool(_db.Scalar("SELECT IsDeleted FROM HB_tblMimeCastAccounts WHERE AccountId = @p0", account.AccountId)))
        Assert.Equal(0, CInt(_db.Scalar("SELECT COUNT(*) FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = 9201")))

        Dim again = _db.Service().UpdateWHMCSAccount("9201", ServiceActions.Suspend, Nothing, "walt.test")
        ' Once the mapping is gone, the same service id is answered with DuplicateEntry.
        Assert.Equal(ResponseCodes.DuplicateEntry, again.ResponseCode)
        MappedSubscription(9202, company:=2)
        ' A service mapped only in company 2 cannot be suspended by the company 1 caller.
        Assert.False(_db.Service().UpdateWHMCSAccount("9202", ServiceActions.Suspend, Nothing, "").ResponseStatus)
    End Sub

    ''' <summary>The status the MimeCast stand-in answers a look-up of the account with.</summary>
    Private Function MimeCastAccountStatus(code As String) As HttpStatusCode
        ' Posts a JSON body holding the account code to get-account on the fixture's local port. A
        ' completed request means OK, and a WebException that carries a response gives that
        ' response's status. A WebException with no response, such as a refused connection,
        ' propagates.
        Using client As New WebClient()
            client.Headers(HttpRequestHeader.Authorization) = "MC talrirel-access:talrirel-secret"
            Try
                client.UploadString($"http://127.0.0.1:{_db.MimeCast.Port}/api/account/get-account", "{""data"": [{""accountCode"": """ & code & """}]}")
                Return HttpStatusCode.OK
            Catch ex As WebException When ex.Response IsNot Nothing
                Return CType(ex.Response, HttpWebResponse).StatusCode
            End Try
        End Using
    End Function

    <Fact>
    Public Sub AWHMCSUsersPasswordIsResetAndTheUserDeletedOnlyInTheCallersCompany()
        Dim customer = NewCustomer(521, "wanda@example.test")
        ' The new password must be stored exactly as Encrypt gives it, so the encryption must
        ' return the same output for the same input.
        Assert.True(_db.Service().ResetWHMCSUserPassword("521", "New-Pass9").ResponseStatus)
        Assert.Equal(RendaVik.TalriRel.Utility.Utility.Encrypt("New-Pass9"), _db.Scalar("SELECT PassportPassword FROM HB_tblCustomers WHERE CustomerId = @p0", customer))

        _db.Execute("INSERT INTO HB_tblCustomers (CompanyId, FirstName, LastName, WHMCS_UserId) VALUES (2, N'Other', N'Company', 522)")
        ' WHMCS user 522 exists only in company 2, so the caller's company cannot reset or delete
        ' it. User 999 does not exist anywhere.
        Assert.Equal(ResponseCodes.DataNotFound, _db.Service().ResetWHMCSUserPassword("522", "New-Pass9").ResponseCode)
        Assert.Equal(ResponseCodes.DataNotFound, _db.Service().ResetWHMCSUserPassword("999", "New-Pass9").ResponseCode)
        Assert.Equal(ResponseCodes.DataNotFound, _db.Service().DeleteWHMCSUser("522").ResponseCode)

        Assert.True(_db.Service().DeleteWHMCSUser("521").ResponseStatus)
        ' Deleting clears StillCustomer and keeps the customer row.
        Assert.False(CBool(_db.Scalar("SELECT StillCustomer FROM HB_tblCustomers WHERE CustomerId = @p0", customer)))
        ' With a wrong password this call throws rather than returning a failed response.
        Assert.Throws(Of AuthenticationException)(Function() _db.Service(password:="wrong").DeleteWHMCSUser("521"))
    End Sub
End Class
