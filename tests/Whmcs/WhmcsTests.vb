Imports System.Xml
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Xunit

''' <summary>
''' The WHMCS integration through TalriRelService as a WHMCS module calls it: the key/value arrays it sends, the
''' seeded API user's MPHeader; customer WHMCS client 501 of company 1.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class WhmcsTests
    Implements IClassFixture(Of WhmcsFixture)

    Private ReadOnly _db As WhmcsFixture
    ''' <summary>
    ''' Shared id of the WHMCS client 501 customer, kept as the string AssociatedKey; Nothing means
    ''' it has not been created yet.
    ''' </summary>
    Private Shared _customerId As String

    Public Sub New(db As WhmcsFixture)
        _db = db
        If _customerId Is Nothing Then
            Dim created = _db.Service().CreateCustomer(New Customer With {.FirstName = "Wendy", .LastName = "Hm", .PassportLogin = "wendy@example.test",
                                                        .PassportPassword = "Pw-wendy1", .WHMCS_UserId = 501, .Country = New CountryInfo With {.CountryISOCode = "NL"}})
            Assert.True(created.ResponseStatus, created.ResponseMessage)
            _customerId = created.AssociatedKey
        End If
    End Sub

    ''' <summary>The key/value array a WHMCS module sends (as XmlNode()).</summary>
    Friend Shared Function Params(ParamArray pairs As String()) As XmlNode()
        Dim doc As New XmlDocument()
        Dim items As New List(Of XmlNode)
        For i = 0 To pairs.Length - 1 Step 2
            Dim item = doc.CreateElement("item")
            ' AppendChild returns the appended node, so InnerText is set on the key element
            ' itself.
            item.AppendChild(doc.CreateElement("key")).InnerText = pairs(i)
            item.AppendChild(doc.CreateElement("value")).InnerText = pairs(i + 1)
            items.Add(item)
        Next
        Return items.ToArray()
    End Function

    ''' <summary>
    ''' Every contact has the same fixed address and phone, with address2 empty. The extra pairs
    ''' come last, for example "password", "Carl-Pass1".
    ''' </summary>
    Private Shared Function Contact(userId As String, contactId As String, first As String, email As String, ParamArray extra As String()) As XmlNode()
        Return Params({"userid", userId, "contactid", contactId, "firstname", first, "lastname", "Contact", "address1", "Main St 1", "address2", "",
                       "state", "NH", "postcode", "1011AA", "city", "Amsterdam", "country", "NL", "phonenumber", "+31.201234567", "email", email}.Concat(extra).ToArray())
    End Function

    <Fact>
    Public Sub AContactIsValidatedAddedEditedGivenAPasswordAndDeleted()
        ' Nothing means the contact passed validation.
        Assert.Null(_db.Service().ValidateWHMCSContact(Contact("501", "71", "Carl", "carl@example.test")))
        Assert.True(_db.Service().AddWHMCSContact(Contact("501", "71", "Carl", "carl@example.test", "password", "Carl-Pass1")).ResponseStatus)
        ' The contact is read back by company 1 and WHMCS contact id 71, and must belong to the
        ' client 501 customer.
        Dim added = CustomerContact.GetByWHMCSId(1, 71)
        Assert.Equal(CInt(_customerId), added.CustomerId)
        Assert.Equal("NL", added.Country.CountryISOCode)

        Dim edited = _db.Service().EditWHMCSContact(Contact("501", "71", "Carla", "carla@example.test", "password", "Carla-Pass1"))
        Assert.True(edited.ResponseStatus, edited.ResponseMessage)
        Assert.Equal({"Carla", "carla@example.test"}, {CustomerContact.GetByWHMCSId(1, 71).FirstName, CustomerContact.GetByWHMCSId(1, 71).PrimaryEmail})
        ' An edit keeps the same contact row rather than replacing it.
        Assert.Equal(added.ContactId, CustomerContact.GetByWHMCSId(1, 71).ContactId)

        Assert.True(_db.Service().UpdateWHMCSContactChangePassword(Params("contactid", "71", "password", "New-Pass2")).ResponseStatus)
        ' The stored password must equal Encrypt of the new one.
        Assert.Equal(RendaVik.TalriRel.Utility.Utility.Encrypt("New-Pass2"), _db.Scalar("SELECT PassportPassword FROM HB_tblCustomerContacts WHERE WHMCSId = 71"))
        ' an edit that sends no password keeps the contact's own
        Assert.True(_db.Service().EditWHMCSContact(Contact("501", "71", "Carla", "carla@example.test")).ResponseStatus)
        ' The password is still the one set by the change-password call, not the one from the
        ' earlier edit.
        Assert.Equal(RendaVik.TalriRel.Utility.Utility.Encrypt("New-Pass2"), _db.Scalar("SELECT PassportPassword FROM HB_tblCustomerContacts WHERE WHMCSId = 71"))

        Assert.True(_db.Service().DeleteWHMCSContact(Params("contactid", "71")).ResponseStatus)
        ' Once the contact is deleted, the lookup throws.
        Assert.Throws(Of DataException)(Function() CustomerContact.GetByWHMCSId(1, 71))
    End Sub

    <Fact>
    Public Sub AContactOfAnUnknownWHMCSUserOrOfAnotherCompanyIsRefused()
        Dim unknown = _db.Service().AddWHMCSContact(Contact("999", "72", "Nobody", "nobody@example.test", "password", "Pw-nobody1"))
        Assert.False(unknown.ResponseStatus)
        ' WHMCS user 999 is unknown, which is reported as invalid credentials.
        Assert.Equal(ResponseCodes.whmcs_invalid_credentials, unknown.ResponseCode)
        Assert.Equal(ResponseCodes.whmcs_error_in_contact_search,
                     _db.Service().UpdateWHMCSContactChangePassword(Params("contactid", "72", "password", "Pw-2")).ResponseCode)
        Assert.False(_db.Service(password:="wrong").AddWHMCSContact(Contact("501", "73", "Eve", "eve@example.test")).ResponseStatus)
        ' A malformed email gives a non-null list of errors.
        Assert.NotNull(_db.Service().ValidateWHMCSContact(Contact("501", "74", "Dora", "not-an-address")))
        Assert.Equal(ResponseCodes.InvalidAPIStatus, _db.Service().EditWHMCSContact(Contact("999", "75", "Nobody", "nobody@example.test")).ResponseCode)
        ' With a wrong password, validation returns a one-element array holding the
        ' InvalidAPIStatus code's name.
        Assert.Equal({ResponseCodes.InvalidAPIStatus.ToString()}, _db.Service(password:="wrong").ValidateWHMCSContact(Contact("501", "73", "Eve", "eve@example.test")))
    End Sub

    <Fact>
    Public Sub AWHMCSServiceShowsItsVirtualMachinesAndTheirCredentialsWhereAllowed()
        ' IDENTITY_INSERT lets the VPS ids be set to 9301 and 9302, so the mapping rows below can
        ' point at them directly.
        _db.Execute("SET IDENTITY_INSERT HB_tblVPSAccounts ON; INSERT INTO HB_tblVPSAccounts (VPSId, VMName, OperatingSystem) VALUES (9301, N'vm-a', N'Ubuntu 22.04'), (9302, N'vm-b', N'Windows Server 2022'); SET IDENTITY_INSERT HB_tblVPSAccounts OFF")
        ' vm-a has details and shows its credentials; vm-b has neither. Both store an encrypted
        ' user name and password.
        _db.Execute("INSERT INTO HB_tblVPSWHMCSDetails (VPSId, Details, ShowVMCredsInWHMCS, AdministratorUserName, AdministratorPassword) VALUES (9301, N'2 vCPU', 1, @p0, @p1), (9302, N'', 0, @p0, @p1)",
                    RendaVik.TalriRel.Utility.Utility.Encrypt("root"), RendaVik.TalriRel.Utility.Utility.Encrypt("Vm-Pass1"))
        ' Services 9301 and 9302 map to their VMs as type 19. Service 9303 maps to VM 9301 but as
        ' type 16.
        _db.Execute("INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId) VALUES (1, 9301, 9301, 19), (1, 9302, 9302, 19), (1, 9303, 9301, 16)")
        ' vm-a gives its details followed by its decrypted credentials; vm-b gives only its
        ' operating system.
        Assert.Equal("{""vm-a"":""2 vCPU, admin: 'root' , password: 'Vm-Pass1' ""}", _db.Service().GetWHMCSServiceData("9301", "77", "501", ""))
        Assert.Equal("{""vm-b"":""Windows Server 2022""}", _db.Service().GetWHMCSServiceData("9302", "77", "501", ""))
        ' The type 16 mapping yields an empty JSON object even though it points at VM 9301.
        Assert.Equal("{}", _db.Service().GetWHMCSServiceData("9303", "78", "501", ""))
        ' An unmapped service throws ArgumentException instead of returning a value.
        Assert.Equal("whmcs account was not found in talrirel", Assert.Throws(Of ArgumentException)(Function() _db.Service().GetWHMCSServiceData("9309", "77", "501", "")).Message)
    End Sub

    <Fact>
    Public Sub AWHMCSServiceSwitchesPackageOnlyWithinItsCompanyAndServiceType()
        ' The packages are the current one (WHMCS 0), the target 77, a type 16 package 78 and a
        ' company 2 package 79.
        _db.Execute("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName, WHMCS_ProdId) VALUES (1, 19, N'VPS S', 0), (1, 19, N'VPS L', 77), (1, 16, N'Mail', 78), (2, 19, N'Other', 79)")
        Dim small = CInt(_db.Scalar("SELECT PackageId FROM HB_tblPackages WHERE PackageName = N'VPS S'"))
        Dim large = CInt(_db.Scalar("SELECT PackageId FROM HB_tblPackages WHERE WHMCS_ProdId = 77"))
        ' The target package is priced for cycle 4, the cycle of the sold package below.
        _db.Execute("INSERT INTO HB_tblPackagePrices (PackageId, CycleId, Price) VALUES (@p0, 4, 10)", large)
        _db.Execute("INSERT INTO HB_tblSoldPackages (PackageId, CustomerId, CompanyId, CycleId) VALUES (@p0, @p1, 1, 4)", small, CInt(_customerId))
        _db.Execute("INSERT INTO HB_tblSubscriptions (PackageTypeId, SoldPackageId, CustomerId, CompanyId) VALUES (19, (SELECT MAX(SoldPackageId) FROM HB_tblSoldPackages), @p0, 1)", CInt(_customerId))
        ' Service 9001 maps to the new subscription. Service 9002 is mapped only in company 2.
        _db.Execute("INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId) VALUES (1, 9001, (SELECT MAX(Id) FROM HB_tblSubscriptions), 19), (2, 9002, 1, 19)")

        Dim switched = _db.Service().SwitchWHMCSSubscriptionPackage("9001", "77")
        Assert.True(switched.ResponseStatus, switched.ResponseMessage)
        ' AssociatedKey is the queue row's id; the row must hold the target package at the sold
        ' package's cycle 4.
        Assert.Equal(large, CInt(_db.Scalar("SELECT PackageId FROM HB_tblServiceQueue WHERE QueueId = @p0 AND CycleId = 4", CInt(switched.AssociatedKey))))

        ' A type 16 product does not match the type 19 service, a company 2 product is not found,
        ' and a service mapped only in company 2 is not found for the caller.
        Assert.Equal(ResponseCodes.FIELD_MISMATCHED, _db.Service().SwitchWHMCSSubscriptionPackage("9001", "78").ResponseCode)
        Assert.Equal(ResponseCodes.Product_not_found, _db.Service().SwitchWHMCSSubscriptionPackage("9001", "79").ResponseCode)
        Assert.Equal(ResponseCodes.whmcs_account_not_found_in_mp, _db.Service().SwitchWHMCSSubscriptionPackage("9002", "77").ResponseCode)
    End Sub
End Class
