Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.User

    ''' <summary>
    ''' One mailbox of an Exchange organisation: its organisation, customer and the customer's company, its
    ''' name and addresses, kind, database and state.
    ''' </summary>
    <Serializable()>
    Public Class MailBoxUsageReport

        ''' <summary>
        ''' Each property is filled from one column of the mailbox row, and a null text column reads
        ''' as an empty string.
        ''' </summary>
        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        ''' <summary>
        ''' DisplayName is read from the row's MailboxDisplayName column, not from a column named
        ''' DisplayName.
        ''' </summary>
        Public Property DisplayName As String = String.Empty
        Public Property EmailAddress As String = String.Empty
        Public Property UPN As String = String.Empty
        Public Property MailboxType As String = String.Empty
        Public Property DatabaseName As String = String.Empty
        ''' <summary>
        ''' Disabled and CreatedDate go through CBool and CDate, so a null in either column throws
        ''' InvalidCastException rather than giving False or Date.MinValue.
        ''' </summary>
        Public Property Disabled As Boolean
        Public Property CreatedDate As Date

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of MailBoxUsageReport)
            ' Only CompanyId, OrganizationName, CustomerName, CustomerId, CompanyName,
            ' SubResellerID and StaffRoleId vary this call. Every other argument is a fixed
            ' literal, so CRMOrgDisplayName, SharePointSiteUrl and LanguageCode have no effect on
            ' this report.
            Dim rows As DataTable = Reports.ExchangeMailboxes(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, RC.CompanyName, "-1", False, False,
                                                              String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "0", String.Empty,
                                                              String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, -1, "-1", False,
                                                              RC.SubResellerID, String.Empty, String.Empty, String.Empty, String.Empty, "-1", "-1", "-1", "-1",
                                                              RC.StaffRoleId)
            ' The list keeps the returned table's row order, and an empty table gives an empty
            ' list rather than Nothing.
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New MailBoxUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .DisplayName = row("MailboxDisplayName").ToString(),
                    .EmailAddress = row("EmailAddress").ToString(),
                    .UPN = row("UPN").ToString(),
                    .MailboxType = row("MailboxType").ToString(),
                    .DatabaseName = row("DatabaseName").ToString(),
                    .Disabled = CBool(row("Disabled")),
                    .CreatedDate = CDate(row("CreatedDate"))}).ToList()
        End Function

    End Class

End Namespace
