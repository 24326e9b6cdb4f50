Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Collections.Generic
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Entry point for a WHMCS order. It checks the header, maps the WHMCS product to a panel
    ''' package, refuses already-mapped service ids, and finds or creates the customer. It then
    ''' creates either a MimeCast account or a subscription of the package's hosting type. Failures
    ''' come back as ResponseArguments rather than exceptions.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to submit whmcs order in talrirel")> _
    <SoapHeader("MPHeader")> _
    Public Function SubmitWHMCSOrder(ByVal WServiceId As String, ByVal WProductId As String, ByVal domainName As String, ByVal C As Customer, ByVal customfields As Object, ByVal configoptions As Object) As ResponseArguments
        ' AndAlso skips Validate when no header was sent. Both cases fall to the credentials error
        ' in the Else branch.
        If (MPHeader IsNot Nothing AndAlso Validate()) Then
            ' The country name takes precedence over the country id when no ISO code was sent.
            ' With neither, Country stays as received.
            If String.IsNullOrEmpty(C.Country.CountryISOCode) Then
                If Not String.IsNullOrEmpty(C.Country.CountryName) Then
                    ' Assigning the looked-up record replaces the whole Country object, so
                    ' anything else that arrived on C.Country is dropped in favour of the stored
                    ' values. Later code reads C.Country.CountryISOCode for the MimeCast account
                    ' and C.Country.CountryId for the O365 state lookup and order, so both depend
                    ' on what this lookup returned.
                    C.Country = CountryInfo.GetCountryByName(C.Country.CountryName, False)
                ElseIf C.Country.CountryId > 0 Then
                    C.Country = CountryInfo.GetCountry(C.Country.CountryId, False)
                End If
            End If
            ' R is shared by the whole order flow. Besides holding the final answer, it keeps the
            ' successful response from creating a reseller or customer. That is why the CRM and
            ' SharePoint checks further down test ResponseStatus and not merely whether R is set.
            Dim R As ResponseArguments = Nothing
            ' One reader variable serves each lookup in turn. Every block closes it in a Finally
            ' and resets it to Nothing, so the next block's Finally never closes a reader it did
            ' not open. No reader is left open when a Return leaves early.
            Dim Rdr As SqlDataReader = Nothing
            ' Holds every config option. The O365 path removes the ones it consumes, and any left
            ' after a successful subscription are processed separately at 1123.
            Dim configoptionsList As New List(Of System.Xml.XmlNode)()
            ' TypeOf also accepts an array whose element type derives from XmlNode, such as
            ' XmlElement(). The custom-field and config-option loops below test for the exact
            ' XmlNode() type instead. A Nothing or non-array value leaves the list empty, which
            ' later skips the leftover config-option call at the end.
            If Not configoptions Is Nothing AndAlso TypeOf (configoptions) Is System.Xml.XmlNode() Then
                ' The list holds its own references to the nodes. Removing consumed offers from it
                ' later never changes the configoptions array, which the MimeCast and O365 paths
                ' still iterate directly.
                configoptionsList.AddRange(DirectCast(configoptions, System.Xml.XmlNode()))
            End If
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching custom fields if any", True)
            Dim customfieldItem As XmlElement
            Dim hshCustomFields As New Hashtable()
            ' These three are read from the package row on the non-MimeCast path. They then drive
            ' the duplicate-order check, the payment group and billing cycle lookups, the hosting
            ' Select Case, the hosting record's type and package, and the generated subscription
            ' name.
            Dim orderedProdId As String
            Dim orderedHostingType As String
            Dim orderedPackageName As String
            ' Only the package row can set this to True. Every later use compares it with True or
            ' False to decide whether custom fields are required, and whether they are copied or
            ' replaced by String.Empty.
            Dim IsResellerPackage As Boolean

            ' Only an exact XmlNode array is read. Any other type leaves the table empty, so every
            ' required-field check below fails.
            If customfields.GetType() Is GetType(System.Xml.XmlNode()) Then
                ' The loop variable is an XmlElement, so each node of the array is cast as it is
                ' read. A node of another kind fails that cast. Because this loop sits outside any
                ' Try, the exception leaves the web method instead of becoming a
                ' ResponseArguments.
                For Each customfieldItem In CType(customfields, System.Xml.XmlNode())
                    ' GetElementsByTagName searches all descendants, and (0) takes the first match
                    ' in document order. An item without a key or value element yields Nothing at
                    ' (0), and reading InnerText then throws, again outside any Try. Values are
                    ' stored exactly as received, without trimming.
                    Dim cFieldKey As String = customfieldItem.GetElementsByTagName("key")(0).InnerText
                    Dim cFieldValue As String = customfieldItem.GetElementsByTagName("value")(0).InnerText
                    ' Only the part before "|" is kept as the key, e.g.
                    ' "companyregistrationnumber|Company Reg. No" becomes
                    ' "companyregistrationnumber". Hashtable.Add throws on a duplicate key, so two
                    ' fields that share that prefix end the call with an exception. Keys are
                    ' case-sensitive, and later lookups use lower-case names.
                    cFieldKey = If(cFieldKey.Contains("|"), cFieldKey.Split("|")(0), cFieldKey)
                    hshCustomFields.Add(cFieldKey, cFieldValue)
                Next
            End If
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "custom fields were fetched successfully", True)
            ' The reset is explicit so that on the MimeCast path, where no package row is read,
            ' the flag is still False for the rest of the method.
            IsResellerPackage = False
            ' A "mailplatform" custom field marks a MimeCast order. Package lookup and the
            ' duplicate check are skipped, so orderedProdId, orderedHostingType and
            ' orderedPackageName stay unassigned. That is only safe because the MimeCast branch at
            ' 209 returns on every path.
            If Not hshCustomFields.ContainsKey("mailplatform") Then
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "finding associated talrirel product for whmcs product: " + WProductId, True)
                ' The package lookup is scoped by the header's company as well as by the WHMCS
                ' product id. The reader it returns supplies all four package values in one row.
                Try
                    ' A failure whose message contains "no records found" maps to
                    ' Record_Not_Found. Any other failure maps to Database_Error.
                    Rdr = RendaVik.TalriRel.DBCore.Products.GetPackageByWHMCS_ProdId(WProductId, MPHeader.CompanyId)
                    ' The columns are read straight after Read without testing its result. If the
                    ' lookup returns an empty reader, the column reads raise SqlDataReader's
                    ' InvalidOperationException. That message lacks "no records found", so the
                    ' case is reported as Database_Error and not Record_Not_Found.
                    Rdr.Read()
                    ' Columns are converted implicitly, so PackageTypeId lands in a String: a
                    ' stored 21 becomes "21". The billing-cycle test compares it as text, and the
                    ' hosting Select Case compares it as a number. A DBNull in any of these
                    ' columns fails its conversion and is reported as Database_Error.
                    orderedHostingType = Rdr("PackageTypeId")
                    orderedProdId = Rdr("PackageId")
                    orderedPackageName = Rdr("PackageName")
                    ' For reseller packages most custom-field checks below are skipped, and the
                    ' fields they fill are set to empty strings.
                    IsResellerPackage = Rdr("ResellerPackage")
                    Rdr.Close()
                Catch ex As Exception
                    ' ToLower makes the message test case-insensitive, so any casing of the phrase
                    ' counts as a missing mapping.
                    If ex.Message.ToLower.Contains("no records found") Then
                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "associated talrirel product/package id was not found")
                    Else
                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Database_Error, "Error in finding TalriRel prod.id. Details: " + ex.Message)
                    End If
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                    Return R
                Finally
                    ' This Finally also runs on the Return inside the Catch, so the reader is
                    ' closed before any response leaves. Resetting Rdr to Nothing matters because
                    ' the next block's own Finally tests Rdr before closing it.
                    If Rdr IsNot Nothing Then
                        If Not Rdr.IsClosed Then
                            Rdr.Close()
                        End If
                    End If
                    Rdr = Nothing
                End Try

                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "validate if create request was previously sent by whmcs client and was registered in talrirel database with same WHMCS id: " + WServiceId, True)
                Try

                    ' A WHMCS service id that is already mapped to a subscription of the same
                    ' hosting type in this company is refused. This stops a repeated create
                    ' request from provisioning twice.
                    Rdr = RendaVik.TalriRel.DBCore.Subscriptions.GetWHMCSToMPHostingByWHMCSHostingAndHostingTypeId(WServiceId, orderedHostingType, MPHeader.CompanyId)
                    ' HasRows is tested before Read, so an empty but valid reader lets processing
                    ' continue. Only a returned row blocks the order. The answer names both the
                    ' WHMCS and TalriRel ids from that row, which shows which subscription already
                    ' holds the service id.
                    If Rdr.HasRows Then
                        Rdr.Read()
                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Functionality_Not_Supported, String.Format("WHMCS order for same service Id: '{0}' already exists in TalriRel with TalriRel Service Id: '{1}'", Rdr("WHMCSHostingId"), Rdr("MPHostingId")))
                        Rdr.Close()
                        Return R
                    End If
                Catch ex As Exception
                    ' A "no records found" failure means no earlier order exists, so it is ignored
                    ' and processing continues.
                    If Not ex.Message.ToLower.Contains("no records found") Then
                        ' Any other error stops the order. Without a successful check it is
                        ' unknown whether the service id is already mapped, and carrying on could
                        ' provision it twice.
                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Database_Error, "Error in validating whmcs create account request. Details: " + ex.Message)
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Error in validating whmcs create account request for serviceid: " + WServiceId, True)
                        Return R
                    End If
                Finally
                    If Rdr IsNot Nothing Then
                        If Not Rdr.IsClosed Then
                            Rdr.Close()
                        End If
                    End If
                    Rdr = Nothing
                End Try
            End If

            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching talrirel associated customer for whmcs userid: " + CStr(C.WHMCS_UserId), True)
            ' CustomerId is a String even though both of its sources are numeric. The column value
            ' and AssociatedKey.ToInt32() are converted implicitly. Later code converts it back
            ' with CInt for the MimeCast account and the hosting record, and joins it as text in a
            ' log line.
            Dim CustomerId As String
            Try
                ' A TalriRel customer already mapped to this WHMCS user in the header's company is
                ' reused, so repeated orders from one WHMCS user attach to the same customer. On
                ' this path only the id is taken, the details sent in C are not saved here, and R
                ' stays Nothing.
                Rdr = RendaVik.TalriRel.DBCore.Clients.GetCustomerByWHMCSUserId(C.WHMCS_UserId, MPHeader.CompanyId)
                Rdr.Read()
                CustomerId = Rdr("CustomerId")
                Rdr.Close()
            Catch ex As Exception
                ' A new account is created only when the lookup reported no record. Any other
                ' database error stops the order.
                If ex.Message.ToLower.Contains("no records found") Then
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "customer for whmcs userid does not exists in talrirel: " + CStr(C.WHMCS_UserId), True)
                    ' The runtime type of C decides between a reseller account and a normal
                    ' customer.
                    If TypeOf (C) Is ResellerCustomer Then
                        ' Company id 1 is the only one allowed to create resellers. Any other
                        ' company gets Functionality_Not_Supported before anything is written, and
                        ' the order stops there.
                        If MPHeader.CompanyId = 1 Then 'only provider can create resellers
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "creating new reseller account in talrirel for whmcs user: " + CStr(C.WHMCS_UserId), True)
                            ' A fresh ResellerCustomer is filled from C instead of passing C on.
                            ' Only the members assigned below are carried over, and anything else
                            ' C holds stays at the new object's defaults. C itself stays unchanged
                            ' for the later MimeCast and O365 code, which reads its address,
                            ' state, zip and names.
                            Dim R_C As New ResellerCustomer
                            R_C.FirstName = C.FirstName
                            R_C.LastName = C.LastName
                            R_C.CompanyName = C.CompanyName
                            R_C.Address1 = C.Address1
                            R_C.Address2 = C.Address2
                            R_C.State = C.State
                            R_C.Zip = C.Zip
                            R_C.City = C.City
                            R_C.Country = C.Country
                            R_C.LocaleId = C.LocaleId
                            R_C.Phone = C.Phone
                            R_C.Mobile = C.Mobile
                            R_C.Fax = C.Fax
                            R_C.PrimaryEmail = C.PrimaryEmail
                            R_C.SecondaryEmail = C.SecondaryEmail
                            R_C.PassportLogin = C.PassportLogin
                            R_C.PassportPassword = C.PassportPassword
                            R_C.IsStillCustomer = C.IsStillCustomer
                            R_C.IsPendingForSetup = C.IsPendingForSetup
                            R_C.IsSuspend = C.IsSuspend
                            R_C.SuspendReason = C.SuspendReason
                            R_C.Province = C.Province
                            R_C.PhoneCountryCode = C.PhoneCountryCode
                            R_C.IsFraud = C.IsFraud
                            R_C.DateCreated = C.DateCreated
                            R_C.BillingDay = C.BillingDay
                            R_C.ResellerId = C.ResellerId
                            R_C.CustomerNumber = C.CustomerNumber
                            R_C.IsTaxable = C.IsTaxable
                            ' The company contact block mirrors the personal address, fax, phone,
                            ' province, state and zip one for one. The reseller's company record
                            ' therefore holds the same values as the person who ordered.
                            R_C.CompanyAddress1 = C.Address1
                            R_C.CompanyAddress2 = C.Address2
                            R_C.CompanyCity = C.City
                            R_C.CompanyCountry = C.Country
                            R_C.CompanyFax = C.Fax
                            ' An empty company name becomes the first and last name joined by a
                            ' space.
                            R_C.CompanyName = IIf(String.IsNullOrEmpty(R_C.CompanyName), C.FirstName + " " + C.LastName, R_C.CompanyName)
                            R_C.CompanyPhone = C.Phone
                            R_C.CompanyProvince = C.Province
                            R_C.CompanyState = C.State
                            R_C.CompanyZipCode = C.Zip
                            ' Billing, sales and support emails all default to the login address,
                            ' and their phones to the customer phone.
                            R_C.BillingEmail = C.PassportLogin
                            R_C.BillingPhone = C.Phone
                            ' Each department signature is the resource text for that department
                            ' placed between two pairs of dashes, so its wording comes from the
                            ' resource file and not from the order.
                            R_C.BillingSignature = "--" + Resources.Content.BillingDepartment + "--"
                            R_C.SalesEmail = C.PassportLogin
                            R_C.SalesPhone = C.Phone
                            R_C.SalesSignature = "--" + Resources.Content.SalesDepartment + "--"
                            R_C.SupportEmail = C.PassportLogin
                            R_C.SupportPhone = C.Phone
                            R_C.SupportSignature = "--" + Resources.Content.SupportDepartment + "--"
                            ' An empty password is replaced by a random one for the new reseller.
                            R_C.PassportPassword = IIf(String.IsNullOrEmpty(C.PassportPassword), Utility.GetRandomPassword(), C.PassportPassword)
                            ' CreateReseller runs under the header's company. On success its
                            ' AssociatedKey carries the new reseller's id, which becomes
                            ' CustomerId for the rest of the order. On failure its own response is
                            ' logged and returned unchanged.
                            R = R_C.CreateReseller(MPHeader.CompanyId)
                            If R.ResponseStatus Then
                                CustomerId = R.AssociatedKey.ToInt32()
                            Else
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "creating new reseller account for whmcs user: " + CStr(C.WHMCS_UserId) + " failed with message: " + R.ResponseMessage, True)
                                Return R
                            End If
                        Else
                            ' This response is named "Create Reseller Customer Event", unlike the
                            ' "SubmitWHMCSOrder" name used by most other responses in this method.
                            R = New ResponseArguments("Create Reseller Customer Event", ResponseCodes.Functionality_Not_Supported, "CreateReseller functionality is not supported for reseller account, only provider can create reseller(s).")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "creating new reseller account for whmcs user: " + CStr(C.WHMCS_UserId) + " failed with message: " + R.ResponseMessage, True)
                            Return R
                        End If
                    Else
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "creating new customer account for whmcs user: " + CStr(C.WHMCS_UserId), True)
                        ' In the customer path the random password and VAT default are written
                        ' back onto C itself. In the reseller path C is left unchanged.
                        C.PassportPassword = IIf(String.IsNullOrEmpty(C.PassportPassword), Utility.GetRandomPassword(), C.PassportPassword)
                        ' An empty VAT number is sent as "0".
                        C.VATNumber = If(String.IsNullOrEmpty(C.VATNumber), "0", C.VATNumber)
                        ' CreateCustomer saves C itself, including the password and VAT values
                        ' just written onto it. As with resellers, AssociatedKey gives the new id,
                        ' and a failed response is returned as it came after being logged.
                        R = C.CreateCustomer(MPHeader.CompanyId, False)
                        If R.ResponseStatus Then
                            CustomerId = R.AssociatedKey.ToInt32()
                        Else
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "creating new customer account for whmcs user: " + CStr(C.WHMCS_UserId) + " failed with message: " + R.ResponseMessage, True)
                            Return R
                        End If
                    End If
                Else
                    ' Any lookup failure without "no records found" in its message ends here. No
                    ' account is created when the customer table could not be read.
                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Database_Error, "Error in finding TalriRel customer.id. Details: " + ex.Message)
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                    Return R
                End If
            Finally
                If Rdr IsNot Nothing Then
                    If Not Rdr.IsClosed Then
                        Rdr.Close()
                    End If
                End If
                Rdr = Nothing
            End Try

            ' This branch always returns. A MimeCast order never reaches the general subscription
            ' code below, which depends on the package variables this path never set.
            If hshCustomFields.ContainsKey("mailplatform") Then
                ' Every exception in this branch lands in the Catch at its end and comes back as
                ' Database_Error carrying the message. That includes the explicit throws for a
                ' missing default contact, missing custom fields, unequal quantities and absent
                ' API settings.
                Try
                    ' Maps each kept config-option key to its quantity text. Only these entries
                    ' decide the MimeCast package list and the number of users.
                    Dim configOptionsPackContainer As New Dictionary(Of String, String)()
                    ' A Nothing configoptions, or one that is not exactly an XmlNode array, gives
                    ' Input_Parameters_Missing. That is the same answer as an array with no
                    ' positive quantities.
                    If configoptions IsNot Nothing Then
                        If configoptions.GetType() Is GetType(System.Xml.XmlNode()) Then
                            Dim configoptionItem As XmlElement
                            For Each configoption As System.Xml.XmlNode In CType(configoptions, System.Xml.XmlNode())
                                ' CType throws for a node that is not an element. The branch's
                                ' Catch then reports that as Database_Error.
                                configoptionItem = CType(configoption, System.Xml.XmlElement)
                                Dim configOptionPackCount As Integer = 0
                                ' Only options whose value parses as an Integer above zero are
                                ' kept, e.g. "10" is kept while "0", "" and "abc" are skipped.
                                ' Keys are lowered and trimmed, and Dictionary.Add throws on a
                                ' duplicate, which the Catch at 359 reports as Database_Error.
                                If Not configoptionItem.GetElementsByTagName("value") Is Nothing AndAlso Not configoptionItem.GetElementsByTagName("value")(0) Is Nothing AndAlso Not String.IsNullOrEmpty(configoptionItem.GetElementsByTagName("value")(0).InnerText) AndAlso
                                     Integer.TryParse(configoptionItem.GetElementsByTagName("value")(0).InnerText, configOptionPackCount) Then
                                    If configOptionPackCount > 0 Then
                                        ' Every option with a positive integer value is kept,
                                        ' whatever its key. So an option without the "mc-" prefix,
                                        ' for example "extra users" with value 3, also takes part
                                        ' in the quantity check and the package id list below.
                                        configOptionsPackContainer.Add(configoptionItem.GetElementsByTagName("key")(0).InnerText.ToLower.Trim, configoptionItem.GetElementsByTagName("value")(0).InnerText.Trim)
                                    End If
                                End If
                            Next
                        End If
                        'Restructure end mailcast account object and assign values for processing
                        If configOptionsPackContainer.Count > 0 Then
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, "MimeCast products from Configurable options were fetched successfully", Utility.IsExtendedLoggingEnabled())
                            ' Prior accounts are matched on the customer's first and last name
                            ' joined by a space, for example "Ana Ruiz", on the ordered domain,
                            ' and on the header's company. When several match, only the first
                            ' one's code and id are reused further down.
                            Dim prvAccounts As New List(Of RendaVik.TalriRel.DBCore.MimeCastAccount)()
                            ' A MimeCast account already found for this name and domain gives its
                            ' AccountCode and AccountId to the new record. With none, both start
                            ' empty or zero.
                            prvAccounts = RendaVik.TalriRel.DBCore.MimeCastAccount.GETMimeCastAccounts(0, MPHeader.CompanyId, C.FirstName + " " + C.LastName, domainName, 0)
                            Dim mimcst As New RendaVik.TalriRel.DBCore.MimeCastTechnicalContacts
                            Try
                                ' The call replaces mimcst with the returned default contact. Its
                                ' errors are rewrapped with a clearer message, and a result
                                ' without a real contact id is refused by the check below.
                                mimcst = mimcst.GETDefaultMimeCastTechnicalContacts
                            Catch ex As Exception
                                Throw New Exception("Error in finding default technical contact for creating account. Details: " + ex.Message, ex)
                            End Try

                            ' A ContactId below 1 counts as no default technical contact.
                            If mimcst.ContactId < 1 Then
                                Throw New Exception("Default contact not found, please mark a technical contact as default in control panel and then try again.")
                            End If

                            ' Entering this branch already implies "mailplatform", so the company
                            ' registration number is the field this check really enforces.
                            If (Not hshCustomFields.ContainsKey("companyregistrationnumber")) OrElse (Not hshCustomFields.ContainsKey("mailplatform")) Then
                                Throw New Exception("One or more required custom fields are missing in order request, please see MimeCast configuration guide for required custom fields settings.")
                            End If
                            ' The account is assembled from the order, the customer C, the custom
                            ' fields and the default technical contact. It is then saved once by
                            ' SaveUpdateAccount.
                            Dim mcAccount As New RendaVik.TalriRel.DBCore.MimeCastAccount
                            ' Zero means no quantity has been chosen yet. The first positive
                            ' option sets the count without being compared.
                            mcAccount.NumberOfUsers = 0
                            Dim mcProdId As String
                            For Each mcProdId In configOptionsPackContainer.Keys
                                ' All non-zero quantities must match. The first positive value
                                ' sets NumberOfUsers, e.g. 10 and 10 pass while 10 and 5 throw.
                                ' The filter above keeps only positive values, so the zero checks
                                ' never skip an entry.
                                If mcAccount.NumberOfUsers <> 0 AndAlso CDbl(configOptionsPackContainer(mcProdId)) <> 0 AndAlso CDbl(configOptionsPackContainer(mcProdId)) <> mcAccount.NumberOfUsers Then
                                    Throw New Exception("All selected products of MimeCast should have same value for number of users quantity.")
                                End If

                                ' The quantity is kept as text and converted to a number for each
                                ' comparison. The filter above has already ensured it parses as an
                                ' Integer, so CDbl does not fail here.
                                If (CDbl(configOptionsPackContainer(mcProdId)) > 0) Then
                                    ' Each positive option overwrites the count. The check above
                                    ' has already made every value equal the first, so the final
                                    ' number is the same whichever option came last.
                                    mcAccount.NumberOfUsers = configOptionsPackContainer(mcProdId)
                                    If mcProdId.Contains("|") Then
                                        ' The "mc-" prefix and any "|label" suffix are removed.
                                        ' Keys "mc-12|archive" and "mc-15" give ",12,15" here,
                                        ' which becomes "12,15" after the trim below.
                                        mcAccount.PackagesIds = String.Format("{0},{1}", mcAccount.PackagesIds, mcProdId.Split("|")(0).Replace("mc-", "", True))
                                    Else
                                        ' A key without "|" is used whole once "mc-" is removed.
                                        ' For example "mc-15" adds "15", and a key without the
                                        ' prefix is appended unchanged.
                                        mcAccount.PackagesIds = String.Format("{0},{1}", mcAccount.PackagesIds, mcProdId.Replace("mc-", "", True))
                                    End If
                                End If
                            Next
                            ' Removes the leading comma left by the first String.Format.
                            mcAccount.PackagesIds = mcAccount.PackagesIds.Trim(CChar(","))
                            ' When a prior account exists, only its AccountCode and AccountId are
                            ' reused. Every other field comes from this order.
                            If prvAccounts.Count > 0 Then
                                mcAccount.AccountCode = prvAccounts(0).AccountCode
                                mcAccount.AccountId = prvAccounts(0).AccountId
                            Else
                                mcAccount.AccountCode = String.Empty
                                mcAccount.AccountId = 0
                            End If
                            ' CInt turns the text id found or created above back into a number for
                            ' the account record.
                            mcAccount.CustomerId = CInt(CustomerId)
                            mcAccount.Address = C.Address1
                            mcAccount.City = C.City
                            mcAccount.CompanyId = MPHeader.CompanyId
                            mcAccount.CompanyName = C.CompanyName
                            ' The indexer returns Object, so CType gives the raw custom-field
                            ' text, untrimmed. Its presence was checked above, but an empty value
                            ' is still accepted.
                            mcAccount.CompanyRegistrationNumber = CType(hshCustomFields("companyregistrationnumber"), String)
                            ' The ISO code is the one received or the one set by the country
                            ' lookup at the start. When neither a country name nor an id was sent,
                            ' it is whatever the caller supplied.
                            mcAccount.Country = C.Country.CountryISOCode
                            mcAccount.IsDeleted = False
                            mcAccount.maximumRetention = 36160
                            ' Password precedence is the adminpassword custom field, then the
                            ' panel registry value MimeCastFixedPassword, then a random password.
                            ' The Hashtable indexer gives Nothing for a missing key, so the first
                            ' check also covers an absent field.
                            If hshCustomFields("adminpassword") IsNot Nothing AndAlso (Not String.IsNullOrEmpty(CStr(hshCustomFields("adminpassword")))) Then
                                mcAccount.Password = hshCustomFields("adminpassword")
                            ElseIf Not String.IsNullOrEmpty(Utility.GetRegistryKeyValueFromPanel("MimeCastFixedPassword")) Then
                                mcAccount.Password = Utility.GetRegistryKeyValueFromPanel("MimeCastFixedPassword")
                            Else
                                mcAccount.Password = Utility.GetRandomPassword()
                            End If
                            ' "+", "." and "00" are stripped from the country code, and "+", "."
                            ' and "-" from the number. "+1" and "555.010-2000" give "15550102000".
                            mcAccount.Phone = C.PhoneCountryCode.Replace("+", "").Replace(".", "").Replace("00", "") + C.Phone.Replace("+", "").Replace(".", "").Replace("-", "")
                            mcAccount.PrimaryDomainName = domainName
                            ' Only "o365", "hex" and "mimecast" pick a specific platform. Every
                            ' other value falls back to TalriRel.
                            Select Case hshCustomFields("mailplatform")
                                Case "o365"
                                    mcAccount.SelectedMailPlatform = CmsMailPltfrms.O365
                                Case "hex"
                                    mcAccount.SelectedMailPlatform = CmsMailPltfrms.HEX
                                Case "mimecast"
                                    mcAccount.SelectedMailPlatform = CmsMailPltfrms.MimeCast
                                Case Else
                                    mcAccount.SelectedMailPlatform = CmsMailPltfrms.TalriRel
                            End Select
                            ' Only the state's name is stored here. The O365 path, by contrast,
                            ' may replace the name with a state code.
                            mcAccount.State = C.State.StateName
                            mcAccount.UmbrellaAccounts = String.Empty
                            ' The login name is the company name, or the full name when the
                            ' company name is blank or only spaces, for example "   " gives "Ana
                            ' Ruiz". A Nothing company name makes Trim throw, and the branch's
                            ' Catch returns that as Database_Error.
                            mcAccount.UserName = C.CompanyName
                            If mcAccount.UserName.Trim = String.Empty Then
                                mcAccount.UserName = C.FirstName + " " + C.LastName
                            End If
                            mcAccount.Zip = C.Zip
                            ' The account's contact comes from the default technical contact found
                            ' earlier, not from the WHMCS user.
                            mcAccount.ContactEmail = mimcst.ContactEmail
                            mcAccount.ContactId = mimcst.ContactId
                            mcAccount.ContactName = mimcst.ContactName

                            ' This object serves two calls under the header's company: the
                            ' settings check just below and the product catalogue used to name the
                            ' packages.
                            Dim mmcst As New RendaVik.TalriRel.DBCore.MimeCast(MPHeader.CompanyId)
                            Try
                                ' The settings row is read only to prove it exists. A "no record"
                                ' failure and other errors are rethrown with distinct messages.
                                Using rdr2 As SqlDataReader = mmcst.GetMimeCastAPISettings(MPHeader.CompanyId)
                                    ' The row's content is ignored. Whether the settings exist is
                                    ' judged only by whether the call throws, and by "no record"
                                    ' in its message, matched in any case. The Using block
                                    ' disposes the reader after these calls.
                                    rdr2.Read()
                                    rdr2.Close()
                                End Using
                            Catch ex As Exception
                                If ex.Message.ToLower.Contains("no record") Then
                                    Throw New Exception("MimeCast API settings were not found", ex)
                                Else
                                    Throw New Exception("Error in validating MimeCast API settings in control panel, Details: " + ex.Message, ex)
                                End If
                            End Try

                            'Get addtn info from DB
                            Try
                                ' The product catalogue JSON is read at data[0].products as
                                ' id-to-name pairs, giving e.g. "Archive[12],Continuity[15]". Any
                                ' failure, including a missing path, falls back to the bare id
                                ' list.
                                Dim PrdSrvc = Newtonsoft.Json.Linq.JObject.Parse(mmcst.GetProducts)
                                ' The products node must be a JSON object. If it is an array or
                                ' missing, the cast or the indexing throws, and the Catch keeps
                                ' the bare ids.
                                Dim prds As Newtonsoft.Json.Linq.JObject = PrdSrvc("data")(0)("products")
                                For Each prod In prds
                                    Dim PId As String = prod.Key
                                    Dim PNme As String = prod.Value.ToString
                                    ' Contains is a substring test on the comma-joined id list. A
                                    ' catalogue id "12" therefore also matches when PackagesIds is
                                    ' "112", and that product's name is added too.
                                    If mcAccount.PackagesIds.Contains(PId) Then
                                        mcAccount.Packages = String.Format("{0},{1}[{2}]", mcAccount.Packages, PNme, PId)
                                    End If
                                Next
                                ' Trim removes the leading comma added by the first String.Format,
                                ' so ",Archive[12]" becomes "Archive[12]".
                                mcAccount.Packages = mcAccount.Packages.Trim(CChar(","))
                            Catch ex As Exception
                                ' On any failure the package text is just the id list, for example
                                ' "12,15", so the account is still saved without product names.
                                mcAccount.Packages = mcAccount.PackagesIds
                            End Try
                            Dim TecRes As String
                            ' Success is judged by the absence of "errors" in the returned text,
                            ' in any letter case.
                            TecRes = mcAccount.SaveUpdateAccount(True, RendaVik.TalriRel.DBCore.SystemSettings.GetSystemAuditAccount(C.CustomerId, MPHeader.CompanyId))

                            ' SaveUpdateAccount was given an audit account looked up with
                            ' C.CustomerId, the value on the incoming object, not the local
                            ' CustomerId that was just found or created.
                            If Not TecRes.ToLower.Contains("errors") Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Success, "MimeCast account created successfully", True)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                            Else
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Plugin_Error, "Error in creating MimeCast account, Details: " + TecRes)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                            End If
                            Return R
                        Else
                            ' Reached when configoptions was an XmlNode array but no option held a
                            ' positive integer quantity.
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "No MimeCast products via WHMCS configurable options were received")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                            Return R
                        End If
                    Else
                        ' Reached when configoptions is Nothing or is not exactly an XmlNode
                        ' array.
                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "No MimeCast products via WHMCS configurable options were received")
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                        Return R
                    End If
                Catch ex As Exception
                    ' Any exception in this branch becomes Database_Error with only its message,
                    ' including validation failures that are not database problems.
                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Database_Error, "Error in creating MimeCast account. Details: " + ex.Message)
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", Nothing, Nothing, R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                    Return R
                End Try
            End If

            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "starting to create order request", True)
            Try
                ' The payment group lookup is not inside an inner Try. A failure here, including
                ' an empty reader, ends in the outer Catch as Plugin_Error.
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching default/first payment group of talrirel product", True)
                ' The first payment group row is used.
                Rdr = RendaVik.TalriRel.DBCore.Products.GetPackagePaymentGroups(orderedProdId)
                Rdr.Read()
                ' Only the first payment group is used, and its id stays text. It feeds the
                ' billing-cycle lookups, the O365 offer and product queries, and PaymentGroupId on
                ' the hosting record.
                Dim PayGrpId As String = Rdr("PGID")
                Rdr.Close()
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching default/first billing cycle of talrirel product", True)
                ' BillCycleId is text. The default survives whenever every lookup below fails, so
                ' an order can go ahead with it and no error is reported.
                Dim BillCycleId As String = "4" 'monthly billing cycle
                ' Every failure in this block, including a missing cycle row, is swallowed.
                ' BillCycleId then keeps its initial "4".
                Try
                    ' Type 21 (O365) reads its cycle from O365 offer prices. When there are none,
                    ' it uses the first entry of the commercial SaaS price details JSON instead.
                    ' Other errors are rethrown into the swallowing Catch below.
                    If orderedHostingType <> "21" Then
                        ' For every hosting type other than "21", the package's first billing
                        ' cycle row is taken.
                        Rdr = RendaVik.TalriRel.DBCore.Products.GetBillingCyclesByPackageId(orderedProdId, MPHeader.CompanyId)
                        Rdr.Read()
                        BillCycleId = Rdr("CycleID")
                        Rdr.Close()
                    Else
                        Try
                            ' For type "21", the first cycle priced for this payment group's
                            ' offers is tried first.
                            Rdr = RendaVik.TalriRel.DBCore.Products.GetPackageCyclesWithPriceForO365Offers(orderedProdId, PayGrpId, MPHeader.CompanyId)
                            Rdr.Read()
                            BillCycleId = Rdr("CycleID")
                            Rdr.Close()
                        Catch ex As Exception
                            If ex.Message.ToLower.Contains("no records found") Then
                                ' The fallback reads the package's commercial SaaS price details
                                ' for the same payment group.
                                Rdr = RendaVik.TalriRel.DBCore.Products.GetPackageCommercialSaaSProdsPriceDetailsWithPGId(MPHeader.CompanyId, orderedProdId, PayGrpId)
                                Rdr.Read()
                                ' An empty list makes PriceInfo(0) throw, and the swallowing Catch
                                ' below keeps the default cycle. The first entry decides the cycle
                                ' even when the list holds several.
                                Dim PriceInfo As List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo))(Rdr("PackagePriceDetails"))
                                BillCycleId = PriceInfo(0).GetPanelBillingCycleId()
                                Rdr.Close()
                            Else
                                ' Throw with no argument rethrows the same exception, which the
                                ' enclosing empty Catch then absorbs.
                                Throw
                            End If
                        End Try
                    End If
                Catch ex As Exception
                End Try
                ' h stays Nothing for types 8, 10 and any unlisted type. That ends in
                ' Functionality_Not_Supported at the check after the Select.
                Dim h As Hosting.ServiceHostingBase = Nothing
                ' orderedHostingType is text while the cases are integers, so Visual Basic
                ' converts it to a number for each comparison, and "21" matches Case 21. A
                ' non-numeric value throws, and the outer Catch returns Plugin_Error.
                Select Case orderedHostingType
                    Case 1
                        h = New RendaVik.TalriRel.BusinessObjects.Hosting.WebHosting()
                    Case 2
                        Dim m_h As New RendaVik.TalriRel.BusinessObjects.Hosting.MiscHosting
                        ' Misc hosting is always ordered with quantity 1.
                        m_h.Quantity = 1
                        h = m_h
                    Case 5
                        h = New RendaVik.TalriRel.BusinessObjects.Hosting.DedicatedHosting()
                    ' These types match a case with no body, so h stays Nothing. They end exactly
                    ' as an unlisted type does.
                    Case 8, 10
                    Case 14
                        'create crm instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "crm custom fields validation start", True)
                        ' The required fields are checked one after another, and only the first
                        ' missing one is reported. The R it sets is examined just after the chain.
                        Dim m_ch As New Hosting.SaaSHosting.CRMHosting
                        ' For reseller packages only currency, locale and ifdsiteurl are required.
                        ' Only the first missing field is reported.
                        If Not hshCustomFields.Contains("adminemail") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "adminemail custom field is missing")
                        ElseIf Not hshCustomFields.Contains("adminfirstname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "adminfirstname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("adminlastname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "adminlastname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("currency") Then
                            ' currency, locale and ifdsiteurl are required for every CRM package,
                            ' reseller or not, because the server, currency and locale lookups
                            ' below cannot run without them.
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "currency custom field is missing")
                        ElseIf Not hshCustomFields.Contains("locale") Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "locale custom field is missing")
                        ElseIf Not hshCustomFields.Contains("orgdisplayname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "orgdisplayname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("ifdsiteurl") Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "ifdsiteurl custom field is missing")
                        End If
                        ' R can still hold the successful response from creating the customer or
                        ' reseller above, so only a failed R means a required field is missing. A
                        ' successful one falls through to building the CRM object.
                        If R IsNot Nothing Then
                            If Not R.ResponseStatus Then
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                Return R
                            End If
                        End If
                        ' IIf evaluates both arms, so the custom field is read even for reseller
                        ' packages. The Hashtable indexer gives Nothing for a missing key, so this
                        ' never throws, and CType turns the chosen value into a String.
                        m_ch.AdminEmail = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("adminemail")), String)
                        m_ch.AdminfirstName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("adminfirstname")), String)
                        m_ch.AdminLastName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("adminlastname")), String)
                        'Get ifdsiteurl
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching crm server on the basis of ifdsiteurl :" & hshCustomFields("ifdsiteurl"), True)
                        ' The text "0" marks that no server has been found. SGMemberId values are
                        ' stored as text so that the check below can compare them with it.
                        Dim ServerId As String = "0"
                        Try

                            ' Each row returned for the package carries an IFDSiteUrl and an
                            ' SGMemberId. The loop stops at the first row whose URL matches.
                            Rdr = RendaVik.TalriRel.DBCore.CRMHosting.GetSGMembersByPackageId(orderedProdId)
                            While Rdr.Read()
                                ' The server is chosen by a trimmed, case-insensitive match of the
                                ' IFD site URL. With no match, ServerId stays "0", which the check
                                ' below turns into Record_Not_Found.
                                If hshCustomFields("ifdsiteurl").ToString().ToLower.Trim() = Rdr("IFDSiteUrl").ToString.ToLower.Trim() Then
                                    ServerId = Rdr("SGMemberId").ToString()
                                    Exit While
                                End If
                            End While
                            Rdr.Close()
                        Catch ex As Exception
                            ' Any failure of this lookup, even a connection error, is reported as
                            ' Record_Not_Found for the server and not as a database error.
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "CRM server against given IFDSiteUrl was not found in talrirel database")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Finally
                            If Rdr IsNot Nothing Then
                                If Not Rdr.IsClosed Then
                                    Rdr.Close()
                                End If
                                Rdr = Nothing
                            End If
                        End Try
                        If ServerId = "0" Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "CRM server against given IFDSiteUrl was not found in talrirel database")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        End If
                        'Get currency id
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching currencyid for selected currency: " & hshCustomFields("currency"), True)
                        ' Only the ISO symbol in brackets is looked up, e.g. "Euro (EUR)" gives
                        ' "EUR". A value without "(" is refused as badly formatted.
                        Dim currencyId As String = hshCustomFields("currency")
                        If currencyId.Contains("(") Then
                            ' Split takes the text after the first "(" and then drops a trailing
                            ' ")", so "US Dollar (USD)" gives "USD". Text after the bracket, as in
                            ' "Euro (EUR) zone", stays in the symbol, and the lookup then fails.
                            Dim currencySymbol = currencyId.Split("(")(1).Trim().TrimEnd(")")
                            Try
                                Rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetCurrencyByCurrencyCode(currencySymbol)
                                Rdr.Read()
                                ' currencyId is reused. It held the custom-field text and now
                                ' holds the CurrencyID column, which CInt converts further down.
                                currencyId = Rdr("CurrencyID")
                            Catch ex As Exception
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "record against given currency was not found in talrirel database")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                Return R
                            Finally
                                If Rdr IsNot Nothing Then
                                    If Not Rdr.IsClosed Then
                                        Rdr.Close()
                                    End If
                                End If
                                Rdr = Nothing
                            End Try
                        Else
                            ' Returned before any currency lookup when the value has no "(", for
                            ' example "USD" on its own.
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Invalid_Format_Input_Parameters, "currency value is not valid please follow input format as : 'Currency Name (ISO Symbol)'  e.g. 'US Dollar (USD)'")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        End If
                        'Get locale id
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching localeid for selected locale: " & hshCustomFields("locale"), True)
                        ' The locale name is turned into the package's CRM locale id. A missing
                        ' row stops the order.
                        Dim localeId As String = hshCustomFields("locale")
                        Try
                            ' The locale name is resolved against this package and the CRM
                            ' platform. A missing row and any other error both give
                            ' Record_Not_Found.
                            Rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetPackageLocaleByLocaleName(orderedProdId, ResellerHostPlatform.CRM, localeId)
                            Rdr.Read()
                            localeId = Rdr("SPLocaleId")
                        Catch ex As Exception
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "record against given locale was not found in talrirel database")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Finally
                            If Rdr IsNot Nothing Then
                                If Not Rdr.IsClosed Then
                                    Rdr.Close()
                                End If
                            End If
                            Rdr = Nothing
                        End Try
                        ' Both conversions read ids that came from rows above. A non-numeric value
                        ' would end in the outer Catch as Plugin_Error.
                        m_ch.CurrencyId = CInt(currencyId)
                        m_ch.LocaleId = CInt(localeId)
                        m_ch.ADUserId = 0
                        ' For reseller packages the organisation display name, unique name and OU
                        ' name are all empty strings, as are the admin fields set earlier.
                        m_ch.OrganizationDispalyName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("orgdisplayname")), String)
                        m_ch.OrganizationUniqueName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                        m_ch.ServerId = CInt(ServerId)
                        ' The OU receives the same organizationname value as
                        ' OrganizationUniqueName.
                        m_ch.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                        m_ch.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                        h = m_ch
                    Case 16
                        'create exchange instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "exchange custom field(s) validation start", True)
                        ' Exchange needs only organizationname, and only for non-reseller
                        ' packages. For resellers the OU name is an empty string.
                        If Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Else
                            Dim m_exc As New Hosting.SaaSHosting.ExchangeHosting
                            m_exc.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                            m_exc.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                            h = m_exc
                        End If
                    Case 17
                        'create share point instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "sharepoint custom fields validation start", True)
                        ' SharePoint checks organizationname, adminemail, adminname, locale,
                        ' portaldescription, portalname and portaltitle in that order. Only locale
                        ' is required for reseller packages.
                        If Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("adminemail") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "adminemail custom field is missing")
                        ElseIf Not hshCustomFields.Contains("adminname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "adminname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("locale") Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "locale custom field is missing")
                        ElseIf Not hshCustomFields.Contains("portaldescription") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "portaldescription custom field is missing")
                        ElseIf Not hshCustomFields.Contains("portalname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "portalname custom field is missing")
                        ElseIf Not hshCustomFields.Contains("portaltitle") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "portaltitle custom field is missing")
                        End If
                        ' As in the CRM branch, R may already hold a successful customer-creation
                        ' response. Only a response with ResponseStatus False stops the order
                        ' here.
                        If R IsNot Nothing Then
                            If Not R.ResponseStatus Then
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                Return R
                            End If
                        End If
                        'Get locale id
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching localeid for selected locale: " & hshCustomFields("locale"), True)
                        ' The raw locale name is reused as localeId and replaced by the SPLocaleId
                        ' column. CInt converts it when it is assigned to m_sp.
                        Dim localeId As String = hshCustomFields("locale")
                        Try
                            ' Same lookup as for CRM, but against the SharePoint platform. This
                            ' failure returns without a log entry.
                            Rdr = RendaVik.TalriRel.DBCore.SystemSettings.GetPackageLocaleByLocaleName(orderedProdId, ResellerHostPlatform.SharePoint, localeId)
                            Rdr.Read()
                            localeId = Rdr("SPLocaleId")
                        Catch ex As Exception
                            ' Unlike the CRM branch, this Return does not log, but the Finally
                            ' still closes the reader.
                            Return New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "record against given locale was not found in talrirel database")
                        Finally
                            If Rdr IsNot Nothing Then
                                If Not Rdr.IsClosed Then
                                    Rdr.Close()
                                End If
                            End If
                            Rdr = Nothing
                        End Try

                        ' This lookup is outside any inner Try, so a missing provider row becomes
                        ' a Plugin_Error from the outer Catch.
                        Rdr = RendaVik.TalriRel.DBCore.SharePoint.Common.GetProviderByPackageId(orderedProdId)
                        Rdr.Read()
                        ' The provider id is kept as text and compared with "3" and "5" further
                        ' down.
                        Dim providerId As String = Rdr("ProviderId")
                        Rdr.Close()
                        Dim m_sp As New Hosting.SaaSHosting.SharePointHosting
                        m_sp.AdminEmail = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("adminemail")), String)
                        m_sp.AdminUserName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("adminname")), String)
                        m_sp.AdminUserId = 0
                        m_sp.LocaleId = CInt(localeId)
                        m_sp.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                        m_sp.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                        m_sp.PortalDescription = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("portaldescription")), String)
                        m_sp.PortalName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("portalname")), String)
                        m_sp.PortalTitle = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("portaltitle")), String)
                        ' The same reseller rule for DomainName is applied to h again after the
                        ' Select Case, so both assignments agree.
                        m_sp.DomainName = CType(IIf(IsResellerPackage = True, String.Empty, domainName), String)

                        ' Reseller packages skip the provider checks entirely, so they never need
                        ' a portal template.
                        If IsResellerPackage = False Then
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "sharepoint provider specific custom field validations start for multitenant providers", True)
                            'ensure sharepoint product is multitenant portal hosting
                            If providerId = "3" Or providerId = "5" Then
                                ' Only provider ids "3" and "5" require portaltemplate. For any
                                ' other provider TemplateId keeps the object's default.
                                If Not hshCustomFields.Contains("portaltemplate") Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "portaltemplate custom field is missing (required only for sharepoint multi-tenant providers)")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                    Return R
                                Else
                                    'Get portal template
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "fetching sharepoint portal template code for selected portal template: " & hshCustomFields("portaltemplate"), True)
                                    ' Template titles are compared case-insensitively. No match
                                    ' leaves the id empty, which is refused below.
                                    Dim spPortalTemplateTitle As String = hshCustomFields("portaltemplate")
                                    Dim spPortalTemplateId As String = String.Empty
                                    Try
                                        ' Templates are read for the package. Any error while
                                        ' reading them is reported as Record_Not_Found for the
                                        ' templates.
                                        Rdr = RendaVik.TalriRel.DBCore.SharePoint.Common.GetSPPackagePortalTemplates(orderedProdId)
                                        While Rdr.Read()
                                            ' The custom-field text is compared without trimming,
                                            ' so a title with a trailing space finds no match.
                                            If spPortalTemplateTitle.ToLower = Rdr("SPTemplateTitle").ToString.ToLower Then
                                                spPortalTemplateId = Rdr("SPTemplateId")
                                                Exit While
                                            End If
                                        End While
                                        Rdr.Close()
                                    Catch ex As Exception
                                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Record_Not_Found, "portal templates against associated talrirel product were not found in talrirel database")
                                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                        Return R
                                    Finally
                                        If Rdr IsNot Nothing Then
                                            If Not Rdr.IsClosed Then
                                                Rdr.Close()
                                            End If
                                        End If
                                    End Try
                                    ' An empty id after the loop means no template title matched,
                                    ' and that is reported as Invalid_Format_Input_Parameters.
                                    If String.IsNullOrEmpty(spPortalTemplateId) Then
                                        R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Invalid_Format_Input_Parameters, "invalid portal template was provided. Portal template was not found against associated talrirel product were not found in talrirel database")
                                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                                        Return R
                                    End If
                                    m_sp.TemplateId = spPortalTemplateId
                                End If
                            End If
                        End If
                        h = m_sp
                    Case 18
                        'create skype instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Skype4B custom fields validation start", True)
                        ' This case follows the Exchange pattern: organizationname only, and only
                        ' for non-reseller packages.
                        If Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Else
                            Dim m_sky As New Hosting.SaaSHosting.LyncHosting
                            m_sky.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                            m_sky.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                            h = m_sky
                        End If
                    Case 19
                        'create virtual private server instance
                        Dim m_vps As New Hosting.VPSHosting
                        ' An absent or empty diskimage keeps the VPS default.
                        If hshCustomFields.ContainsKey("diskimage") Then
                            ' Presence is checked first, then Nothing and empty text, so only a
                            ' non-empty value replaces the image. The value is assigned untrimmed.
                            If Not hshCustomFields("diskimage") Is Nothing AndAlso Not String.IsNullOrEmpty(CStr(hshCustomFields("diskimage"))) Then
                                m_vps.DiskImage = hshCustomFields("diskimage")
                            End If
                        End If
                        h = m_vps
                    Case 21 'create o365 subscription instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "O365 CSP subscription request start", Utility.IsExtendedLoggingEnabled())
                        ' The tenant prefix stays empty for reseller packages, because the name
                        ' checks below run only for non-reseller ones.
                        Dim TenantPrefix As String = String.Empty
                        ' Reseller packages send no tenant prefix. Otherwise a trimmed name of 1
                        ' to 27 characters is required, e.g. "shop42".
                        If IsResellerPackage = False Then
                            If Not hshCustomFields.Contains("tenantname") And IsResellerPackage = False Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "tenantname custom field is missing")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' The pattern is tested on the trimmed value. Inside the brackets "|"
                            ' is a literal character, so besides letters and digits it also admits
                            ' "|". For example "shop42" passes, while "shop-42" and any
                            ' 28-character name fail.
                            If Not System.Text.RegularExpressions.Regex.IsMatch(hshCustomFields("tenantname").ToString.Trim(), "^[0-9|a-z|A-Z]{1,27}$") Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Invalid tenant name. must contain only numbers, alphabets and length must not exceed 27 characters.")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' The same trimmed value that passed the pattern becomes TenantPrefix.
                            TenantPrefix = hshCustomFields("tenantname").ToString.Trim()
                        End If

                        'Retrieve the associated O365 server resource container
                        Dim srvrRsrc = Hosting.HostingPlan.GetPlanResource(CInt(orderedProdId), ResourceGrouping.O365Server)
                        'Retrieve the associated O365 partner
                        Dim csppartnerid As Integer
                        Dim cspprodcntryid As Integer
                        Dim O365LocaleId As Integer
                        Dim cspcntrycode As String
                        ' The package row supplies the CSP country, partner profile and locale
                        ' used for every O365 lookup below.
                        Using rdr2 = RendaVik.TalriRel.DBCore.Products.GetProduct(orderedProdId, MPHeader.CompanyId)
                            rdr2.Read()
                            ' Country, partner profile and locale ids come from the package row.
                            ' The country id feeds the CSP country lookup, the offer and product
                            ' queries, and the agreement lookup.
                            cspprodcntryid = rdr2("CountryID")
                            csppartnerid = rdr2("PartnerProfileID")
                            O365LocaleId = rdr2("LocaleID")
                        End Using
                        Dim cspcntryname As String
                        ' The CSP country's two-letter ISO code, not the customer's country,
                        ' selects the state and postal code rules below.
                        Using cspcntrydetails = RendaVik.TalriRel.DBCore.OCS.GetCountryInformation(cspprodcntryid)
                            cspcntrydetails.Read()
                            cspcntryname = cspcntrydetails("CountryName")
                            cspcntrycode = cspcntrydetails("Country_ISO_2")
                        End Using
                        Dim stateRequired As Boolean
                        Dim statecodes As String
                        Dim ziprequired As Boolean
                        Dim zipRegex As String
                        Dim zipmask As String
                        Using cspcntryrules = RendaVik.TalriRel.DBCore.Common.GetCountryStatePostalCodeRulesByCountryID(cspcntrycode)
                            cspcntryrules.Read()
                            ' IsStateRequired and IsPostalCodeRequired decide which address checks
                            ' run. PostalCodeRegex and PostalCodeMask are used only when a postal
                            ' code is required.
                            stateRequired = cspcntryrules("IsStateRequired")
                            ziprequired = cspcntryrules("IsPostalCodeRequired")
                            statecodes = cspcntryrules("StateCodes")
                            zipRegex = cspcntryrules("PostalCodeRegex")
                            zipmask = cspcntryrules("PostalCodeMask")
                        End Using
                        ' statecode starts as the state name. It becomes the code only when the
                        ' name exactly matches a state of the customer's country, and lookup
                        ' failures keep the name.
                        Dim statecode As String = C.State.StateName
                        If IsResellerPackage = False Then
                            ' The requirement comes from the CSP country, while the state lookup
                            ' uses the customer's own country id, and the two can differ.
                            If stateRequired AndAlso Not String.IsNullOrEmpty(C.State.StateName) Then
                                Try
                                    Using rdr3 = RendaVik.TalriRel.DBCore.SystemSettings.GetStates(C.Country.CountryId)
                                        While rdr3.Read()
                                            ' Names are compared after trimming but with case, so
                                            ' "Texas" matches "Texas " and not "texas". A lookup
                                            ' error keeps the name as sent.
                                            If (rdr3("Name").ToString.Trim.Equals(C.State.StateName.Trim)) Then
                                                statecode = rdr3("Code").ToString
                                                Exit While
                                            End If
                                        End While
                                    End Using
                                Catch ex As Exception
                                End Try
                            ElseIf stateRequired Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "country state is missing and is required for selected country. set country state in WHMCS user")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' When a postal code is required it must be present and must match the
                            ' country's regex. A missing zip and a malformed one give separate
                            ' messages.
                            If ziprequired Then
                                If String.IsNullOrEmpty(C.Zip) Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "zip/postal code is required for selected country. set zip/postal code in WHMCS user")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End If
                                ' zipRegex comes from the CSP country rules, and zipmask is shown
                                ' to the user only as a readable pattern.
                                If Not String.IsNullOrEmpty(C.Zip) AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(C.Zip, zipRegex) Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "invalid zip/postal code. Valid zip/postal code should follow [" + zipmask + "] pattern in WHMCS user")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End If
                            End If
                        End If

                        'Retrieve the associated CSP partner
                        Dim csppartnerprofile = RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations.GetCSPProfile(csppartnerid)

                        'Create the object.
                        Dim o365Hosting As New Hosting.SaaSHosting.O365Hosting()
                        ' The company name falls back to the ordered domain. IIf returns Object,
                        ' which is converted to String on assignment.
                        o365Hosting.CompanyName = IIf(String.IsNullOrEmpty(C.CompanyName), domainName, C.CompanyName)
                        ' A server resource quantity of 1 links the tenant to a local hosted
                        ' organisation, which requires the organizationname custom field.
                        If IsResellerPackage = False AndAlso srvrRsrc.ResourceQuantity = 1 Then
                            ' The flag is set before the organisation name is validated. A failed
                            ' check returns at once, and the half-built object is discarded.
                            o365Hosting.LinkedWithLocalOrg = True
                            If Not hshCustomFields.Contains("organizationname") Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field for associated server package is required and is missing")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(hshCustomFields("organizationname").ToString(), "^([a-z|A-Z|_|\-|\.| ]([0-9]{0,20}))+$") Then
                                ' Reached when the name fails the pattern. The pattern allows
                                ' repeated groups of one letter, underscore, hyphen, dot, space or
                                ' "|", each followed by up to 20 digits. A name must begin with
                                ' one of those characters, so "Acme 2024 Ltd" passes and "9lives"
                                ' fails.
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Invalid organization name. must start with an alphabet and contain only numbers, alphabets, hyphen, underscore and period/dot characters.")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' The organisation name is stored as sent, untrimmed. It is also the
                            ' key for the hosted organisation lookup below.
                            o365Hosting.OU.OrganizationName = CStr(hshCustomFields("organizationname"))
                            ' When both the customer company name and domainName are empty, the
                            ' organisation name becomes the company name.
                            o365Hosting.CompanyName = IIf(String.IsNullOrEmpty(o365Hosting.CompanyName), hshCustomFields("organizationname"), o365Hosting.CompanyName)
                            Try
                                ' An existing hosted organisation with this name for C.CustomerId
                                ' is reused. Any failure, including not found, marks a new
                                ' organisation with id 0.
                                Using orgRdr = RendaVik.TalriRel.DBCore.ActiveDirectory.GetHostedOrg(CStr(hshCustomFields("organizationname")), C.CustomerId)
                                    ' Only the first row is read. Reaching it marks the
                                    ' organisation as existing and takes its HostedOrgID. If the
                                    ' reader has no row, the column read throws, and the Catch
                                    ' treats it as a new organisation.
                                    orgRdr.Read()
                                    o365Hosting.IsNewOrg = False
                                    o365Hosting.OU.OrganizationId = orgRdr("HostedOrgID")
                                End Using
                            Catch
                                o365Hosting.IsNewOrg = True
                                o365Hosting.OU.OrganizationId = 0
                            End Try
                        Else
                            o365Hosting.LinkedWithLocalOrg = False
                        End If
                        'Get a valide CSP agreement
                        If IsResellerPackage = False AndAlso csppartnerid > 0 Then
                            ' This block is reached only for non-reseller packages with a partner
                            ' profile id above zero. Otherwise MSAgreementTemplateId keeps its
                            ' default.
                            Try
                                Dim cspcntrylcd As String
                                ' The product's locale gives the culture, and its country gives
                                ' the ISO code. Both are passed to the agreement lookup.
                                Using rdr4 = RendaVik.TalriRel.DBCore.SystemSettings.GetLocale(O365LocaleId)
                                    rdr4.Read()
                                    cspcntrylcd = rdr4("Culture")
                                    rdr4.Close()
                                End Using
                                Dim cspcntrycd As String
                                Using rdr5 = RendaVik.TalriRel.DBCore.SystemSettings.GetCountry(cspprodcntryid)
                                    rdr5.Read()
                                    cspcntrycd = rdr5("Country_ISO_2")
                                    rdr5.Close()
                                End Using
                                ' The OnlineServices agreement template is fetched for the
                                ' product's locale and country. Any failure, including no such
                                ' agreement, leaves the template empty, and the order is refused as not accepted.
                                Dim Agrmnts = New List(Of RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementMetaData)(RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations.GetMicrosoftAgreements(csppartnerprofile, cspcntrylcd, cspcntrycd))
                                Dim msagrmnt = Agrmnts.Find(Function(a) a.AgreementType = RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements.AgreementType.OnlineServices)
                                o365Hosting.MSAgreementTemplateId = msagrmnt.TemplateId
                            Catch
                            End Try
                        End If
                        'set object properties
                        o365Hosting.DomainName = domainName
                        ' The order always asks for a new tenant, named by TenantPrefix, which is
                        ' empty for reseller packages.
                        o365Hosting.IsExistingTenant = False
                        o365Hosting.TenantPrefix = TenantPrefix
                        o365Hosting.Address1 = C.Address1
                        o365Hosting.Address2 = C.Address2
                        o365Hosting.City = C.City
                        o365Hosting.ZipORpostalCode = C.Zip
                        o365Hosting.FirstName = C.FirstName
                        o365Hosting.LastName = C.LastName
                        o365Hosting.Email = C.PrimaryEmail
                        o365Hosting.PhoneNumber = C.Phone
                        o365Hosting.StateORProvince = statecode
                        ' Keys containing "#" are add-ons and go to sharedmailboxes. All other
                        ' positive keys without the "mc-" prefix go to subscriptions. Both keep
                        ' the lowered, trimmed key and the trimmed value.
                        Dim subscriptions = New Dictionary(Of String, String)
                        Dim sharedmailboxes = New Dictionary(Of String, String)
                        'If O365 subscription quantity was specified, save it
                        If Not configoptions Is Nothing Then
                            ' A configoptions value that is not exactly an XmlNode array leaves
                            ' both dictionaries empty and still logs success. The order then
                            ' reaches ValidateOrder with no subscriptions.
                            If configoptions.GetType() Is GetType(System.Xml.XmlNode()) Then
                                Dim configoptionItem As XmlElement
                                For Each configoption As System.Xml.XmlNode In CType(configoptions, System.Xml.XmlNode())
                                    configoptionItem = CType(configoption, System.Xml.XmlElement)
                                    Dim cfgOptnKeyValue As Integer = 0
                                    If Not configoptionItem.GetElementsByTagName("value") Is Nothing AndAlso Not configoptionItem.GetElementsByTagName("value")(0) Is Nothing AndAlso Not String.IsNullOrEmpty(configoptionItem.GetElementsByTagName("value")(0).InnerText) AndAlso
                                     Integer.TryParse(configoptionItem.GetElementsByTagName("value")(0).InnerText, cfgOptnKeyValue) Then
                                        ' Keys beginning with "mc-", the prefix the MimeCast path
                                        ' strips, are skipped. For example "mc-12" with 5 is
                                        ' ignored, while "office 365 e1" with 5 becomes a
                                        ' subscription. Two keys that are equal after lowering and
                                        ' trimming make Add throw, ending in the outer Catch as
                                        ' Plugin_Error.
                                        If cfgOptnKeyValue > 0 AndAlso Not configoptionItem.GetElementsByTagName("key")(0).InnerText.ToLower.Trim.StartsWith("mc-") Then
                                            If configoptionItem.GetElementsByTagName("key")(0).InnerText.ToLower.Trim.Contains("#") Then
                                                sharedmailboxes.Add(configoptionItem.GetElementsByTagName("key")(0).InnerText.ToLower.Trim, configoptionItem.GetElementsByTagName("value")(0).InnerText.Trim)
                                            Else
                                                subscriptions.Add(configoptionItem.GetElementsByTagName("key")(0).InnerText.ToLower.Trim, configoptionItem.GetElementsByTagName("value")(0).InnerText.Trim)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Offers from Configurable options were fetched successfully", True)
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Finding offer with name specified in whmcs configurable options", True)
                        Else
                            ' A Nothing configoptions stops the O365 order here, since its
                            ' subscriptions come only from config options.
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "No offers via WHMCS configurable options were received")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                            Return R
                        End If
                        'Get all the offers
                        Dim o365Offers As DataTable = Nothing
                        ' Errors while loading offers are swallowed, which leaves o365Offers as
                        ' Nothing. Top-level keys can then match only through the product
                        ' catalogue.
                        Try
                            o365Offers = RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations.GetAllCSPPackageOffersWithPrice(orderedProdId, PayGrpId, BillCycleId, cspprodcntryid, O365LocaleId)
                        Catch
                        End Try
                        Dim cspproducts As DataTable = Nothing
                        Try
                            ' Catalogue products are fetched for the partner, country, locale,
                            ' payment group and package. Errors are swallowed and leave
                            ' cspproducts as Nothing.
                            cspproducts = RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations.GetCSPPlan3rdPartyProducts(Nothing, MPHeader.CompanyId, csppartnerid, cspprodcntryid, O365LocaleId, PayGrpId, orderedProdId, String.Empty, String.Empty, String.Empty, -1S, -1S, False, -1)
                            ' Only products mapped to the plan (PPPId, ProdDetailId) and not
                            ' removed from the backend are kept.
                            cspproducts.DefaultView.RowFilter = "PPPId > 0 AND ProdDetailId > 0 AND IsRemovedFromBackend = 0"
                            ' ToTable materialises the filtered view, so later Select calls search
                            ' only the kept rows.
                            cspproducts = cspproducts.DefaultView.ToTable()
                        Catch
                        End Try
                        ' Top-level subscriptions are collected first and add-ons after them. All
                        ' of them end up in O365SubscriptionsList.
                        Dim o365Subscriptions As New List(Of Hosting.SaaSHosting.O365Subscription)

                        ' Each key is matched first against custom offers by exact name, then
                        ' against the catalogue in the "Title:Term:Cycle" form.
                        For Each sbscrptn As String In subscriptions.Keys
                            'Get the number of products selected
                            Dim prodnamekey = sbscrptn
                            ' Term and cycle are set only on the catalogue path, and only the
                            ' catalogue branch of the match below reads them.
                            Dim prdtrmdrtn As String
                            Dim prdbllngcycle As RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType
                            'First try on Offers
                            Dim sbscrpns() As DataRow = Nothing
                            If o365Offers IsNot Nothing Then
                                ' Single quotes are doubled so the name is a valid DataTable
                                ' filter literal. DataTable comparisons are case-insensitive by
                                ' default, so the lowered key can still match a mixed-case
                                ' CustomOfferName.
                                sbscrpns = o365Offers.Select("CustomOfferName = '" + sbscrptn.Replace("'", "''") + "'")
                            End If
                            Dim subscrpn() As DataRow = Nothing
                            ' The CSP product catalogue is tried only when no custom offer matched
                            ' and the key has a colon. The expected form is "Title:Term:Cycle",
                            ' e.g. "office 365 e1:p1m:monthly". A key with only one colon passes
                            ' the length check, and then fails at prodnameparts(2) with the
                            ' invalid billing cycle response.
                            If cspproducts IsNot Nothing AndAlso (sbscrpns Is Nothing OrElse sbscrpns.Length < 1) AndAlso prodnamekey.Contains(":") Then
                                ' prodnamekey briefly becomes just the title for the lookups and
                                ' messages. It is rebuilt after the match.
                                Dim prodnameparts() As String = prodnamekey.Split(CChar(":"))
                                prodnamekey = prodnameparts(0)
                                If prodnameparts.Length < 2 Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected product [" + prodnamekey + "]  does not contain Term duration and/or billing cycle. Specify as Prod Title:TermDuration:BillingCycle e.g. Office 365 E1:P1M-Monthl. See Integration guide for possible values for Term duration (Commitment) and billing cycles")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End If
                                prdtrmdrtn = prodnameparts(1)
                                ' Only P1M and P1Y are accepted, in any letter case, so "p1y"
                                ' passes and "P3Y" is refused.
                                If Not (prdtrmdrtn.Equals("P1M", StringComparison.OrdinalIgnoreCase) OrElse prdtrmdrtn.Equals("P1Y", StringComparison.OrdinalIgnoreCase)) Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected product [" + prodnamekey + "]  has invalid Term duration specified. Please specify 'P1M' or 'P1Y'")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End If
                                Try
                                    ' Enum.Parse ignores case here. A parsed value equal to the
                                    ' enum's zero value is rejected as well, and any parse or
                                    ' index failure returns the invalid billing cycle response.
                                    prdbllngcycle = [Enum].Parse(GetType(RendaVik.O365.DataModels.Entities.CSP.Products.BillingCycleType), prodnameparts(2), True)
                                    If prdbllngcycle = Nothing Then Throw New ArgumentException("Unknown billing cycle type")
                                Catch
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected product [" + prodnamekey + "]  has invalid billing cycle specified. Please specify 'Monthly', 'Annual', 'OneTime' or 'None'")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End Try
                                ' The row filter is repeated on the already filtered table. The
                                ' title is matched against ProdTitle or SkuTitle, with single
                                ' quotes doubled.
                                subscrpn = cspproducts.Select("PPPId > 0 AND ProdDetailId > 0 AND IsRemovedFromBackend = 0 AND (ProdTitle = '" + prodnamekey.Replace("'", "''") + "' OR SkuTitle = '" + prodnamekey.Replace("'", "''") + "')")
                                ' prodnamekey is put back to the full original key because
                                ' subscriptions(prodnamekey) below must use the exact dictionary
                                ' key, e.g. "office 365 e1:p1m:monthly", not just the title.
                                prodnamekey = String.Join(":", prodnameparts)
                            End If
                            ' No match on either path ends the whole order. One unknown key
                            ' therefore refuses every other subscription in it as well.
                            If (sbscrpns Is Nothing OrElse sbscrpns.Length < 1) AndAlso (subscrpn Is Nothing OrElse subscrpn.Length < 1) Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected offer/product [" + prodnamekey + "]  does not exist in associated server package")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' A key without "#" must not name an offer flagged as an add-on.
                            If Not sbscrpns Is Nothing AndAlso sbscrpns.Length > 0 AndAlso Convert.ToBoolean(sbscrpns(0)("IsAddOn")) Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Offer [" + prodnamekey + "] passed as top level offer from WHMCS , whereas it is marked as AddOn on server. Please use AddOn marking format as suggested in server module integration guide for subscribing Addons.")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' A custom-offer match wins. The catalogue is searched only when no
                            ' offer matched, so at most one of the two arrays holds rows.
                            If Not sbscrpns Is Nothing AndAlso sbscrpns.Length > 0 Then
                                o365Subscriptions.Add(New RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                                  .OfferId = CInt(sbscrpns(0)("OfferId")),
                                                  .MSOfferId = sbscrpns(0)("MSOfferId").ToString,
                                                  .Quantity = CInt(subscriptions(prodnamekey)),
                                                  .UnitPrice = CDbl(sbscrpns(0)("UnitPrice")),
                                                  .SubscriptionName = CStr(sbscrpns(0)("CustomOfferName")),
                                                  .IsProvisioned = False,
                                                  .MSStatus = 0})
                            ElseIf Not subscrpn Is Nothing AndAlso subscrpn.Length > 0 Then
                                ' The catalogue row's PackagePriceDetails JSON lists every price
                                ' of the product. The reseller filter below may narrow that list
                                ' before the term and cycle are matched.
                                Dim pckgprcdtls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo))(subscrpn(0)("PackagePriceDetails"))
                                'If current talrirel company is reseller and he has allocated package price information for the product, use that price
                                '- if the config option to see only allocated and allowed products is set, then remove all prices except for
                                '  the product items which were allocated.
                                If MPHeader.CompanyId > 1 AndAlso Not RendaVik.TalriRel.DBCore.Clients.IsCommissionReseller(MPHeader.CompanyId) Then
                                    Dim allocatedProdsPrices As New List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)
                                    ' Allocation rows come either as one PackagePriceDetails list
                                    ' or as single BillingDetails rows for the product and SKU.
                                    Using allocRdr = RendaVik.TalriRel.DBCore.O365Hosting.GetResellerCSPAllocatedProductDetails(Nothing, MPHeader.CompanyId, csppartnerid, cspprodcntryid, O365LocaleId, subscrpn(0)("ProdId"), subscrpn(0)("SkuId"))
                                        Do While allocRdr.Read()
                                            ' A PackagePriceDetails column gives the whole price
                                            ' list in one row and ends the loop. BillingDetails
                                            ' rows each add one price, so every row for the same
                                            ' SKU is read.
                                            If allocRdr.HasColumn("PackagePriceDetails") Then
                                                allocatedProdsPrices = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo))(allocRdr("PackagePriceDetails"))
                                                Exit Do
                                            ElseIf allocRdr.HasColumn("BillingDetails") Then
                                                'Ensure all entries from the same sku are added
                                                allocatedProdsPrices.Add(Newtonsoft.Json.JsonConvert.DeserializeObject(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)(allocRdr("BillingDetails")))
                                            End If
                                        Loop
                                        allocRdr.Close()
                                    End Using
                                    ' Only allocated prices marked IsSelectedInPackage count as
                                    ' allowed.
                                    Dim filteredlist = allocatedProdsPrices.FindAll(Function(price) price.IsSelectedInPackage)
                                    Dim diffnewprds As New List(Of RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo)
                                    For Each pri In pckgprcdtls
                                        ' Pairing relies on SkuPriceInfo.Equals. Every package
                                        ' price without an equal allowed price is marked for
                                        ' removal.
                                        If Not filteredlist.Exists(Function(fpp) fpp.Equals(pri)) Then
                                            'Current price was not attained because product was allocated to reseller, so
                                            'remove it from package as per the reseller settings.
                                            diffnewprds.Add(pri)
                                        End If
                                    Next
                                    ' Removal happens in a second loop, because removing items
                                    ' from pckgprcdtls while enumerating it would throw.
                                    For Each delpri In diffnewprds
                                        pckgprcdtls.Remove(delpri)
                                    Next
                                End If
                                ' The chosen price must match both billing cycle and term. A
                                ' product whose prices were all removed by the reseller filter
                                ' above also ends here.
                                If Not pckgprcdtls.Exists(Function(price) price.BillingCycleType = prdbllngcycle AndAlso price.Term = prdtrmdrtn) Then
                                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected product [" + prodnamekey + "] with term duration '" + prdtrmdrtn + "' and billing cycle '" + CStr(prdbllngcycle) + "'  does not exist in associated server package")
                                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                    Return R
                                End If
                                ' The first price with the same cycle and term supplies UnitPrice,
                                ' taken from SalePrice, and the whole BillingDetails.
                                Dim prodprice = pckgprcdtls.Find(Function(price) price.BillingCycleType = prdbllngcycle AndAlso price.Term = prdtrmdrtn)
                                ' Catalogue subscriptions use ProdDetailId as OfferId and
                                ' "ProdId:SkuId" as MSOfferId. The name is the title part of the
                                ' key, for example "office 365 e1".
                                o365Subscriptions.Add(New RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                              .IsProvisioned = False,
                                              .IsUpgraded = False,
                                              .MSOfferId = String.Format("{0}:{1}", subscrpn(0)("ProdId"), subscrpn(0)("SkuId")),
                                              .MSSubscriptionId = Guid.Empty,
                                              .MSStatus = 0,
                                              .MSOfferName = subscrpn(0)("SkuTitle"),
                                              .O365HostingDetailId = 0,
                                              .O365HostingId = 0,
                                              .O365ParentSubscriptionId = Guid.Empty,
                                              .OfferId = CInt(subscrpn(0)("ProdDetailId")),
                                              .OfferName = subscrpn(0)("SkuTitle"),
                                              .ParentOfferId = 0,
                                              .Quantity = CInt(subscriptions(prodnamekey)),
                                              .SubscriptionName = prodnamekey.Split(CChar(":"))(0),
                                              .SubscriptionSetupDate = Date.Today,
                                              .UnitPrice = prodprice.SalePrice,
                                              .UpgradedFrom = 0,
                                              .IsCommercialSaaSProduct = True,
                                              .BillingDetails = prodprice,
                                              .DiscountInPercent = 0,
                                              .IsTrial = subscrpn(0)("IsTrial"),
                                              .SubscriptionProvVars = New RendaVik.TalriRel.Utility.SerializableDictionary(Of String, String)()
                                          })
                            End If
                            ' Consumed offer keys are taken out of configoptionsList so
                            ' SubmitWHMCSOrderConfigOptions does not handle them again. Find
                            ' compares the raw key text with the lowered, trimmed dictionary key,
                            ' and when nothing matches, Remove(Nothing) leaves the list unchanged.
                            configoptionsList.Remove(configoptionsList.Find(Function(confopt)
                                                                                Return confopt.SelectSingleNode("key").InnerText = sbscrptn
                                                                            End Function))
                        Next

                        ' Add-on keys take the form "offer name#parent OfferId", e.g. "shared
                        ' mailbox#1234". The parent must be among the top-level subscriptions
                        ' added in the loop above, so add-ons are handled only after that loop.
                        For Each sbc As String In sharedmailboxes.Keys
                            ' Only the first two "#" parts are used. Text before the first "#" is
                            ' the offer name, and the text after it is the parent OfferId.
                            Dim offername = sbc.Split("#")(0).Trim()
                            ' An empty or non-numeric parent part, for example "addon#x", makes
                            ' CInt below throw, and the order ends in the outer Catch as
                            ' Plugin_Error.
                            Dim sourceoffer = sbc.Split("#")(1).Trim()
                            Dim parentSbscrpn As RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting.O365Subscription
                            ' The parent is matched by OfferId. For custom offers that is the
                            ' OfferId column, and for catalogue products it is ProdDetailId.
                            If o365Subscriptions.Exists(Function(hostedOffer) hostedOffer.OfferId = CInt(sourceoffer)) Then
                                parentSbscrpn = o365Subscriptions.Find(Function(hostedOffer) hostedOffer.OfferId = CInt(sourceoffer))
                            Else
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Cannot subscribe addon offer [" + offername + "] when parent offer [" + sourceoffer + "] is not selected for subscription.")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' Add-ons are looked up only among custom offers. When offer loading
                            ' failed above, o365Offers is Nothing, this call throws, and the order
                            ' ends in the outer Catch.
                            Dim sBscrpn() = o365Offers.Select("CustomOfferName = '" + offername.Replace("'", "''") + "'")
                            If sBscrpn Is Nothing OrElse sBscrpn.Length < 1 Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Selected addon [" + offername + "] does not exist in associated server package")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If
                            ' An add-on key must name an offer flagged IsAddOn.
                            If Not Convert.ToBoolean(sBscrpn(0)("IsAddOn")) Then
                                R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "Offer [" + offername + "] passed as addon offer from WHMCS , whereas it is marked as top level offer on server.")
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return R
                            End If

                            ' The add-on's node is removed from configoptionsList by exact key
                            ' text. A node whose raw key differs in case or spacing stays in the
                            ' list.
                            Dim addonoffer = configoptionsList.Find(Function(confopt) confopt.SelectSingleNode("key").InnerText = sbc)
                            configoptionsList.Remove(addonoffer)

                            ' The add-on carries its parent's OfferId and its own quantity from
                            ' sharedmailboxes.
                            o365Subscriptions.Add(New RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting.O365Subscription() With {
                                              .OfferId = CInt(sBscrpn(0)("OfferId")),
                                              .ParentOfferId = parentSbscrpn.OfferId,
                                              .MSOfferId = sBscrpn(0)("MSOfferId").ToString,
                                              .Quantity = CInt(sharedmailboxes(sbc)),
                                              .UnitPrice = CDbl(sBscrpn(0)("UnitPrice")),
                                              .SubscriptionName = CStr(sBscrpn(0)("CustomOfferName")),
                                              .IsProvisioned = False,
                                              .MSStatus = 0})
                        Next
                        ' The fields that follow mirror the common settings applied to h after the
                        ' Select Case, so ValidateOrder sees a complete order.
                        o365Hosting.O365SubscriptionsList = o365Subscriptions
                        o365Hosting.CountryId = C.Country.CountryId
                        ' The locale comes from the customer, not from the package's O365 locale
                        ' used for offers and agreements.
                        o365Hosting.LocaleId = C.CustomerLocale.LocaleId
                        o365Hosting.CompanyId = MPHeader.CompanyId
                        o365Hosting.WHMCS_UserId = C.WHMCS_UserId
                        ' CInt throws for a non-numeric service id. Outside any inner Try, that
                        ' ends in the outer Catch as Plugin_Error.
                        o365Hosting.WHMCSHostingId = CInt(WServiceId)
                        o365Hosting.PaymentGroupId = PayGrpId
                        o365Hosting.Comments = "Order placed via whmcs custom module"
                        o365Hosting.CustomerId = CustomerId
                        o365Hosting.CycleId = BillCycleId
                        o365Hosting.DomainName = CType(IIf(IsResellerPackage = True, String.Empty, domainName), String)
                        o365Hosting.HasAddOns = False
                        o365Hosting.HostingTypeId = orderedHostingType
                        o365Hosting.PackageId = orderedProdId
                        o365Hosting.PaymentGroupId = PayGrpId
                        o365Hosting.SignUpDate = Date.Today
                        o365Hosting.Status = Hosting.Constants.ServiceStatus.Active

                        Try
                            ' The order is validated before it becomes h, and a failure is
                            ' returned in its formatted form without subscribing. The common
                            ' settings below then overwrite several fields already set here.
                            Dim o365validateres = o365Hosting.ValidateOrder()
                            ' ValidateOrder can fail either by its response or by an exception.
                            ' Both messages pass through FormatO365SubscribeServiceMessage, and
                            ' the exception path always answers Input_Parameters_Missing.
                            If Not o365validateres.ResponseStatus Then
                                o365validateres.ResponseMessage = Helper.FormatO365SubscribeServiceMessage(o365validateres.ResponseMessage)
                                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , o365validateres.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                                Return o365validateres
                            End If
                        Catch ex As Exception
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, Helper.FormatO365SubscribeServiceMessage(ex.Message))
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, Utility.IsExtendedLoggingEnabled())
                            Return R
                        End Try
                        h = o365Hosting

                    Case 22
                        'create RDS instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "RDS hosting custom field(s) validation start", True)
                        ' The RDS and work folder cases follow the Exchange pattern but also carry
                        ' domainName on the object unconditionally. The common code below still
                        ' blanks h.DomainName for reseller packages.
                        If Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Else
                            Dim m_rds As New Hosting.SaaSHosting.RDSHosting
                            m_rds.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                            m_rds.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                            m_rds.PrimaryDomainName = domainName
                            m_rds.DomainName = domainName
                            h = m_rds
                        End If
                    Case 23
                        'create Work Folder instance
                        Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Work folder hosting custom field(s) validation start", True)
                        If Not hshCustomFields.Contains("organizationname") And IsResellerPackage = False Then
                            R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Input_Parameters_Missing, "organizationname custom field is missing")
                            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                            Return R
                        Else
                            Dim m_wf As New Hosting.SaaSHosting.WorkfolderHosting
                            m_wf.OU = New Hosting.SaaSHosting.OrganizationalUnit()
                            m_wf.OU.OrganizationName = CType(IIf(IsResellerPackage = True, String.Empty, hshCustomFields("organizationname")), String)
                            m_wf.DomainName = domainName
                            h = m_wf
                        End If
                    ' Case Else leaves h as Nothing, just as types 8 and 10 do.
                    Case Else

                End Select

                'ensure company is set
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting company for order", True)

                ' Reached for hosting types with no case above, such as 8 and 10.
                If h Is Nothing Then
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "Invalid or unsupported service type was provided", True)
                    R = New ResponseArguments("SubmitWHMCSOrder", ResponseCodes.Functionality_Not_Supported, "Invalid or unsupported service type was provided")
                    Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
                    Return R
                End If
                ' From here every hosting object gets the same company, WHMCS ids, customer,
                ' cycle, package and status. For O365 this overwrites equal values set earlier.
                h.CompanyId = MPHeader.CompanyId

                'ensure whmcs user id is set
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting whmcs userid: " + CStr(C.WHMCS_UserId) + " for order", True)
                h.WHMCS_UserId = C.WHMCS_UserId

                'ensure whmcs serviceid is set
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting whmcs serviceid: " + WServiceId + " for order", True)
                ' The CInt conversions of the service and customer ids throw on non-numeric text,
                ' which ends in the outer Catch.
                h.WHMCSHostingId = CInt(WServiceId)
                h.PaymentGroupId = PayGrpId
                h.Comments = "Order placed via whmcs custom module"

                'ensure customer is set
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting customerid: " + CustomerId + " for order", True)
                h.CustomerId = CInt(CustomerId)
                h.CycleId = BillCycleId
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting domainname: " + domainName + " for order", True)
                ' Reseller packages get no domain. The subscription name below then omits the "
                ' for domain" part.
                h.DomainName = CType(IIf(IsResellerPackage = True, String.Empty, domainName), String)
                h.HasAddOns = False
                ' HostingTypeId and PackageId take the text values read from the package row.
                ' PaymentGroupId is assigned twice with the same value.
                h.HostingTypeId = orderedHostingType
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "setting talrirel product id: " + orderedProdId + " for order", True)
                h.PackageId = orderedProdId
                h.PaymentGroupId = PayGrpId
                h.SignUpDate = Date.Today
                h.Status = Hosting.Constants.ServiceStatus.Active

                'subscribe
                Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , "inserting new subscription record in database", True)
                If String.IsNullOrEmpty(h.SubscriptionName) Then
                    ' A package named "Pack A" with domain example.com gives "Pack A for
                    ' example.com via WHMCS". A reseller package gives "Pack A via WHMCS".
                    h.SetSubscriptionName(orderedPackageName & IIf(Not String.IsNullOrEmpty(h.DomainName), " for " + h.DomainName, String.Empty) & " via WHMCS")
                End If
                ' SubscribeHosting runs under the header's employee. Its response becomes R and
                ' decides whether the leftover config options are processed.
                R = h.SubscribeHosting(MPHeader.EmployeeId, False, False)
            Catch ex As Exception
                ' Any exception in the subscription block, including payment-group lookup failures
                ' and conversion errors, becomes Plugin_Error under a different response name.
                R = New ResponseArguments("WHMCS order submit", ResponseCodes.Plugin_Error, "Error in submitting WHMCS order. Details: " + ex.Message)
            End Try
            ' R always holds a response at this point, set either by SubscribeHosting or by the
            ' Catch.
            Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "SubmitWHMCSOrder", , , R.ResponseMessage, True)
            ' Leftover config options are handed on only after a successful subscription, and that
            ' call's response replaces R. The caller therefore sees the config-option outcome, not
            ' the subscription one.
            If R.ResponseStatus AndAlso Not configoptionsList Is Nothing AndAlso configoptionsList.Count > 0 Then
                'process configoptions
                R = SubmitWHMCSOrderConfigOptions(WServiceId, WProductId, configoptionsList.ToArray(), customfields, domainName)
            End If
            ' The answer is the subscription response, or the config-option response when
            ' leftovers were processed.
            Return R
        Else
            ' Reached when no SOAP header was sent or when Validate returned False.
            Try
                ' A failure to write the audit entry is ignored, so the credentials error is still
                ' returned.
                RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.WHMCS, RendaVik.TalriRel.Utility.Constants.EventItem.SubmitOrder, String.Concat("SubmitWHMCSOrder: Error in submitting WHMCS order. Parameters: Reason=", ResponseCodes.Invalid_API_Credentials.ToString(), " Invalid API credentials or client IP or API status is disabled."), String.Concat("SubmitWHMCSOrder: Error in submitting WHMCS order. Parameters: Reason=", ResponseCodes.Invalid_API_Credentials.ToString(), " Invalid API credentials or client IP or API status is disabled."), RendaVik.TalriRel.Utility.Constants.ResponseType.Failure, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The same credentials answer is returned whether the header was absent or failed
            ' validation.
            Return New ResponseArguments("WHMCS order submit", ResponseCodes.Invalid_API_Credentials, ResponseCodes.Invalid_API_Credentials.ToString() + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

End Class
