' Exposes SOAP web methods that sync WHMCS contacts into customer contacts, return per-VM details
' for a WHMCS service as JSON, and build Exchange and Skype4B organization usage reports. Every
' method first requires a deserialized MPHeader and a passing Validate(). The contact methods turn
' the incoming key/value XML nodes into a Hashtable and resolve the owning customer from the WHMCS
' user id. They then either validate or save a CustomerContact. The report methods narrow the
' criteria to the caller's company unless the header's CompanyId is 1. InsertAuditLog errors are
' swallowed everywhere, so auditing never changes a method's result.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web.Hosting
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects.SSLC
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility
Imports FIDO2.Models
Partial Public Class TalriRelService
	Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Checks a WHMCS contact with CustomerContact.Validate and returns no saved data. Passing
    ''' validation returns Nothing, and failing validation returns a one-element array holding the
    ''' validation message. A missing header or rejected Validate() returns a one-element array with
    ''' the InvalidAPIStatus code name.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to validate contact details")>
    <SoapHeaderAttribute("MPHeader")>
    Public Function ValidateWHMCSContact(params) As String()
        ' AndAlso short-circuits, so Validate() runs only when the header was deserialized; a
        ' request without MPHeader goes straight to the error result.
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim xml As XmlElement = Nothing
            Dim htParams As Hashtable = New Hashtable

            ' Each node is expected to hold a key element and a value element, and the first of
            ' each is used. A node lacking either fails on InnerText, and a key sent twice makes
            ' Hashtable.Add throw, so the whole call fails.
            For Each item As XmlNode In params
                ' The assignment is an implicit cast to XmlElement, so a node that is not an
                ' element fails here.
                xml = item
                htParams.Add(xml.GetElementsByTagName("key")(0).InnerText, xml.GetElementsByTagName("value")(0).InnerText)
            Next

            Dim _CustContact As New CustomerContact
            Dim _CustomerId As String
            ' The owning customer is found by the WHMCS user id within the caller's company.
            ' Read()'s result is not checked, so with no matching row, reading CustomerId throws
            ' and the call ends as a SOAP fault instead of a validation message.
            Using dr As SqlDataReader = DBCore.Clients.GetCustomerByWHMCSUserId(htParams("userid"), CStr(MPHeader.CompanyId))
                dr.Read()
                _CustomerId = CStr(dr("CustomerId"))
                dr.Close()
            End Using
            _CustContact.CompanyId = MPHeader.CompanyId

            ' A key absent from the request reads as Nothing from the Hashtable, so the matching
            ' field is set to Nothing rather than raising an error.
            _CustContact.FirstName = htParams("firstname")
            _CustContact.LastName = htParams("lastname")
            _CustContact.Address1 = htParams("address1")
            _CustContact.Address2 = htParams("address2")
            _CustContact.State.StateName = htParams("state")
            _CustContact.Zip = htParams("postcode")
            _CustContact.City = htParams("city")
            _CustContact.Country.CountryName = htParams("country")
            ' The single phonenumber value fills Phone, Mobile and Fax alike.
            _CustContact.Phone = htParams("phonenumber")
            _CustContact.Mobile = htParams("phonenumber")
            _CustContact.Fax = htParams("phonenumber")
            _CustContact.PrimaryEmail = htParams("email")
            ' The generated password is sized by the company's minimum password length. It is used
            ' only when the request has no password key or sends an empty one.
            Dim defPassword As String = Utility.Utility.GetComplexPassword(Helper.GetMinimumPasswordLength(MPHeader.CompanyId, CStr(0), CStr(0)))
            _CustContact.PassportPassword = If(htParams.ContainsKey("password") AndAlso Not String.IsNullOrEmpty(htParams("password")), htParams("password"), defPassword)
            ' Province receives the same state value as State.StateName.
            _CustContact.Province = htParams("state")
            _CustContact.IsLoginAllowed = True

            ' Linking contact reference with customer/organization
            _CustContact.CustomerId = CInt(_CustomerId)
            ' A missing contactid converts to 0, while a non-numeric one makes CInt throw.
            _CustContact.WHMCSId = CInt(htParams("contactid"))

            Dim response As ResponseArguments = _CustContact.Validate(False)
            If response.ResponseStatus = False Then
                Return New String() {response.ResponseMessage}
            End If

            ' Nothing is the success signal to callers of this method.
            Return Nothing
        End If
        ' Only the header or Validate() failure reaches here, and no audit entry is written on
        ' this path.
        Return New String() {BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString}
    End Function

    ''' <summary>
    ''' Creates or updates the customer contact linked to a WHMCS contact id and returns the Save
    ''' result. Example: contactid 12 with no linked contact, and userid 7 mapped to customer 45.
    ''' The contact is then filled with CustomerId 45 and WHMCSId 12 and saved.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to edit/update contact details")>
    <SoapHeaderAttribute("MPHeader")>
    Public Function EditWHMCSContact(params) As ResponseArguments
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim xml As XmlElement = Nothing
            Dim htParams As Hashtable = New Hashtable

            For Each item As XmlNode In params
                xml = item
                htParams.Add(xml.GetElementsByTagName("key")(0).InnerText, xml.GetElementsByTagName("value")(0).InnerText)
            Next

            Dim _CustContact As New CustomerContact
            _CustContact.CompanyId = MPHeader.CompanyId

            Try
                ' Any lookup error is swallowed. _CustContact then stays the blank object created
                ' above, carrying only CompanyId, and the id check below decides from it.
                _CustContact = CustomerContact.GetByWHMCSId(MPHeader.CompanyId, CInt(htParams("contactid")))
            Catch ex As Exception

            End Try

            ' Either id below 1 triggers the lookup by WHMCS user id. A contact that exists but
            ' has no customer keeps its ContactId and only gains a CustomerId.
            If _CustContact.ContactId < 1 OrElse _CustContact.CustomerId < 1 Then
                Try
                    ' This is the same customer lookup as ValidateWHMCSContact. Here any failure,
                    ' including no matching row, is swallowed and leaves CustomerId as it was, and
                    ' the check below turns that into the not-found response.
                    Using dr As SqlDataReader = DBCore.Clients.GetCustomerByWHMCSUserId(htParams("userid"), CStr(MPHeader.CompanyId))
                        dr.Read()
                        _CustContact.CustomerId = CInt(dr("CustomerId"))
                        dr.Close()
                    End Using
                Catch ex As Exception

                End Try
                ' CompanyId is set again because _CustContact may now be the object returned by
                ' GetByWHMCSId.
                _CustContact.CompanyId = MPHeader.CompanyId
            End If

            ' Only a resolved customer lets the save go ahead. Otherwise the failure is audited
            ' and an InvalidAPIStatus response is returned without saving.
            If _CustContact.CustomerId > 0 Then
                ' New StateInfo and CountryInfo objects replace whatever the loaded contact
                ' carried, so only the names from the request are set on them. The name
                ' assignments below repeat the same values.
                _CustContact.State = New StateInfo
                _CustContact.State.StateName = htParams("state")

                _CustContact.Country = New CountryInfo
                _CustContact.Country.CountryName = htParams("country")

                _CustContact.FirstName = htParams("firstname")
                _CustContact.LastName = htParams("lastname")
                _CustContact.Address1 = htParams("address1")
                _CustContact.Address2 = htParams("address2")
                _CustContact.State.StateName = htParams("state")
                _CustContact.Zip = htParams("postcode")
                _CustContact.City = htParams("city")
                _CustContact.Country.CountryName = htParams("country")
                _CustContact.Phone = htParams("phonenumber")
                _CustContact.Mobile = htParams("phonenumber")
                _CustContact.Fax = htParams("phonenumber")
                _CustContact.PrimaryEmail = htParams("email")
                Dim defPassword As String = Utility.Utility.GetComplexPassword(Helper.GetMinimumPasswordLength(MPHeader.CompanyId, CStr(0), CStr(0)))
                ' An existing contact keeps its password unless one is sent; a new contact gets the
                ' one sent or a newly generated one.
                _CustContact.PassportPassword = If(htParams.ContainsKey("password") AndAlso Not String.IsNullOrEmpty(htParams("password")), htParams("password"), If(_CustContact.ContactId > 0, String.Empty, defPassword))
                _CustContact.Province = htParams("state")
                _CustContact.IsLoginAllowed = True
                _CustContact.WHMCSId = CInt(htParams("contactid"))

                ' Save receives the header's EmployeeId and the service's AuditAccount. A failed
                ' result is audited and then returned to the caller unchanged.
                Dim response As ResponseArguments = _CustContact.Save(MPHeader.EmployeeId, AuditAccount)
                If response.ResponseStatus = False Then
                    Try
                        Dim logMessage As String = "EditWHMCSContact: Error in editing WHMCS contact. Details: " & response.ResponseMessage
                        DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.CPWebService, EventItem.CPWSWHMCSContactUpdate, logMessage, logMessage, ResponseType.Failure, Me.AuditAccount, Nothing)
                    Catch ex As Exception

                    End Try
                End If
                Return response
            Else
                Try
                    ' This branch returns a failed ResponseArguments instead of throwing, so the
                    ' caller gets a normal response carrying InvalidAPIStatus.
                    Dim logMessage As String = "EditWHMCSContact: Error in editing WHMCS contact. Details: customer for contact create/update not found in control panel"
                    DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.CPWebService, EventItem.CPWSWHMCSContactUpdate, logMessage, logMessage, ResponseType.Failure, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Return New ResponseArguments("EditWHMCSContact", BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus, "customer for contact create/update not found in control panel.", False)
            End If
        End If

        ' Only a missing header or failed Validate() reaches here, because both branches above
        ' return.
        Try
            Dim logMessage As String = "EditWHMCSContact: Error in editing WHMCS contact. Details: Authentication header missing or invalid credentials."
            DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.CPWebService, EventItem.CPWSWHMCSContactUpdate, logMessage, logMessage, ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Return (New ResponseArguments("EditWHMCSContact", BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus, "Authentication header missing or invalid credentials", False))
    End Function

    ''' <summary>
    ''' Returns a JSON object that maps VM names to detail text for the subscription linked to a
    ''' WHMCS service id. Only hosting type "19" produces entries. Any other type, or no linked
    ''' subscription whose type is not "15", gives "{}". Lookup and authentication failures are
    ''' thrown and reach the client as SOAP faults.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to fetch service information for WHMCS in JSON string format.")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetWHMCSServiceData(ByVal WServiceId As String, ByVal WProductId As String, ByVal WUserId As String, ByVal WUserPass As String) As String
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            Dim HostingId As String = String.Empty
            Dim HostingTypeId As String = String.Empty

            Utility.Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "GetWHMCSServiceData", Nothing, Nothing, "whmcs account: " & WServiceId, True)
            Utility.Utility.LogEvent(WHMCSLogFile, MPHeader.AuthenticationToken, MPHeader.EmployeeId, "GetWHMCSServiceData", Nothing, Nothing, "fetching associated talrirel subscription for whmcs account: " & WServiceId, True)

            Try
                ' Rows are read in order, and the first whose MPHostingTypeId is not "15" is used.
                ' Example: rows (15, 301) then (19, 302) give HostingId "302" and HostingTypeId
                ' "19". If every row has type "15", both stay empty.
                Using _dr As SqlDataReader = DBCore.Subscriptions.GetWHMCSToMPHostingByWHMCSHostingId(WServiceId, CStr(MPHeader.CompanyId))
                    While _dr.Read
                        If _dr("MPHostingTypeId") <> "15" Then
                            HostingId = CStr(_dr("MPHostingId"))
                            HostingTypeId = CStr(_dr("MPHostingTypeId"))
                            Exit While
                        End If
                    End While
                End Using
            Catch ex As Exception
                ' A message containing "no records found" (compared in lower case) is treated as
                ' an unknown WHMCS service and audited first. Any other error is rethrown with its
                ' message appended.
                If ex.Message.ToLower.Contains("no records found") Then
                    Try
                        Dim logMessage As String = "GetWHMCSServiceData: Error in fetching WHMCS account. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.DomainNameNotFound.ToString & " whmcs account was not found in talrirel."
                        Dim logDescription As String = "GetWHMCSServiceData: Error in fetching WHMCS account. " & "Parameters: " & "HostingId=" & HostingId & ", " & "HostingTypeId=" & HostingTypeId & ", " & "Reason=" & BusinessObjects.Constants.ResponseCodes.DomainNameNotFound.ToString & " whmcs account was not found in talrirel. CompanyId=" & CStr(MPHeader.CompanyId) & ", " & "EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
                        DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.CPWebService, EventItem.CPWSWHMCSContactUpdate, logMessage, logDescription, ResponseType.Failure, Me.AuditAccount, Nothing)
                    Catch exInner As Exception

                    End Try
                    Throw New ArgumentException("whmcs account was not found in talrirel")
                Else
                    Throw New ArgumentException("Error in fetching whmcs account information. Details: " & ex.Message)
                End If
            End Try

            Dim htVMAndDetails As New Dictionary(Of String, String)
            Select Case HostingTypeId
                ' For type "19", each row of the VPS detail query becomes one dictionary entry
                ' keyed by VMName.
                Case "19"
                    Try
                        Using dr As SqlDataReader = DBCore.VPSHosting.GetVPSHostingDetailForWHMCS(CInt(HostingId))
                            While dr.Read()
                                ' When ShowVMCredsInWHMCS is set, the decrypted administrator name
                                ' and password are appended to Details. Example: VM "web1" with
                                ' Details "4 vCPU" becomes "4 vCPU, admin: 'u' , password: 'p' ".
                                If CBool(dr("ShowVMCredsInWHMCS")) Then
                                    Try
                                        ' Dictionary.Add throws on a repeated VM name. The outer
                                        ' catch then stops reading and the call fails with a SOAP
                                        ' fault.
                                        htVMAndDetails.Add(CStr(dr("VMName")), CStr(dr("Details") & ", admin: '" & Utility.Utility.Decrypt(CStr(dr("AdministratorUserName"))) & "' , password: '" & Utility.Utility.Decrypt(CStr(dr("AdministratorPassword"))) & "' "))
                                    Catch ex As Exception
                                        ' This branch runs when decryption or the concatenation
                                        ' throws, and the VM is then listed with its Details
                                        ' alone.
                                        htVMAndDetails.Add(CStr(dr("VMName")), CStr(dr("Details")))
                                    End Try
                                Else
                                    htVMAndDetails.Add(CStr(dr("VMName")), CStr(dr("Details")))
                                End If
                            End While
                            dr.Close()
                        End Using
                    Catch ex As Exception
                        Throw New ArgumentException("Error in fetching whmcs service information. Details: " & ex.Message)
                    End Try

                    Dim jsonResponse As String
                    ' JsonConvert writes the Dictionary as a JSON object with one property per VM
                    ' name.
                    jsonResponse = JsonConvert.SerializeObject(htVMAndDetails)
                    Return jsonResponse
                ' Every other hosting type, including the empty one left when no subscription
                ' matched, returns the empty dictionary as "{}".
                Case Else
                    Dim jsonResponse As String
                    jsonResponse = JsonConvert.SerializeObject(htVMAndDetails)
                    Return jsonResponse
            End Select
        End If
        ' On a missing header or failed Validate() the method throws, so it either returns JSON or
        ' raises an exception, never an error string.
        Throw New AuthenticationException("Authentication header missing or invalid credentials")
    End Function

