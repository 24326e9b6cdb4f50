Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.User

    ''' <summary>
    ''' One Skype for Business user: its organisation, customer and the customer's company, its SIP address and
    ''' name, whether it may call phones (Enterprise Voice) and is enabled.
    ''' </summary>
    <Serializable()>
    Public Class LyncUserUsageReport

        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property SIPAddress As String = String.Empty
        Public Property DisplayName As String = String.Empty
        Public Property EnterpriseVoiceEnabled As Boolean
        Public Property IsEnabled As Boolean

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of LyncUserUsageReport)
            Dim rows As DataTable = Reports.LyncUsers(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, False, RC.CompanyName, False, False,
                                                      String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, 0, String.Empty, String.Empty,
                                                      String.Empty, String.Empty, RC.SubResellerID, RC.StaffRoleId)
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New LyncUserUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .SIPAddress = row("SIPAddress").ToString(),
                    .DisplayName = row("DisplayName").ToString(),
                    .EnterpriseVoiceEnabled = CBool(row("EnterpriseVoiceEnabled")),
                    .IsEnabled = CBool(row("IsEnabled"))}).ToList()
        End Function

    End Class

End Namespace
