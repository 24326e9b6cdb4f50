' Exposes SOAP web methods on the partial TalriRelService class that return organization usage
' reports and an Exchange mailbox usage report, either as typed arrays or as a JSON string. Every
' method follows the same path: it checks the MPHeader SOAP header and Validate(), forces the
' criteria's CompanyId to the header's value when the header CompanyId is not 1, builds the
' report, writes a success audit entry and returns. The JSON variants build a DataTable through a
' Reports object, remove the SPT002811 column for callers whose CompanyId is not 1, and throw when
' no rows come back. A missing header or a failed validation writes an error audit entry and
' throws AuthenticationException.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Web.Optimization
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility
Imports System.Data.SqlClient
Imports Microsoft.Ajax.Utilities
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Support
Imports BC = RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports System.Security.Policy

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the Lync organization report only as a JSON string built from a DataTable; unlike
    ''' the SharePoint, CRM and mailbox reports, this file has no typed-array variant of it.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Skype4B Organization usage report in JSON")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetLyncOrganizationUsageReportJSON(RC As Hosting.Reporting.ReportingCriteria) As String
        ' AndAlso short-circuits, so Validate() runs only when an MPHeader was sent; if either
        ' check fails, control goes to the Else branch, which audits the failure and throws.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Scoping rule: a caller whose header CompanyId is not 1 cannot request another
            ' company's data, because RC.CompanyId is overwritten with the header value. Example:
            ' header 42 and RC 7 gives a report for 42; header 1 and RC 7 gives a report for 7.
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim table As DataTable = Nothing
            ' The fourth constructor argument is True exactly when the header CompanyId is not 1.
            ' The same condition is passed again to the generator below, so the Reports object and
            ' the report call see the same caller scope.
            Dim R As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False), False)
            ' totalRecords starts at 0 and is handed to the generator after two literal zeros.
            Dim totalRecords As Integer = 0
            ' The arguments are positional, so their order must match the generator's parameter
            ' list. RC.CompanyId here already holds the value set by the override above.
            table = R.GenerateLyncOrganizationReport(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, False, RC.CompanyName, RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, RC.SubResellerID, 0, 0, totalRecords, RC.StaffRoleId)
            ' A null table and a table with zero rows both go to the Else branch. An empty result
            ' therefore reaches the caller as an exception carrying the NoDataToExport text, not
            ' as an empty JSON array.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                If MPHeader.CompanyId <> 1 Then
                    ' For callers whose CompanyId is not 1, the column named by the SPT002811
                    ' resource is removed before serialization. The Contains check guards Remove,
                    ' which would throw if the column were absent.
                    If table.Columns.Contains(Resources.Content.SPT002811) Then table.Columns.Remove(Resources.Content.SPT002811)
                End If
                ' Audit-write failures are caught and discarded, so a logging problem cannot turn
                ' a report that was fetched into an error for the caller.
                Try
                    ' The long description records the header's CompanyId, EmployeeId and
                    ' UserName, not the criteria values, so the audit shows who asked rather than
                    ' what was asked for.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetLyncOrganizationUsageReportJSON: Skype4B Organization UsageReport fetched successfully.", "GetLyncOrganizationUsageReportJSON: Skype4B Organization UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Serialization happens only after the column removal, so a removed column never
                ' appears in the returned JSON.
                Return Utility.Utility.GetJsonFromDataTable(table)
            Else
                ' This is a plain Exception, not AuthenticationException, so callers can tell an
                ' empty report from a rejected request. No audit entry is written on this path.
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        Else
            ' Uses the same swallow-on-failure audit pattern as the success path, but logs
            ' ResponseType.Error and uses identical short and long texts.
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetLyncOrganizationUsageReportJSON: Error in getting Skype4B Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetLyncOrganizationUsageReportJSON: Error in getting Skype4B Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The message begins with the InvalidCredentials code name, followed by a fixed
            ' explanation; every method in this file throws the same text.
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Typed-array variant: SharePointUsageReport.GetReport receives the whole criteria object, so
    ''' no Reports instance, DataTable or column removal is involved.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get SharePoint Organization usage report")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetSharePointOrganizationUsageReport(RC As Hosting.Reporting.ReportingCriteria) As Hosting.Reporting.Organization.SharePointUsageReport()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            ' ToArray turns the GetReport result into the array the web method returns. Unlike the
            ' JSON variants, there is no row-count check, so no NoDataToExport exception is raised
            ' here.
            Dim result As Hosting.Reporting.Organization.SharePointUsageReport() = Hosting.Reporting.Organization.SharePointUsageReport.GetReport(RC).ToArray
            Try
                ' The audit entry is written only after the report has been built, so a failure
                ' inside GetReport propagates without a success entry.
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetSharePointOrganizationUsageReport: SharePoint Organization UsageReport fetched successfully.", "GetSharePointOrganizationUsageReport: SharePoint Organization UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return result
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetSharePointOrganizationUsageReport: Error in getting SharePoint Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetSharePointOrganizationUsageReport: Error in getting SharePoint Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' The JSON counterpart of the method above builds its data through
    ''' Reports.GenerateSharePointOrganizationReport rather than SharePointUsageReport.GetReport.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get SharePoint Organization usage report in JSON")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetSharePointOrganizationUsageReportJSON(RC As Hosting.Reporting.ReportingCriteria) As String
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim table As DataTable = Nothing
            ' Constructed exactly as in the Lync JSON method, with the same caller-scope flag.
            Dim R As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False), False)
            Dim totalRecords As Integer = 0
            ' Besides the RC fields, this call passes fixed arguments supplied here ("0", False,
            ' False, 0, 0), plus totalRecords. RC.SharePointSiteUrl is the one criteria field this
            ' report uses that the Lync report does not.
            table = R.GenerateSharePointOrganizationReport(RC.OrganizationName, RC.SharePointSiteUrl, RC.CustomerName, RC.CompanyId, "0", RC.CustomerId, RC.CompanyName, RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, RC.SubResellerID, False, 0, 0, totalRecords, RC.StaffRoleId)
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                If MPHeader.CompanyId <> 1 Then
                    ' Performs the same SPT002811 column removal as the Lync JSON method, applied
                    ' only when the header CompanyId is not 1.
                    If table.Columns.Contains(Resources.Content.SPT002811) Then table.Columns.Remove(Resources.Content.SPT002811)
                End If
                Try
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetSharePointOrganizationUsageReportJSON: SharePoint Organization UsageReport fetched successfully.", "GetSharePointOrganizationUsageReportJSON: SharePoint Organization UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Return Utility.Utility.GetJsonFromDataTable(table)
            Else
                ' Null or empty tables end here with the NoDataToExport text, after the company
                ' override has already been applied.
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetSharePointOrganizationUsageReportJSON: Error in getting SharePoint Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetSharePointOrganizationUsageReportJSON: Error in getting SharePoint Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Typed-array CRM report; the header check and company override match the SharePoint typed
    ''' method.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get CRM Organization usage report")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetCRMOrganizationUsageReport(RC As Hosting.Reporting.ReportingCriteria) As Hosting.Reporting.Organization.CRMUsageReport()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim totalRecords As Integer = 0
            ' Unlike SharePointUsageReport.GetReport, CRMUsageReport.GetReport also takes two
            ' literal zeros and totalRecords after the criteria.
            Dim result As Hosting.Reporting.Organization.CRMUsageReport() = Hosting.Reporting.Organization.CRMUsageReport.GetReport(RC, 0, 0, totalRecords).ToArray
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetCRMOrganizationUsageReport: CRM Organization UsageReport fetched successfully.", "GetCRMOrganizationUsageReport: CRM Organization UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The array is returned even when empty, because this path has no row check.
            Return result
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetCRMOrganizationUsageReport: Error in getting CRM Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetCRMOrganizationUsageReport: Error in getting CRM Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' JSON CRM report; it follows the same check, override, generate, trim, audit and serialize
    ''' sequence as the other JSON methods.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get CRM Organization usage report in JSON")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetCRMOrganizationUsageReportJSON(RC As Hosting.Reporting.ReportingCriteria) As String
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim table As DataTable = Nothing
            Dim R As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False), False)
            ' RC.CompanyId is passed twice, in the first and fifth positions, and both carry the
            ' overridden value. Unlike the Lync, SharePoint and mailbox generators, this call
            ' takes no totalRecords or zero arguments.
            table = R.GenerateCRMOrganizationReport(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CRMOrgDisplayName, RC.CompanyId, RC.CustomerId, RC.CompanyName, RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, RC.SubResellerID, False, RC.StaffRoleId)
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                If MPHeader.CompanyId <> 1 Then
                    ' Drops the SPT002811 column for callers whose CompanyId is not 1, the same
                    ' rule as the other JSON methods.
                    If table.Columns.Contains(Resources.Content.SPT002811) Then table.Columns.Remove(Resources.Content.SPT002811)
                End If
                Try
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetCRMOrganizationUsageReportJSON: CRM Organization UsageReport fetched successfully.", "GetCRMOrganizationUsageReportJSON: CRM Organization UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Return Utility.Utility.GetJsonFromDataTable(table)
            Else
                ' A null table or a table with zero rows is reported through this exception rather
                ' than as empty JSON.
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetCRMOrganizationUsageReportJSON: Error in getting CRM Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetCRMOrganizationUsageReportJSON: Error in getting CRM Organization UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Typed-array mailbox report; it returns MailBoxUsageReport objects from the User reporting
    ''' namespace rather than the Organization one.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Exchange Mailbox usage report")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetExchangeMailboxUsageReport(RC As Hosting.Reporting.ReportingCriteria) As Hosting.Reporting.User.MailBoxUsageReport()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            ' Built directly from the criteria by MailBoxUsageReport.GetReport, with no paging
            ' arguments and no emptiness check.
            Dim result As Hosting.Reporting.User.MailBoxUsageReport() = Hosting.Reporting.User.MailBoxUsageReport.GetReport(RC).ToArray
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetExchangeMailboxUsageReport: Exchange mailbox UsageReport fetched successfully.", "GetExchangeMailboxUsageReport: Exchange mailbox UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The result is returned after the audit attempt, whatever the audit outcome.
            Return result
        Else
            Try
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetExchangeMailboxUsageReport: Error in getting Exchange mailbox UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetExchangeMailboxUsageReport: Error in getting Exchange mailbox UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' The JSON mailbox report requires the longest positional argument list of any generator in
    ''' this file.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to get Exchange Mailbox usage report in JSON")>
    <SoapHeader(NameOf(MPHeader))>
    Public Function GetExchangeMailboxUsageReportJSON(RC As Hosting.Reporting.ReportingCriteria) As String
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then RC.CompanyId = MPHeader.CompanyId
            Dim table As DataTable = Nothing
            Dim R As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False), False)
            Dim totalRecords As Integer = 0
            ' Most arguments are fixed literals: empty strings, "0", "-1", and CInt("-1"), which
            ' is the integer -1. Only the company, organization, customer, language, sub-reseller
            ' and staff-role values come from RC. Because the call is positional, any change to
            ' the generator's parameters means recounting this list.
            table = R.GenerateExchangeMailBoxUsageReport(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, RC.CompanyName, "-1", RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "0", String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, CInt("-1"), "-1", False, RC.SubResellerID, "", "", "", "", "-1", "-1", "-1", "-1", 0, 0, totalRecords, RC.StaffRoleId)
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                If MPHeader.CompanyId <> 1 Then
                    ' Same SPT002811 column removal as the other JSON methods, and it must stay
                    ' before the JSON conversion.
                    If table.Columns.Contains(Resources.Content.SPT002811) Then table.Columns.Remove(Resources.Content.SPT002811)
                End If
                Try
                    ' Success is audited only when rows exist; an empty report is never logged as
                    ' fetched.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetExchangeMailboxUsageReportJSON: Exchange mailbox UsageReport fetched successfully.", "GetExchangeMailboxUsageReportJSON: Exchange mailbox UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName, Utility.Constants.ResponseType.Successfull, AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The trimmed table becomes the method's string result.
                Return Utility.Utility.GetJsonFromDataTable(table)
            Else
                ' This exception carries the resource text, so its language follows
                ' Resources.Content rather than RC.LanguageCode.
                Throw New Exception(Resources.Content.NoDataToExport)
            End If
        Else
            Try
                ' The failure audit text is fixed and records no header fields, because the header
                ' may be missing on this path.
                SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Web_Services, Utility.Constants.EventItem.RequestResource, "GetExchangeMailboxUsageReportJSON: Error in getting Exchange mailbox UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", "GetExchangeMailboxUsageReportJSON: Error in getting Exchange mailbox UsageReport. Parameters: Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' Thrown after the audit attempt, so the failure is logged, when logging works, before
            ' the caller sees the exception.
            Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

End Class
