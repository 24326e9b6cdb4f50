Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.Organization

    ''' <summary>
    ''' One CRM organisation: the name it shows, its customer, the company the customer belongs to and its
    ''' users.
    ''' </summary>
    <Serializable()>
    Public Class CRMUsageReport

        Public Property OrganizationName As String = String.Empty
        Public Property DisplayName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property Users As Integer

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions: PageSize rows from page
        ''' PageIndex (from 1), every row for PageSize 0; TotalRecords is the number of rows of all pages.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByRef TotalRecords As Integer) As List(Of CRMUsageReport)
            Dim rows As DataTable = Reports.CRMOrganizations(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CRMOrgDisplayName, RC.CustomerId, RC.CompanyName,
                                                             False, False, RC.SubResellerID, False, RC.StaffRoleId)
            rows = Reports.Page(rows, PageIndex, PageSize, TotalRecords)
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New CRMUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .DisplayName = row("DisplayName").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .Users = CInt(row("Users"))}).ToList()
        End Function

    End Class

End Namespace
