' Exposes reporting, global search and sales-lead operations as web methods of the shared service
' class, and each web method first checks the caller through Validate() with MPHeader set. The
' reporting and search methods take MPHeader from the SOAP header. For any caller whose CompanyId
' is not 1, they force the query onto that caller's own company; a caller whose CompanyId is 1
' keeps its own criteria, or passes -1 to the search objects. The lead methods carry no SoapHeader
' attribute and instead build MPHeader from user name and password parameters. Outcomes are
' recorded through DBCore.SystemSettings.InsertAuditLog, and failures either throw
' AuthenticationException or come back inside a ResponseArguments object, depending on the method.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Linq
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Hosting.Teams
Imports RendaVik.TalriRel.DataModels.Teams
Imports RendaVik.TalriRel.Utility
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Web.Script.Services
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.DBCore

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Reporting"
    ''' <summary>
    ''' Returns the ADSync usage rows from ADSyncUsageReport.GetReport as an array. The report is
    ''' fetched before the audit entry is written, so an exception from GetReport reaches the client
    ''' and no success entry is logged.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get ADSync usage report")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetADSyncUsageReport(RC As Hosting.Reporting.ReportingCriteria) As BusinessObjects.Hosting.Reporting.Organization.ADSyncUsageReport()
        ' AndAlso short-circuits, so a SOAP call sent without the header fails this test instead
        ' of throwing when Validate() or the company check reads MPHeader.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' A caller whose CompanyId is not 1 is pinned to its own company whatever RC.CompanyId
            ' it sent: a caller of company 7 asking for company 9 gets company 7's report. A
            ' caller whose CompanyId is 1 keeps RC.CompanyId as sent.
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim objReport() As BusinessObjects.Hosting.Reporting.Organization.ADSyncUsageReport = BusinessObjects.Hosting.Reporting.Organization.ADSyncUsageReport.GetReport(RC).ToArray

            ' Audit logging sits in its own empty Try/Catch, so a failed log write never replaces
            ' the report that was already fetched.
            Try
                Dim Subject As String = "GetADSyncUsageReport: ADSync UsageReport fetched successfully."
                ' The description adds the caller's company, employee and API user name to the
                ' subject text, so entries can be traced to a specific API account.
                Dim Description As String = "GetADSyncUsageReport: ADSync UsageReport fetched successfully." & " Parameters:" & " CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.ADSyncUsage_Reporting, Constants.EventItem.Get_PublicAPI_Report_ADSync_Usage, Subject, Description, Constants.ResponseType.Info, AuditAccount)
            Catch ex As Exception
            End Try


            Return objReport
        Else
            ' The failure is audited before throwing, and any logging error is swallowed, so the
            ' AuthenticationException below is the error the caller sees.
            Try
                Dim Subject As String = "GetADSyncUsageReport: Error in getting ADSync UsageReport." & " Parameters: Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetADSyncUsageReport: Error in getting ADSync UsageReport." & " Parameters: Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.ADSyncUsage_Reporting, Constants.EventItem.Get_PublicAPI_Report_ADSync_Usage, Subject, Description, Constants.ResponseType.Exception, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Follows the same access and company rules as GetADSyncUsageReport, but builds the report as
    ''' a DataTable through Reports.GenerateADSyncOrganizationReport and serialises it with
    ''' Utility.GetJsonFromDataTable.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get ADSync usage report in JSON")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function GetADSyncUsageReportJSON(RC As Hosting.Reporting.ReportingCriteria) As String
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim dt As DataTable = Nothing
            ' The fourth constructor argument is True exactly when the caller's CompanyId is not
            ' 1, matching the company pinning above; the fifth is always False.
            Dim Report As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, If(MPHeader.CompanyId <> 1, True, False), False)

            ' Filters come from RC after the pinning above, so for any caller other than company 1
            ' the CompanyId passed here is the caller's own.
            dt = Report.GenerateADSyncOrganizationReport(RC.OrganizationName, RC.CustomerName, RC.CompanyId, RC.CustomerId, RC.CompanyName, RC.SubResellerID, False, RC.StaffRoleId)

            ' A Nothing table and a table with zero rows are treated alike. Both reach the Else
            ' branch and throw with the NoDataToExport message, and no audit entry is written for
            ' that case.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' For callers other than company 1, the column whose name is the SPT002811
                ' resource text is dropped before serialisation. Contains is checked first because
                ' DataColumnCollection.Remove throws when the column is absent.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                Try
                    Dim Subject As String = "GetADSyncUsageReportJSON: ADSync UsageReport fetched successfully."
                    Dim Description As String = "GetADSyncUsageReportJSON: ADSync UsageReport fetched successfully." & " Parameters:" & " CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.ADSyncUsage_Reporting, Constants.EventItem.Get_PublicAPI_Report_ADSync_Usage, Subject, Description, Constants.ResponseType.Info, AuditAccount)
                Catch ex As Exception
                End Try

                Return Utility.GetJsonFromDataTable(dt)
            Else
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        Else
            Try
                Dim Subject As String = "GetADSyncUsageReportJSON: Error in getting ADSync UsageReport." & " Parameters: Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "GetADSyncUsageReportJSON: Error in getting ADSync UsageReport." & " Parameters: Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.ADSyncUsage_Reporting, Constants.EventItem.Get_PublicAPI_Report_ADSync_Usage, Subject, Description, Constants.ResponseType.Exception, AuditAccount)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "GlobalSearch"
    ''' <summary>
    ''' Delegates to CustomerResponse.SearchCustomer. The scope passed is the caller's CompanyId, or
    ''' -1 when that CompanyId is 1.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to search End Customer from Panel")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function SearchEndCustomer(SearchQuery As String) As BusinessObjects.GlobalSearch.CustomerResponse()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim objResp = New BusinessObjects.GlobalSearch.CustomerResponse
            Return objResp.SearchCustomer(SearchQuery, If(MPHeader.CompanyId <> 1, MPHeader.CompanyId, -1))
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    <WebMethod(EnableSession:=True, Description:="Public Web-Method to search Reseller from Panel")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function SearchResellerCustomer(SearchQuery As String) As BusinessObjects.GlobalSearch.ResellerResponse()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Reseller search is open only to callers whose CompanyId is 1. Any other caller gets
            ' InvalidOperationException even with valid credentials, and no audit entry is
            ' written.
            If MPHeader.CompanyId <> 1 Then Throw New InvalidOperationException("Operation Not supported.")
            Dim objResp = New BusinessObjects.GlobalSearch.ResellerResponse
            Return objResp.SearchReseller(SearchQuery)
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Passes the search text, the company scope and CustomerId to
    ''' SubscriptionResponse.SearchSubscription. The scope is the caller's CompanyId, or -1 when
    ''' that CompanyId is 1.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to search Subscription/Hosting from Panel")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function SearchSubscription(SearchQuery As String, CustomerId As Integer) As BusinessObjects.GlobalSearch.SubscriptionResponse()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            CustomerId = If(String.IsNullOrEmpty(CustomerId), -1, CustomerId)
            Dim objResp = New BusinessObjects.GlobalSearch.SubscriptionResponse
            Return objResp.SearchSubscription(SearchQuery, If(MPHeader.CompanyId <> 1, MPHeader.CompanyId, -1), CustomerId)
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
    ''' <summary>
    ''' Uses the same company scoping as SearchEndCustomer, applied to
    ''' DomainNameProductResponse.SearchDomainNameProduct.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to search DomainName from Panel")>
    <System.Web.Services.Protocols.SoapHeaderAttribute("MPHeader")>
    Public Function SearchDomainName(SearchQuery As String) As BusinessObjects.GlobalSearch.DomainNameProductResponse()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim objResp = New BusinessObjects.GlobalSearch.DomainNameProductResponse

            Return objResp.SearchDomainNameProduct(SearchQuery, If(MPHeader.CompanyId <> 1, MPHeader.CompanyId, -1))
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "Leads"

    ''' <summary>
    ''' Writes the lead found for an email and lead-type name straight to the HTTP response as JSON
    ''' instead of returning a value. The body holds LeadId and the two paid flags, or the empty
    ''' object {} when no lead is found or the lookup throws.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to get lead by email and lead type.")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Sub GetLead(Email As String, Source As String, ServiceUserName As String, ServicePassword As String)
        ' Credentials arrive as ordinary parameters, so MPHeader is built and assigned before
        ' Validate() runs. The same four steps open UpdateLead, UnsubscribeFromMailingList and
        ' CreateLead.
        Dim AH As New MPAuthenticationHeader()
        AH.UserName = ServiceUserName
        AH.UserPassword = ServicePassword
        MPHeader = AH

        If Validate() Then
            Dim objLead = New BusinessObjects.Sales.Lead
            Dim objLeadTypes As New BusinessObjects.Sales.LeadType
            Dim LeadTypeList = objLeadTypes.GetAllLeadType
            ' Lead-type names are matched case-insensitively, either as given or with underscores
            ' turned into spaces, so a Source of "Web_Form" matches a type named "web form". Every
            ' type is checked and the last match wins. With no match, LeadTypeId keeps whatever
            ' value a new Lead starts with. A Nothing Source throws here, outside the Try below.
            For Each lt As BusinessObjects.Sales.LeadType In LeadTypeList
                If lt.LeadTypeName.ToLower = Source.ToLower Or lt.LeadTypeName.ToLower = Source.Replace("_", " ").ToLower Then
                    objLead.LeadTypeId = lt.LeadTypeId
                End If
            Next

            Dim J As JObject = New JObject
            ' Lookup errors are swallowed and leave J empty, so the caller receives {} rather than
            ' an error.
            Try
                Dim objl = objLead.GetLead(Email, objLead.LeadTypeId)
                If objl IsNot Nothing Then
                    J("LeadId") = objl.LeadId
                    J("IsEnterprisePaid") = objl.IsEnterprisePaid
                    J("IsCloudPBXPaid") = objl.IsCloudPBXPaid
                End If
            Catch ex As Exception

            End Try

            ' The Sub returns nothing; the only output is the text written to Context.Response.
            Context.Response.Write(JsonConvert.SerializeObject(J))
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If

    End Sub

    ''' <summary>
    ''' Applies one of two paid-flag updates to a lead, chosen by the lead type id passed as text,
    ''' and echoes LeadId back as JSON.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to Update Lead.")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Sub UpdateLead(LeadId As String, LeadTypeId As String, ServiceUserName As String, ServicePassword As String)
        Dim AH As New MPAuthenticationHeader()
        AH.UserName = ServiceUserName
        AH.UserPassword = ServicePassword
        MPHeader = AH

        If Validate() Then
            Dim J As JObject = New JObject
            Try
                Dim objLead As New BusinessObjects.Sales.Lead
                ' Only the exact strings "26" and "27" trigger an update. Any other LeadTypeId
                ' updates nothing, yet still echoes LeadId, so the response alone does not show
                ' whether anything changed.
                If LeadTypeId = "26" Then
                    objLead.UpdateLeadForEntPaid(CInt(LeadId))
                ElseIf LeadTypeId = "27" Then
                    objLead.UpdateLeadForCloudPBXPaid(CInt(LeadId))
                End If
                ' LeadId is set only after the update, so a failed CInt conversion or a failed
                ' update leaves J empty and the body is {}.
                J("LeadId") = LeadId
            Catch ex As Exception

            End Try

            Context.Response.Write(JsonConvert.SerializeObject(J))
        Else
            Throw New AuthenticationException(ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If

    End Sub

    ''' <summary>
    ''' Turns off bulk email for the lead with the given address and reports the outcome as
    ''' ResponseArguments. Unlike GetLead and UpdateLead, it returns a rejected login as a response
    ''' object rather than throwing.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to Unsubscribe Lead from Bulk Emailing.")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function UnsubscribeFromMailingList(LeadEmail As String, ServiceUserName As String, ServicePassword As String) As BusinessObjects.ResponseArguments
        Dim AH As New MPAuthenticationHeader()
        AH.UserName = ServiceUserName
        AH.UserPassword = ServicePassword
        MPHeader = AH
        If Validate() Then
            ' The result starts as success and is replaced only if UpdateLeadForBulkEmailEnabled
            ' throws.
            Dim objRes As New BusinessObjects.ResponseArguments("Unsubscribe Lead", ResponseCodes.No_Error, "Unsubscribed successfully.", True)
            Try
                Dim objLead As New BusinessObjects.Sales.Lead
                objLead.UpdateLeadForBulkEmailEnabled(LeadEmail, False)
            Catch ex As Exception
                ' Exceptions are classified by their message text, ignoring case. A message
                ' containing "update failure in query" or "no records found" maps to
                ' Error_NotFound, and anything else maps to Failure_DBError; both carry
                ' ex.Message. Rewording those messages where they are raised changes which code
                ' the caller gets.
                If ex.Message.ToLower.Contains("update failure in query") OrElse ex.Message.ToLower.Contains("no records found") Then
                    objRes = New BusinessObjects.ResponseArguments("Unsubscribe Lead", ResponseCodes.Error_NotFound, ex.Message, False)
                Else
                    objRes = New BusinessObjects.ResponseArguments("Unsubscribe Lead", ResponseCodes.Failure_DBError, ex.Message, False)
                End If
            End Try
            Return objRes
        Else
            Return New BusinessObjects.ResponseArguments("Unsubscribe Lead", ResponseCodes.API_Error_InvalidAuthenticationHeader, ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.", False)
        End If

    End Function

    ''' <summary>
    ''' Creates a sales lead from form-style fields, emails a new-lead notification and audits the
    ''' outcome. It returns ResponseArguments for success, for failure and for rejected credentials.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to create Sales Lead.")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function CreateLead(Name As String, Email As String, Company As String, PhoneNumber As String, Message As String, Source As String, ServiceUserName As String, ServicePassword As String) As BusinessObjects.ResponseArguments
        ' Each input passes through Utility.Sanitize, except the password, which goes through
        ' Utility.SanitizeHtml. Sanitising happens before the header is built, so Validate() sees
        ' the sanitised user name and password.
        Name = Utility.Sanitize(Name)
        Email = Utility.Sanitize(Email)
        Company = Utility.Sanitize(Company)
        PhoneNumber = Utility.Sanitize(PhoneNumber)
        Message = Utility.Sanitize(Message)
        Source = Utility.Sanitize(Source)
        ServiceUserName = Utility.Sanitize(ServiceUserName)
        ServicePassword = Utility.SanitizeHtml(ServicePassword)

        Dim AH As New MPAuthenticationHeader()
        AH.UserName = ServiceUserName
        AH.UserPassword = ServicePassword
        MPHeader = AH

        If Validate() Then
            Dim objRes As New BusinessObjects.ResponseArguments("Create Lead", ResponseCodes.No_Error, "Lead created successfully.", True)
            Dim objLead As New BusinessObjects.Sales.Lead
            Try

                ' The lead belongs to the authenticated caller's company, not to any company named
                ' in the request.
                objLead.CompanyId = MPHeader.CompanyId
                objLead.LeadEmail = Email
                objLead.LeadDescription = Message
                objLead.LeadCompanyName = Company
                objLead.LeadBusinessPhone = PhoneNumber
                ' The first name is the text before the first space, so "Ann Lee Smith" gives
                ' "Ann". A name with no space becomes the whole first name, and the substring
                ' below then yields an empty last name.
                objLead.LeadFirstName = Name.Split(" "c)(0)

                Try
                    ' The last name is what follows the first word: "Ann Lee Smith" gives "Lee Smith".
                    objLead.LeadLastName = Name.Substring(objLead.LeadFirstName.Length).Trim()
                Catch
                    objLead.LeadLastName = ""
                End Try

                ' Unlike GetLead, the type is reset to 0 first, so an unmatched Source saves the
                ' lead with LeadTypeId 0. Matching follows the same rules as in GetLead.
                objLead.LeadTypeId = 0
                Dim objLeadTypes As New BusinessObjects.Sales.LeadType
                Dim LeadTypeList = objLeadTypes.GetAllLeadType
                For Each lt As BusinessObjects.Sales.LeadType In LeadTypeList
                    If lt.LeadTypeName.ToLower = Source.ToLower Or lt.LeadTypeName.ToLower = Source.Replace("_", " ").ToLower Then
                        objLead.LeadTypeId = lt.LeadTypeId
                    End If
                Next
                ' SaveLead returns the new lead's id, which the notification step uses to reload
                ' the lead and build its detail link.
                Dim LeadId As Integer = objLead.SaveLead(objLead)

                ' Notification runs in its own Try, so a reload or mail failure is only audited
                ' (event Sales_Lead_Request, type Info) and the lead still counts as created.
                Try
                    Dim objLD As New BusinessObjects.Sales.Lead
                    objLD = objLD.GetLead(LeadId)


                    ' Trailing slashes are trimmed from the base URL so the path joins with a
                    ' single slash; for lead id 42 the link ends in
                    ' "/Sales/LeadDetail.aspx?ID=42".
                    Dim LeadDetailLink = String.Concat(Utility.GetBaseURLForAppStart.TrimEnd("/"c), "/Sales/LeadDetail.aspx?ID=" & LeadId)
                    Dim objSub As New DBCore.SubscriptionEmails(MPHeader.CompanyId)
                    ' The date, subject and description come from the lead reloaded by id, not
                    ' from objLead.
                    objSub.NewLeadNotificationEmail(objLD.LeadDateCreated, objLD.LeadSubject, objLD.LeadDescription, LeadDetailLink)


                Catch ex As Exception
                    Dim StrAuditLog As String
                    StrAuditLog = "Email sending failed for Lead Add operation. ExceptionDetails=" & ex.Message
                    DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.Leads_Bulk_Upload, Constants.EventItem.Sales_Lead_Request, StrAuditLog, StrAuditLog, Constants.ResponseType.Info, AuditAccount)
                End Try


                ' The success entry logs only the first name and email; the description adds the
                ' subject.
                Dim Subject As String = "Lead Added Successfully." & " Parameters:" & " LeadName=" & objLead.LeadFirstName & ", LeadEmail=" & objLead.LeadEmail
                Dim Description As String = "Lead Added successfully." & " Parameters:" & " LeadName=" & objLead.LeadFirstName & ", LeadEmail=" & objLead.LeadEmail & ", Subject=" & objLead.LeadSubject
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.Leads_Bulk_Upload, Constants.EventItem.Sales_Lead_Add, Subject, Description, Constants.ResponseType.Info, AuditAccount)
            Catch ex As Exception
                ' Any failure in the outer block becomes Failure_DBError carrying the exception
                ' message. objLead is declared before the Try so its fields can still be logged
                ' here.
                objRes = New BusinessObjects.ResponseArguments("Create Lead", ResponseCodes.Failure_DBError, ex.Message, False)

                Dim Subject As String = "Lead Add failed." & " Parameters:" & " LeadName=" & objLead.LeadFirstName & ", LeadEmail=" & objLead.LeadEmail
                Dim Description As String = "Lead Add failed." & " Parameters:" & " LeadName=" & objLead.LeadFirstName & ", LeadEmail=" & objLead.LeadEmail & ", Subject=" & objLead.LeadSubject & " " & ex.Message
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.Leads_Bulk_Upload, Constants.EventItem.Sales_Lead_Add, Subject, Description, Constants.ResponseType.Info, AuditAccount)
            End Try

            Return objRes
        Else
            ' Rejected credentials are audited inside an empty Try/Catch and then returned as
            ' API_Error_InvalidAuthenticationHeader rather than thrown.
            Try
                Dim Subject As String = "Lead add failed." & " Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim Description As String = "Lead add failed." & " Parameters: Reason=" & ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & " Invalid API credentials or client IP or API status is disabled."
                DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.Leads_Bulk_Upload, Constants.EventItem.Sales_Lead_Add, Subject, Description, Constants.ResponseType.Exception, AuditAccount)
            Catch ex As Exception
            End Try

            Return New BusinessObjects.ResponseArguments("Create Lead", ResponseCodes.API_Error_InvalidAuthenticationHeader, ResponseCodes.API_Error_InvalidAuthenticationHeader.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.", False)
        End If
    End Function

    ''' <summary>
    ''' Passes lead contact and address fields unchanged to
    ''' SubscriptionEmails.TeamsCallingSignupRequestEmail under the caller's company. MPHeader must
    ''' already be set, because its CompanyId selects the SubscriptionEmails instance. Mail errors
    ''' are caught and audited the same way as in CreateLead's notification step, and they are not
    ''' rethrown.
    ''' </summary>
    Private Sub SendLeadEmail(LeadDateCreated As String, LeadSubject As String, LeadDescription As String, DetailLink As String, LeadFirstName As String, LeadLastName As String, LeadEmail As String, LeadMobilePhone As String, LeadCompanyName As String, LeadAddress1 As String, LeadAddress2 As String, LeadCity As String, LeadZIPPostalCode As String, LeadWebsite As String, VAT As String, ChamberOfCommerce As String, IPCountry As String)
        Try
            Dim objSub As New DBCore.SubscriptionEmails(MPHeader.CompanyId)
            objSub.TeamsCallingSignupRequestEmail(LeadDateCreated,
                                                           LeadSubject,
                                                           LeadDescription,
                                                           DetailLink,
                                                           LeadFirstName,
                                                           LeadLastName,
                                                           LeadEmail,
                                                           LeadMobilePhone,
                                                           LeadCompanyName,
                                                           LeadAddress1,
                                                           LeadAddress2,
                                                           LeadCity,
                                                           LeadZIPPostalCode,
                                                           LeadWebsite,
                                                           VAT,
                                                           ChamberOfCommerce,
                                                           IPCountry)
        Catch ex As Exception
            Dim AuditString As String = "Email sending failed for Lead Add operation. ExceptionDetails=" & ex.Message
            DBCore.SystemSettings.InsertAuditLog(Date.Now(), Constants.EventGroup.Leads_Bulk_Upload, Constants.EventItem.Sales_Lead_Request, AuditString, AuditString, Constants.ResponseType.Info, AuditAccount)
        End Try

    End Sub
#End Region

End Class
