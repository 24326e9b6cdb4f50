Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.Organization

    ''' <summary>
    ''' One Exchange organisation: its customer, the company the customer belongs to (the reseller, or the
    ''' provider) and its mailboxes, all and by kind (rooms and equipment are resource mailboxes).
    ''' </summary>
    <Serializable()>
    Public Class ExchangeUsageReport

        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property Mailboxes As Integer
        Public Property UserMailboxes As Integer
        Public Property SharedMailboxes As Integer
        Public Property ResourceMailboxes As Integer

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of ExchangeUsageReport)
            Dim rows As DataTable = Reports.ExchangeOrganizations(RC.OrganizationName, RC.CustomerName, RC.CompanyName, RC.CompanyId, RC.CustomerId, RC.SubResellerID,
                                                                  RC.StaffRoleId, False, False, False)
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New ExchangeUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .Mailboxes = CInt(row("Mailboxes")),
                    .UserMailboxes = CInt(row("UserMailboxes")),
                    .SharedMailboxes = CInt(row("SharedMailboxes")),
                    .ResourceMailboxes = CInt(row("ResourceMailboxes"))}).ToList()
        End Function

    End Class

End Namespace
