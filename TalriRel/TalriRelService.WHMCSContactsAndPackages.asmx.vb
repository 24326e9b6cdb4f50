' Exposes SOAP web methods that the WHMCS side calls to switch the package of a linked TalriRel
' subscription and to add, re-password and delete customer contacts. Every method first needs the
' MPHeader SOAP header and a passing Validate() call; the header's CompanyId scopes each database
' lookup, and its EmployeeId and UserName go into logs and audit notes. The contact methods take
' an array of XML nodes, each holding a key and a value element, and copy them into a Hashtable
' before reading fields by name. Results go back as ResponseArguments with a response code,
' message and status. Audit-log writes sit in empty catches, so a logging failure never changes
' the reply.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web.HttpContext
Imports System.Xml.Serialization
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.Utility
Imports O365Admin = RendaVik.O365.DataModels.Admin
Imports System.Xml
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Maps a WHMCS service id to its TalriRel hosting and a WHMCS product id to a TalriRel
    ''' package, then queues a package switch only when both have the same hosting type. Each lookup
    ''' failure returns a failed ResponseArguments early, while a call without valid credentials
    ''' throws AuthenticationException instead of returning one.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Switch WHMCS Subscription Package")> _
    <SoapHeader("MPHeader")> _
    Public Function SwitchWHMCSSubscriptionPackage(WServiceId As String, WProductId As String) As ResponseArguments
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim rsp As ResponseArguments
            ' Declared outside the Try so the outer catch can put them in its audit notes; they
            ' are still empty if the failure comes before the hosting row is read.
            Dim mphostingid As String = String.Empty
            Dim mphostingtypeid As String = String.Empty


            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, "switch package for account: " & WServiceId & "to : " & WProductId, True)

            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, "fetching associated talrirel subscription for whmcs account: " & WServiceId, True)
            Try
                Dim dr As SqlClient.SqlDataReader = Nothing
                Dim mpPackageTypeId As String = String.Empty
                Dim mpProductId As String = String.Empty
                Try
                    ' Lists the TalriRel hostings linked to this WHMCS service within the caller's
                    ' company.
                    dr = Subscriptions.GetWHMCSToMPHostingByWHMCSHostingId(WServiceId, MPHeader.CompanyId)
                    While dr.Read
                        ' Takes the first row whose hosting type is not "15" and stops reading. If
                        ' every row has that type, mphostingid and mphostingtypeid stay empty and
                        ' the flow still goes on to the package lookup.
                        If dr("MPHostingTypeId") <> "15" Then
                            mphostingid = dr("MPHostingId")
                            mphostingtypeid = dr("MPHostingTypeId")
                            Exit While
                        End If
                    End While

                Catch ex As Exception
                    ' The data layer reports an empty result by throwing, so the message text is
                    ' what tells a missing link apart from any other database error.
                    If ex.Message.ToLower.Contains("no records found") Then
                        Try
                            Dim systemNotes As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: Reason=" & ResponseCodes.whmcs_account_not_found_in_mp.ToString &
                          " whmcs account was not found in talrirel."
                            Dim internalNotes As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: HostingId=" & mphostingid & ", HostingTypeId=" & mphostingtypeid & ", Reason=" & ResponseCodes.whmcs_account_not_found_in_mp.ToString &
                                " whmcs account was not found in talrirel." &
                                " CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            ' A failed audit write is swallowed, so the caller still gets the
                            ' not-found response built below.
                            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.UpdateWHMCSAccount, systemNotes, internalNotes, Constants.ResponseType.Failed, AuditAccount)
                        Catch ex1 As Exception

                        End Try
                        rsp = New ResponseArguments("SwitchWHMCSSubscriptionPackage", ResponseCodes.whmcs_account_not_found_in_mp, "whmcs account was not found in talrirel", False)

                    Else
                        rsp = New ResponseArguments("SwitchWHMCSSubscriptionPackage", ResponseCodes.whmcs_error_in_talrirel_account_addition, "Error in fetching whmcs account information. Details: " & ex.Message, False)
                        Try
                            Dim systemNotes1 As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: Reason=" & ResponseCodes.whmcs_error_in_talrirel_account_addition.ToString &
                          " Error in fetching whmcs account information. Details: " & ex.Message
                            Dim internalNotes1 As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: HostingId=" & mphostingid & ", HostingTypeId=" & mphostingtypeid & ", Reason=" & ResponseCodes.whmcs_error_in_talrirel_account_addition.ToString &
                                " Error in fetching whmcs account information. Details: " & ex.Message &
                                ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.UpdateWHMCSAccount, systemNotes1, internalNotes1, Constants.ResponseType.Failed, AuditAccount)
                        Catch ex2 As Exception

                        End Try
                    End If

                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SwitchWHMCSSubscriptionPackage", Nothing, Nothing, rsp.ResponseMessage, True)
                    ' Returning from this Catch still runs the Finally below, so the reader is
                    ' closed on the error paths as well as the success path.
                    Return rsp
                Finally
                    If Not (dr Is Nothing) Then
                        If Not dr.IsClosed Then
                            dr.Close()
                        End If
                    End If
                    ' Cleared so that, if the next lookup throws before dr is assigned, its
                    ' Finally finds Nothing rather than this already closed reader.
                    dr = Nothing
                End Try
                Try
                    dr = Products.GetPackageByWHMCS_ProdId(WProductId, MPHeader.CompanyId)
                    ' Only the first row is used. PackageTypeId is checked against the hosting
                    ' type below, and PackageId becomes the new package.
                    dr.Read()

                    mpPackageTypeId = dr("PackageTypeId")
                    mpProductId = dr("PackageId")
                    dr.Close()
                Catch ex As Exception
                    ' The same message test as the hosting lookup separates an unmapped WHMCS
                    ' product from other search errors.
                    If ex.Message.ToLower.Contains("no records found") Then
                        rsp = New ResponseArguments("SwitchWHMCSSubscription", ResponseCodes.Product_not_found, "associated talrirel product/package id was not found", False)
                    Else
                        rsp = New ResponseArguments("SwitchWHMCSSubscription", ResponseCodes.whmcs_error_in_talrirel_product_search, "Error in finding TalriRel prod.id. Details: " & ex.Message, False)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SwitchWHMCSSubscriptionPackage", Nothing, Nothing, rsp.ResponseMessage, True)
                    Return rsp

                Finally
                    If Not (dr Is Nothing) Then
                        If Not dr.IsClosed Then
                            dr.Close()
                        End If
                    End If
                    dr = Nothing
                End Try
                ' Example: hosting type "3" with package type "3" goes on to the switch, while "3"
                ' against "5" returns FIELD_MISMATCHED and nothing is queued.
                If mphostingtypeid <> mpPackageTypeId Then
                    rsp = New ResponseArguments("SwitchWHMCSSubscription", ResponseCodes.FIELD_MISMATCHED, "Service type for selected package and service does not refer to same service type", False)
                    Return rsp
                Else

                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SwitchWHMCSSubscriptionPackage", Nothing, Nothing, "fetching default billing cycle", True)

                    ' The hosting's current invoice billing cycle is passed into the switch
                    ' request together with the new package id.
                    Dim mpbillingcycle As String = Billing.GetInvoiceBillingCycle(mphostingid, mphostingtypeid)

                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SwitchWHMCSSubscriptionPackage", Nothing, Nothing, "inserting update request in database queue for package switch", True)

                    ' SwitchSubscriptionPackage receives the TalriRel ids resolved above. Its
                    ' ResponseArguments is returned as is, and only a successful status adds a
                    ' success audit entry.
                    rsp = SwitchSubscriptionPackage(mphostingid, mphostingtypeid, mpProductId, mpbillingcycle, "WHMCS Package switch")
                    If rsp.ResponseStatus Then
                    Try
                        Dim systemNotes As String = "SwitchWHMCSSubscriptionPackage: Inserted WHMCS account update request in database queue successfully. Parameters: New TalriRel PackageId=" & Convert.ToString(mpProductId) & " via whmcs "
                        Dim internalNotes As String = "UpdateWHMCSAccount: Inserted WHMCS account update request in database queue successfully. Parameters: HostingId=" & mphostingid & ", HostingTypeId=" & mphostingtypeid & ", New TalriRel PackageId=" & Convert.ToString(mpProductId) & " via whmcs " &
                        ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.UpdateWHMCSAccount, systemNotes, internalNotes, Constants.ResponseType.Success, AuditAccount)
                    Catch ex As Exception

                    End Try
                    End If

                    Return rsp

                End If

            Catch ex As Exception
                ' Catches failures that the inner lookups do not handle, such as errors from the
                ' billing-cycle fetch or the switch call. It audits them and then falls through to
                ' the shared log and return.
                Try
                    Dim systemNotes As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: Reason=" & ResponseCodes.whmcs_package_switch_error_in_talrirel.ToString &
                          " Error in switch package for whmcs linked account. Details: " & ex.Message
                    Dim internalNotes As String = "SwitchWHMCSSubscriptionPackage: Error in updating WHMCS account. Parameters: HostingId=" & mphostingid & ", HostingTypeId=" & mphostingtypeid & ", Reason=" & ResponseCodes.whmcs_package_switch_error_in_talrirel.ToString &
                                " Error in switch package for whmcs linked account. Details: " & ex.Message &
                                ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.UpdateWHMCSAccount, systemNotes, internalNotes, Constants.ResponseType.Failed, AuditAccount)
                Catch ex1 As Exception

                End Try
                rsp = New ResponseArguments("SwitchWHMCSSubscriptionPackage", ResponseCodes.whmcs_package_switch_error_in_talrirel, "Error in switch package for whmcs linked account . Details: " & ex.Message, False)

            End Try

            ' Only the outer catch reaches this point, because every other path returns earlier.
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "UpdateWHMCSAccount", Nothing, Nothing, rsp.ResponseMessage, True)
            Return rsp

        End If

        ' Reached only when the header is missing or Validate() fails. The failure is audited and
        ' then thrown, whereas the contact methods below return a failed response instead.
        Try
            Dim systemNotes As String = "UpdateWHMCSAccount: Error in updating WHMCS account. Parameters: Reason=" & ResponseCodes.whmcs_invalid_credentials.ToString & " Invalid API credentials or client IP or API status is disabled."
            Dim internalNotes As String = "SubmitWHMCSOrder: Error in updating WHMCS account. Parameters: Reason=" & ResponseCodes.whmcs_invalid_credentials.ToString & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.UpdateWHMCSAccount, systemNotes, internalNotes, Constants.ResponseType.Failed, AuditAccount)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(Constants.ResponseCodes.whmcs_invalid_credentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")

    End Function
    ''' <summary>
    ''' Copies configoptions and customfields into key/value tables and then returns a fixed
    ''' greeting. When validation fails it returns the invalid-credentials code as text rather than
    ''' throwing.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to reset employee password")> _
<SoapHeader("MPHeader")> _
    Public Function SayHelloToPHP(WServiceId As String,
  domainName As String,
  WUserId As String,
  customfields As Object,
  configoptions As Object) As String

        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim configurationoptions As New Hashtable

            Dim xmlel As XmlElement
            ' Each node needs key and value child elements. A missing element, or a repeated key
            ' (which Hashtable.Add rejects), throws here, and nothing in this method catches it.
            For Each node As XmlNode In CType(configoptions, XmlNode())
                xmlel = node
                configurationoptions.Add(xmlel.GetElementsByTagName("key")(0).InnerText, xmlel.GetElementsByTagName("value")(0).InnerText)
            Next


            Dim Customfields1 As New Hashtable

            For Each Node As XmlNode In CType(customfields, XmlNode())
                xmlel = Node
                Customfields1.Add(xmlel.GetElementsByTagName("key")(0).InnerText, xmlel.GetElementsByTagName("value")(0).InnerText)
            Next

            Return "Hello PHP from ASP.Net "

        End If


        Return Constants.ResponseCodes.whmcs_invalid_credentials.ToString

    End Function

    ''' <summary>
    ''' Creates a TalriRel contact under the customer linked to the WHMCS user id in params and
    ''' saves it. Authentication and not-found failures are audited and returned, not thrown, and a
    ''' customer-lookup error returns without an audit entry.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to add new contact")> _
    <SoapHeader("MPHeader")> _
    Public Function AddWHMCSContact(params As Object) As ResponseArguments


        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim _rsp As New Hashtable
            Dim xmlel As XmlElement
            ' Keys are parameter names such as userid, firstname and contactid. A key that params
            ' lacks reads back as Nothing from the Hashtable indexer.
            For Each Node As XmlNode In CType(params, XmlNode())
                xmlel = Node
                _rsp.Add(xmlel.GetElementsByTagName("key")(0).InnerText, xmlel.GetElementsByTagName("value")(0).InnerText)
            Next
            Dim _custContact As New CustomerContact
            ' "0" marks "no customer". A "no records found" failure in the lookup below leaves
            ' this value, which routes the call to the not-found branch. Other failures return an error.
            Dim _CustomerId As String = "0"
            Try
                ' Only the first matching customer row is read.
                Using mpdr = Clients.GetCustomerByWHMCSUserId(_rsp("userid"), MPHeader.CompanyId)
                    mpdr.Read()
                    _CustomerId = mpdr("CustomerId")
                    mpdr.Close()
                End Using
            Catch ex As Exception
                If Not ex.Message.ToLower.Contains("no records found") Then
                    Return New ResponseArguments("AddWHMCSContact", Constants.ResponseCodes.whmcs_error_in_contact_search, "Error in fetching whmcs associated customer from database. details: " & ex.Message, False)
                End If
            End Try

            If (_CustomerId <> "0") Then

                _custContact.CompanyId = MPHeader.CompanyId
                _custContact.FirstName = _rsp("firstname")
                _custContact.LastName = _rsp("lastname")
                _custContact.Address1 = _rsp("address1")
                _custContact.Address2 = _rsp("address2")
                ' The one state value fills both State.StateName here and Province below.
                _custContact.State.StateName = _rsp("state")
                _custContact.Zip = _rsp("postcode")
                _custContact.City = _rsp("city")
                _custContact.Country.CountryName = _rsp("country")
                ' The single phonenumber value is stored as phone, mobile and fax alike.
                _custContact.Phone = _rsp("phonenumber")
                _custContact.Mobile = _rsp("phonenumber")
                _custContact.Fax = _rsp("phonenumber")
                _custContact.PrimaryEmail = _rsp("email")
                ' The generated password meets the company's minimum length, and it is used only
                ' when params has no non-empty password.
                Dim _newPass As String = Utility.GetComplexPassword(Helper.GetMinimumPasswordLength(MPHeader.CompanyId, CStr(0), CStr(0)))
                _custContact.PassportPassword = If(_rsp.ContainsKey("password") AndAlso Not String.IsNullOrEmpty(_rsp("password")), _rsp("password"), _newPass)
                _custContact.Province = _rsp("state")
                _custContact.IsLoginAllowed = True
                _custContact.CustomerId = _CustomerId
                ' CInt throws on a non-numeric contactid, and this method does not catch that, so
                ' it surfaces as a service fault.
                _custContact.WHMCSId = CInt(_rsp("contactid"))
                Dim rsp1 = _custContact.Save(MPHeader.EmployeeId, AuditAccount)
                ' The Save result is returned, and on failure an audit entry is also written.
                If Not rsp1.ResponseStatus Then
                    Try
                        Dim sn = "AddWHMCSContact: Error in adding WHMCS contact. Details: " & rsp1.ResponseMessage
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.ConfigurableMachOptions, sn, sn, Constants.ResponseType.Failed, AuditAccount)
                    Catch ex As Exception

                    End Try

                End If
                Return rsp1
            Else
                Try
                    Dim sn = "AddWHMCSContact: Error in adding WHMCS contact. Customer for contact create not found in control panel."
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.ConfigurableMachOptions, sn, sn, Constants.ResponseType.Failed, AuditAccount)
                Catch ex As Exception

                End Try
                ' The customer-not-found case reuses the whmcs_invalid_credentials response code.
                Return New ResponseArguments("AddWHMCSContact", Constants.ResponseCodes.whmcs_invalid_credentials, "customer for contact create not found in control panel", False)
            End If


        Else
            Try
                Dim sn = "AddWHMCSContact: Error in adding WHMCS contact. Authentication header missing or invalid credentials."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.WHMCS.id, Constants.EventItem.WHMCS.ConfigurableMachOptions, sn, sn, Constants.ResponseType.Failed, AuditAccount)
            Catch ex As Exception

            End Try

            Return New ResponseArguments("AddWHMCSContact", Constants.ResponseCodes.whmcs_invalid_credentials, "Authentication header missing or invalid credentials", False)
        End If

    End Function

    ''' <summary>
    ''' Finds the contact by WHMCS contact id within the header's company and sets its password to
    ''' the value in params, returning ChangePassword's result directly.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update contact change password")> _
    <SoapHeader("MPHeader")> _
    Public Function UpdateWHMCSContactChangePassword(params As Object) As ResponseArguments
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim _rsp As New Hashtable
            Dim xmlel As XmlElement
            For Each Node As XmlNode In CType(params, XmlNode())
                xmlel = Node
                _rsp.Add(xmlel.GetElementsByTagName("key")(0).InnerText, xmlel.GetElementsByTagName("value")(0).InnerText)
            Next
            Dim _custContact As CustomerContact
            Try
                ' CInt sits inside the Try, so a non-numeric contactid is also reported as a
                ' contact-search error.
                _custContact = CustomerContact.GetByWHMCSId(MPHeader.CompanyId, CInt(_rsp("contactid")))
            Catch ex As Exception
                Return New ResponseArguments("UpdateWHMCSContactChangePassword", Constants.ResponseCodes.whmcs_error_in_contact_search, "Error in fetching whmcs associated contact from database. details: " & ex.Message, False)
            End Try

            ' The password value from params goes to ChangePassword as received, with no length or
            ' presence check in this method.
            Return CustomerContact.ChangePassword(_custContact.ContactId, _rsp("password"), MPHeader.EmployeeId, Me.AuditAccount)
        End If
        Return New ResponseArguments("UpdateWHMCSContactChangePassword", Constants.ResponseCodes.whmcs_invalid_credentials, "Authentication header missing or invalid credentials", False)


    End Function
    ''' <summary>
    ''' Deletes the TalriRel contact linked to a WHMCS contact id, removing it from the customer
    ''' recorded on the contact.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to delete contact")> _
    <SoapHeader("MPHeader")> _
    Public Function DeleteWHMCSContact(params As Object) As ResponseArguments
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim _rsp As New Hashtable
            Dim xmlel As XmlElement
            For Each Node As XmlNode In CType(params, XmlNode())
                xmlel = Node
                _rsp.Add(xmlel.GetElementsByTagName("key")(0).InnerText, xmlel.GetElementsByTagName("value")(0).InnerText)
            Next
            Try
                Dim _custContact As CustomerContact = CustomerContact.GetByWHMCSId(MPHeader.CompanyId, CInt(_rsp("contactid")))
                ' A ContactId of 0 or less skips the delete but still returns success.
                If _custContact.ContactId > 0 Then
                    Clients.DeletCustomerContacts(_custContact.ContactId, _custContact.CompanyId, _custContact.CustomerId)
                End If
                Return New ResponseArguments("DeleteWHMCSContact", Constants.ResponseCodes.success, "Contact deleted successfully", True)

            Catch ex As Exception
                ' The status is True when the lookup failed with "no records found", for example
                ' on a second delete of the same contact, and False for any other error. The code
                ' is whmcs_error_in_contact_search in both cases.
                Return New ResponseArguments("DeleteWHMCSContact", Constants.ResponseCodes.whmcs_error_in_contact_search, "Error in deleting customer contact. " & ex.Message, ex.Message.ToLower().Contains("no records found"))
            End Try


        End If
        ' An unauthenticated delete is returned as a failed response rather than thrown.
        Return New ResponseArguments("DeleteWHMCSContact", Constants.ResponseCodes.whmcs_invalid_credentials, "Authentication header missing or invalid credentials", False)


    End Function
End Class
