Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting

    ''' <summary>
    ''' What a usage report is asked for: whose data (company, customer, or a sub-reseller's
    ''' customers), narrowed by parts of names, in which language its headers are, and for which staff
    ''' role. A web method forces the company to the caller's own unless the caller is the provider.
    ''' </summary>
    <Serializable()>
    Public Class ReportingCriteria

        ''' <summary>
        ''' The company reported on (1, the provider: every company).
        ''' </summary>
        Public Property CompanyId As Integer

        ''' <summary>
        ''' One customer, or 0 for all.
        ''' </summary>
        Public Property CustomerId As Integer

        ''' <summary>
        ''' Only the customers of this sub-reseller company, or 0 for all.
        ''' </summary>
        Public Property SubResellerID As Integer

        ''' <summary>
        ''' The staff role asking (0: not staff, e.g. the API); it must be a role of CompanyId.
        ''' </summary>
        Public Property StaffRoleId As Integer

        ''' <summary>
        ''' The language of the report's headers, e.g. "en-us".
        ''' </summary>
        Public Property LanguageCode As String = "en-us"

        ''' <summary>
        ''' Part of the organisation name, of the customer's name, of the reseller company's name.
        ''' </summary>
        Public Property OrganizationName As String = String.Empty
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty

        ''' <summary>
        ''' Part of the name a CRM organisation shows its users, of a SharePoint site collection's
        ''' address.
        ''' </summary>
        Public Property CRMOrgDisplayName As String = String.Empty
        Public Property SharePointSiteUrl As String = String.Empty

        ''' <summary>
        ''' Part of a Microsoft 365 tenant's name (CSP reports); the first and last day of an Azure
        ''' consumption report.
        ''' </summary>
        Public Property CSPTenantName As String = String.Empty
        Public Property AzureReportFromDate As Date = Date.Today.AddMonths(-1)
        Public Property AzureReportToDate As Date = Date.Today

    End Class

End Namespace