#Region "Organization Exchange Usage Report"

    ''' <summary>
    ''' Returns the Exchange organization usage report rows for the criteria as an array. The
    ''' success audit is written after GetReport, so a report error skips auditing and surfaces as a
    ''' SOAP fault.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Exchange Organization usage report")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetExchangeOrganizationUsageReport(ByVal RC As Hosting.Reporting.ReportingCriteria) As Hosting.Reporting.Organization.ExchangeUsageReport()
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            ' A caller whose CompanyId is 1 keeps the CompanyId given in the criteria. Any other
            ' caller has RC.CompanyId replaced by its own.
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If
            Dim response As Hosting.Reporting.Organization.ExchangeUsageReport() = Hosting.Reporting.Organization.ExchangeUsageReport.GetReport(RC).ToArray()
            Try
                Dim title As String = "GetExchangeOrganizationUsageReport: Exchange Organization UsageReport fetched successfully."
                Dim description As String = "GetExchangeOrganizationUsageReport: Exchange Organization UsageReport fetched successfully. " & "Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", " & "EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
                ' Audit errors are swallowed so the report already built is still returned.
                DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return response
        End If
        Try
            Dim title As String = "GetExchangeOrganizationUsageReport: Error in getting Exchange Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            Dim description As String = "GetExchangeOrganizationUsageReport: Error in getting Exchange Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        ' The fault message starts with the InvalidAPIStatus code name, followed by the reason
        ' text.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

    ''' <summary>
    ''' Builds the same report as a DataTable through DBCore.Reports and returns it as JSON from
    ''' GetJsonFromDataTable rather than as typed objects.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Exchange Organization usage report in JSON")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetExchangeOrganizationUsageReportJSON(ByVal RC As Hosting.Reporting.ReportingCriteria) As String
        If (Not MPHeader Is Nothing AndAlso Validate()) Then

            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            ' Building report and exporting to JSON
            Dim dtData As DataTable = Nothing
            ' The fourth argument is True exactly when the caller's CompanyId is not 1, and the
            ' same value is passed again to the generator below.
            Dim _Report As New DBCore.Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False), False)
            Dim flag As Integer = 0
            ' All filters come from RC after the company override above, so RC.CompanyId and
            ' RC.CompanyId passed here are the effective company.
            dtData = _Report.GenerateExchangeOrganizationUsageReport(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CompanyName, RC.CustomerId, RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, RC.SubResellerID, False, 0, 0, flag, RC.StaffRoleId)
            If Not dtData Is Nothing AndAlso dtData.Rows.Count > 0 Then

                If MPHeader.CompanyId <> 1 Then
                    ' For callers other than CompanyId 1, the column named by
                    ' Resources.Content.SPT002811 is dropped before export. The Contains test is
                    ' needed because Remove throws for a column the table lacks.
                    If dtData.Columns.Contains(Resources.Content.SPT002811) Then
                        dtData.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                Try
                    Dim title As String = "GetExchangeOrganizationUsageReportJSON: Exchange Organization UsageReport fetched successfully."
                    Dim description As String = "GetExchangeOrganizationUsageReportJSON: Exchange Organization UsageReport fetched successfully. " & "Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", " & "EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
                    DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Success, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try

                Return Utility.Utility.GetJsonFromDataTable(dtData)
            Else
                ' A Nothing table or zero rows is raised as an exception with the NoDataToExport
                ' text instead of an empty JSON result, and no success audit is written.
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        End If
        ' Only a missing header or failed Validate() reaches this audit, since the branch above
        ' either returns or throws.
        Try
            Dim title As String = "GetExchangeOrganizationUsageReportJSON: Error in getting Exchange Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            Dim description As String = "GetExchangeOrganizationUsageReportJSON: Error in getting Exchange Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region

#Region "Skype4B Organization Usage Report"

    ''' <summary>
    ''' Follows the same flow as GetExchangeOrganizationUsageReport, with rows from
    ''' LyncUsageReport.GetReport. Its audit entries use the same Exchange event group and item.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Skype4B Organization usage report")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetLyncOrganizationUsageReport(ByVal RC As Hosting.Reporting.ReportingCriteria) As Hosting.Reporting.Organization.LyncUsageReport()
        If (Not MPHeader Is Nothing AndAlso Validate()) Then
            ' The same company override applies: only a caller with CompanyId 1 keeps RC.CompanyId
            ' as sent.
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If
            Dim response As Hosting.Reporting.Organization.LyncUsageReport() = Hosting.Reporting.Organization.LyncUsageReport.GetReport(RC).ToArray()
            Try
                Dim title As String = "GetLyncOrganizationUsageReport: Skype4B Organization UsageReport fetched successfully."
                Dim description As String = "GetLyncOrganizationUsageReport: Skype4B Organization UsageReport fetched successfully. " & "Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", " & "EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
                DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Success, Me.AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return response
        End If
        Try
            Dim title As String = "GetLyncOrganizationUsageReport: Error in getting Skype4B Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            Dim description As String = "GetLyncOrganizationUsageReport: Error in getting Skype4B Organization UsageReport. " & "Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & " Invalid API credentials or client IP or API status is disabled."
            DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.ExchangeWebService, EventItem.ExchangeWSGetOrganizationUsageReport, title, description, ResponseType.Failure, Me.AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        ' The failure path mirrors the Exchange report: it is audited, then thrown with the
        ' InvalidAPIStatus prefix.
        Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidAPIStatus.ToString & ", Invalid API credentials or client IP or API status is disabled.")
    End Function

#End Region


End Class
