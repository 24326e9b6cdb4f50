Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.Organization

    ''' <summary>
    ''' One SharePoint organisation (subscription): its site collection, its customer, the company the customer
    ''' belongs to and its users.
    ''' </summary>
    <Serializable()>
    Public Class SharePointUsageReport

        ''' <summary>
        ''' Text properties start as empty strings, so an instance built without a row never holds
        ''' Nothing in them.
        ''' </summary>
        Public Property OrganizationName As String = String.Empty
        Public Property SiteUrl As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property Users As Integer

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of SharePointUsageReport)
            ' Only the criteria's name, site-address, company, customer, sub-reseller and
            ' staff-role fields vary this call; the other arguments are the same fixed literals on
            ' every run.
            Dim rows As DataTable = Reports.SharePointOrganizations(RC.OrganizationName, RC.SharePointSiteUrl, RC.CustomerName, RC.CompanyId, "0",
                                                                    RC.CustomerId, RC.CompanyName, False, False, RC.SubResellerID, False, RC.StaffRoleId)
            ' Every selected row is returned, with no paging. A null text column reads as an empty
            ' string, but CInt on a null CustomerId or Users throws InvalidCastException.
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New SharePointUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .SiteUrl = row("SiteUrl").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .Users = CInt(row("Users"))}).ToList()
        End Function

    End Class

End Namespace
