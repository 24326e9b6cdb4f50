' Exposes authenticated SOAP web methods that return usage reports: one returns an array of report
' objects, and the rest return JSON text built from a DataTable. Every method follows the same
' path. It checks the MPHeader SOAP header and Validate(), and it narrows the requested company to
' the caller's own unless the header company id is 1. It then runs one report query, drops a
' resource-named column for callers other than company 1, writes a success audit entry and returns
' the data. A missing header or failed validation instead writes a failure audit entry and throws
' an AuthenticationException.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Web
Imports System.Data
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Expense
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore.DBCommands
Imports RendaVik.TalriRel.DBCore.DBParams
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Mail
Imports RendaVik.TalriRel.BusinessObjects.O365
Imports RendaVik.TalriRel.BusinessObjects.Bitdefender
Imports RendaVik.TalriRel.DBCore.BMDCommands
Imports RendaVik.TalriRel.BusinessObjects.ManageEngine.Desktop
Imports RendaVik.TalriRel.BusinessObjects.ManageEngine
Imports RendaVik.TalriRel.BusinessObjects.GoToTraining
Imports RendaVik.TalriRel.BusinessObjects.GoToMeetings
Imports RendaVik.TalriRel.BusinessObjects.GoToWebinar
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Google.Authenticator
Imports System.Web.Security
Imports Aruba.CloudService
Imports Newtonsoft.Json.Linq.JArray
Imports RendaVik.TalriRel.Utility.Utility
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.BusinessObjects.Hosting.Reporting
Imports RendaVik.TalriRel.DataModels.VMWareCloud
Imports RendaVik.TalriRel.DataModels.VMWareCloud.Reports
Imports Content = Resources.Content

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Reports"


    ''' <summary>
    ''' The True passed to WebMethod enables ASP.NET session state for this call. The SoapHeader
    ''' attribute binds the incoming header to the MPHeader member that every check below reads.
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get Skype4B User usage report")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncUserUsageReport(RC As ReportingCriteria) As BusinessObjects.Hosting.Reporting.User.LyncUserUsageReport()
        ' Created empty up front so the variable is never Nothing; the authenticated branch
        ' replaces it with the query result, and the failing branch never uses it.
        Dim list As List(Of BusinessObjects.Hosting.Reporting.User.LyncUserUsageReport) = New List(Of BusinessObjects.Hosting.Reporting.User.LyncUserUsageReport)
        ' AndAlso short-circuits, so Validate() runs only when a header was actually supplied. A
        ' request without a header goes straight to the failure branch rather than reaching
        ' Validate().
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Only a header company id of 1 may report on whatever company RC names. Any other
            ' caller has RC.CompanyId overwritten with its own id, so a request asking for
            ' CompanyId=42 sent by company 7 is run as company 7.
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            ' The criteria, already narrowed to the caller's company, go to the shared GetReport.
            ' Any exception it raises is not caught here, so it reaches the client as a SOAP fault
            ' and no audit entry is written.
            list = BusinessObjects.Hosting.Reporting.User.LyncUserUsageReport.GetReport(RC).ToList()

            ' The audit write sits in a Try with an empty Catch, so a logging failure never turns
            ' a report that was built successfully into an error response.
            Try
                Dim AuditMessage As String = "GetLyncUserUsageReport: Skype4B user UsageReport fetched successfully."
                ' The description records the header's company, employee and user name rather than
                ' the criteria values, so the trail shows who asked, not which filters were used.
                Dim AuditDescription As String = "GetLyncUserUsageReport: Skype4B user UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' An empty result comes back as a zero-length array; the JSON methods below throw in
            ' that case instead.
            Return list.ToArray
        Else

            ' Rejection is audited with the same swallow-all guard, so the authentication
            ' exception below is still raised even if the log cannot be written.
            Try
                Dim AuditMessage As String = "GetLyncUserUsageReport: Error in getting Skype4B user UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetLyncUserUsageReport: Error in getting Skype4B user UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' Raised after the audit attempt; the message begins with the response code's name,
            ' followed by the human-readable reason.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get Skype4B User usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetLyncUserUsageReportJSON(RC As ReportingCriteria) As String
        ' The gate is the same as in the array method: a missing header or a False from Validate()
        ' leads to the failure audit and the AuthenticationException at the end.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            ' The fourth constructor argument is True for every caller except company 1, and the
            ' query call below repeats the same expression, so the object and the query get the
            ' same flag.
            Dim _Resellers As New Reports(RC.LanguageCode, RC.CompanyId, RC.CustomerId, IIf(MPHeader.CompanyId <> 1, True, False))
            Dim TotalCount As Integer = 0

            ' Apart from the criteria fields, the remaining filters are passed as empty strings
            ' and zeros. TotalCount starts at 0 and is handed to the call, but this method never
            ' reads it afterwards.
            dt = _Resellers.GenerateLyncUserReport(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, False, RC.CompanyName, RC.LanguageCode, IIf(MPHeader.CompanyId <> 1, True, False), False, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, 0, String.Empty, String.Empty, String.Empty, String.Empty, RC.SubResellerID, 0, 0, TotalCount, RC.StaffRoleId)

            ' A Nothing table and a table with zero rows are treated alike; both end in the
            ' NoDataToExport exception.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' For callers other than company 1, the column whose name is the resource string
                ' SPT002811 is dropped before serialising. Contains is checked first because
                ' DataColumnCollection.Remove throws when the column is absent.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' Success is audited only after rows exist and the column has been stripped, so an
                ' empty result leaves no success entry.
                Try
                    Dim AuditMessage As String = "GetLyncUserUsageReportJSON: Skype4B user UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetLyncUserUsageReportJSON: Skype4B user UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' The trimmed table is turned into a JSON string by the shared utility. The column
                ' removal has to happen before this call to keep that column out of the output.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' A plain Exception carrying the localised NoDataToExport text, so clients get a
                ' fault rather than an empty JSON payload.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' The rejection audit is wrapped so a logging error cannot hide the authentication
            ' failure that follows.
            Try
                Dim AuditMessage As String = "GetLyncUserUsageReportJSON: Error in getting Skype4B user UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetLyncUserUsageReportJSON: Error in getting Skype4B user UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' Same message format as the other methods, so one client-side check on the response
            ' code covers every report here.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get CSP Tenant Usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPTenantUsageReportJSON(RC As ReportingCriteria) As String
        ' Caller gate and company narrowing follow exactly the rules described for the first
        ' method.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            Dim TotalCount As Integer = 0

            ' Rows are requested sorted by "CustCompanyName" ascending. The tenant and customer
            ' names from RC filter the result together with the narrowed company id.
            dt = O365.TenantOperations.GetUsageReport(RC.LanguageCode, RC.CSPTenantName, RC.CustomerName, _
                                                            RC.CompanyId, RC.CustomerId, RC.CompanyName, _
                                                            False, IIf(MPHeader.CompanyId <> 1, True, False), _
                                                            False, "CustCompanyName", "ASC", 0, 0, RC.SubResellerID, TotalCount, RC.StaffRoleId)

            ' Nothing and zero rows both fall through to the no-data exception.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' The column-hiding rule matches the other JSON methods and applies only when the
                ' header company is not 1.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' Audited only once a non-empty table is ready; the event item constant is the
                ' same one the other report methods log.
                Try
                    Dim AuditMessage As String = "GetCSPTenantUsageReportJSON: CSP Tenant UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetCSPTenantUsageReportJSON: CSP Tenant UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' Serialisation happens after the column removal, so non-1 callers never receive
                ' that column.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' No rows means a fault carrying the localised no-data text, not an empty array.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' The failure audit runs before the throw, and the empty Catch keeps a logging error
            ' from replacing the authentication exception.
            Try
                Dim AuditMessage As String = "GetCSPTenantUsageReportJSON: Error in getting CSP Tenant UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetCSPTenantUsageReportJSON: Error in getting CSP Tenant UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' The client receives the response code name plus the reason text.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get CSP Subscription Usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPSubscriptionUsageReportJSON(RC As ReportingCriteria) As String
        ' Same header check; for a caller other than company 1, the criteria company id is
        ' replaced by the caller's id.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            Dim TotalCount As Integer = 0

            ' The billing flag comes from the module info of the header's company, not from
            ' RC.CompanyId. When company 1 asks about another company, the flag therefore reflects
            ' company 1's settings. Rows are sorted by "CustomOfferName" ascending, and TotalCount
            ' is passed but not read later.
            dt = SaaSHosting.O365Hosting.GetO365SubscriptionUsageReport(RC.LanguageCode, RC.CompanyId, RC.CustomerId, _
                                                                        0, 0, RC.CompanyName, _
                                                                        RC.CustomerName, RC.CSPTenantName, RC.OrganizationName, _
                                                                        True, False, IIf(MPHeader.CompanyId <> 1, True, False), _
                                                                        Helper.GetModuleInfo(MPHeader.CompanyId).IsBillingEnabled, "CustomOfferName", "ASC", 0, 0, RC.SubResellerID, _
                                                                        False, TotalCount, RC.StaffRoleId)

            ' An empty or Nothing result goes to the NoDataToExport branch.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' Hidden for non-1 callers only; the Contains check avoids an exception when the
                ' report has no such column.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' The success entry records the requesting header identity; failures to write it
                ' are ignored.
                Try
                    Dim AuditMessage As String = "GetCSPSubscriptionUsageReportJSON: CSP Subscription UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetCSPSubscriptionUsageReportJSON: CSP Subscription UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' JSON is produced from the table after trimming.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' A plain Exception signals that nothing matched the criteria.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' Rejection is logged as a Failure response type before the exception is raised.
            Try
                Dim AuditMessage As String = "GetCSPSubscriptionUsageReportJSON: Error in getting CSP Subscription UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetCSPSubscriptionUsageReportJSON: Error in getting CSP Subscription UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' Same authentication error text as every other method in this class.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get CSP Detailed Usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPDetailedUsageReportJSON(RC As ReportingCriteria) As String
        ' Gate and company narrowing are identical to the tenant report above.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            Dim TotalCount As Integer = 0

            ' Takes the same argument layout as the tenant usage call, including the
            ' "CustCompanyName" ascending sort and the flag that is True for non-1 callers.
            dt = O365.TenantOperations.GetDetailedUsageReport(RC.LanguageCode, RC.CSPTenantName, RC.CustomerName, _
                                                            RC.CompanyId, RC.CustomerId, RC.CompanyName, _
                                                            False, IIf(MPHeader.CompanyId <> 1, True, False), _
                                                            False, "CustCompanyName", "ASC", 0, 0, RC.SubResellerID, TotalCount, RC.StaffRoleId)

            ' The no-data case throws rather than returning an empty JSON array.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' Column SPT002811 is removed only for callers whose header company id is not 1.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' The audit entry is attempted only after a non-empty, trimmed table exists.
                Try
                    Dim AuditMessage As String = "GetCSPDetailedUsageReportJSON: CSP Detailed UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetCSPDetailedUsageReportJSON: CSP Detailed UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' The trimmed table is returned as JSON text.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' The localised NoDataToExport message is raised as a general exception.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' The failure audit is swallowed on error so the authentication exception below always
            ' follows.
            Try
                Dim AuditMessage As String = "GetCSPDetailedUsageReportJSON: Error in getting CSP Detailed UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetCSPDetailedUsageReportJSON: Error in getting CSP Detailed UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' The authentication failure message starts with the response code name.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get CSP Azure Usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPAzureUsageReportJSON(RC As ReportingCriteria) As String
        ' Header and Validate() gate, then company narrowing for non-1 callers.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            Dim TotalCount As Integer = 0

            ' CDate converts the Azure date range from the criteria. A value it cannot convert
            ' raises an InvalidCastException before the query runs, and nothing here catches it.
            ' Results are sorted by "TenantName" ascending, and the billing flag again comes from
            ' the header's company.
            dt = O365.TenantOperations.GetAzureUsageReport(RC.LanguageCode, RC.CSPTenantName, RC.CustomerName, _
                                                            RC.CompanyId, RC.CustomerId, RC.CompanyName, CDate(RC.AzureReportFromDate), CDate(RC.AzureReportToDate), _
                                                        String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, False, _
                                                            IIf(MPHeader.CompanyId <> 1, True, False), _
                                                            False, Helper.GetModuleInfo(MPHeader.CompanyId).IsBillingEnabled, "TenantName", "Asc", 0, 1, RC.SubResellerID, TotalCount, RC.StaffRoleId)

            ' Nothing or zero rows lead to the no-data exception.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' As in the other JSON reports, the resource-named column is hidden from callers
                ' other than company 1.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' The success audit runs only when data is being returned.
                Try
                    Dim AuditMessage As String = "GetCSPAzureUsageReportJSON: CSP Azure UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetCSPAzureUsageReportJSON: CSP Azure UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' The table, minus any hidden column, is serialised and returned.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' An empty date range or a filter that matches nothing ends here as a fault.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' Rejected callers are audited with a Failure response type; logging errors are
            ' ignored.
            Try
                Dim AuditMessage As String = "GetCSPAzureUsageReportJSON: Error in getting CSP Azure UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetCSPAzureUsageReportJSON: Error in getting CSP Azure UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' Thrown after the failure audit with the shared authentication message.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Fetch by JSON from Reports API
    ''' </summary>
    <WebMethod(True, Description:="Public Web-Method to get CSP Direct Routing Usage report in JSON")>
    <SoapHeader("MPHeader")>
    Public Function GetCSPDirectRoutingUsageReportJSON(RC As ReportingCriteria) As String
        ' Same gate; a non-1 caller's criteria company id is overwritten with its own.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                RC.CompanyId = MPHeader.CompanyId
            End If

            Dim dt As DataTable = Nothing
            Dim TotalCount As Integer = 0

            ' Unlike the other JSON reports, no language code is passed to this query. It sorts by
            ' "TenantName" ascending, and TotalCount is passed but not read afterwards.
            dt = O365.O365Teams.GetO365DirectRoutingReport(RC.CSPTenantName, RC.CustomerName, RC.CompanyId, RC.CustomerId, RC.CompanyName, _
                                                                                  False, IIf(MPHeader.CompanyId <> 1, True, False), _
                                                                                  False, "TenantName", "ASC", 0, 0, True, RC.SubResellerID, TotalCount, RC.StaffRoleId)

            ' Without rows, the method throws the no-data exception.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' The column is stripped for non-1 callers, guarded by Contains so a missing
                ' column does not throw.
                If MPHeader.CompanyId <> 1 Then
                    If dt.Columns.Contains(Resources.Content.SPT002811) Then
                        dt.Columns.Remove(Resources.Content.SPT002811)
                    End If
                End If

                ' The success audit is best-effort; an exception while logging is discarded and
                ' the JSON is still returned.
                Try
                    Dim AuditMessage As String = "GetCSPDirectRoutingReportJSON: CSP Direct Routing UsageReport fetched successfully."
                    Dim AuditDescription As String = "GetCSPDirectRoutingUsageReportJSON: CSP Direct Routing UsageReport fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception

                End Try

                ' The trimmed table is serialised to the JSON returned to the client.
                Return Utility.GetJsonFromDataTable(dt)
            Else
                ' A general exception carrying the localised no-data text.
                Throw New Exception(Content.NoDataToExport)
            End If

        Else

            ' Invalid credentials are logged as a Failure before the exception, and any logging
            ' error is swallowed.
            Try
                Dim AuditMessage As String = "GetCSPDirectRoutingUsageReportJSON: Error in getting CSP Direct Routing UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditDescription As String = "GetCSPDirectRoutingUsageReportJSON: Error in getting CSP Direct Routing UsageReport. Parameters: Reason=" & ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.CSP, Constants.EventItem.CSP_Reports_Retrieved_Skype4B_User_Report, AuditMessage, AuditDescription, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception

            End Try

            ' Raised with the same response code and reason as every other report method here.
            Throw New Hosting.AuthenticationException(ResponseCodes.InvalidAPICredentialsOrIPorDisabledAPI.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
