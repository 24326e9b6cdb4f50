Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.Organization

    ''' <summary>
    ''' One hosted organisation whose directory is synchronised from the customer's own Active
    ''' Directory (AD Sync): the customer's unit it is uploaded from and how many of its users came from
    ''' there.
    ''' </summary>
    <Serializable()>
    Public Class ADSyncUsageReport

        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty

        ''' <summary>
        ''' The company the customer belongs to (the reseller, or the provider).
        ''' </summary>
        Public Property CompanyName As String = String.Empty
        Public Property SyncedUsers As Integer
        Public Property OnPremisesOUName As String = String.Empty

        ''' <summary>
        ''' The organisations the criteria select, of active customers.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of ADSyncUsageReport)
            Dim rows As DataTable = Reports.ADSyncOrganizations(RC.OrganizationName, RC.CustomerName, RC.CompanyId, RC.CustomerId, RC.CompanyName,
                                                                RC.SubResellerID, False, RC.StaffRoleId, False, False)
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New ADSyncUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(), .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(), .CompanyName = row("CompanyName").ToString(),
                    .SyncedUsers = CInt(row("SyncedUsers")),
                    .OnPremisesOUName = row("OnPremisesOUName").ToString()}).ToList()
        End Function

    End Class

End Namespace
