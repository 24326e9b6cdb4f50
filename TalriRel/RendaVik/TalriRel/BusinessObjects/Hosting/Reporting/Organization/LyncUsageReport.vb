Imports Reports = RendaVik.TalriRel.DBCore.Reports

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Reporting.Organization

    ''' <summary>
    ''' One Skype for Business organisation: its customer, the company the customer belongs to, its enabled
    ''' users, those of them who may call phones (Enterprise Voice) and its SIP domains.
    ''' </summary>
    <Serializable()>
    Public Class LyncUsageReport

        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property Users As Integer
        Public Property EnterpriseVoiceUsers As Integer
        Public Property SIPDomains As Integer

        ''' <summary>
        ''' The rows the criteria select, of active customers and subscriptions.
        ''' </summary>
        Public Shared Function GetReport(ByVal RC As ReportingCriteria) As List(Of LyncUsageReport)
            Dim rows As DataTable = Reports.LyncOrganizations(RC.CompanyId, RC.OrganizationName, RC.CustomerName, RC.CustomerId, False, RC.CompanyName,
                                                              False, False, RC.SubResellerID, RC.StaffRoleId)
            Return rows.Rows.Cast(Of DataRow)().Select(
                Function(row) New LyncUsageReport With {
                    .OrganizationName = row("OrganizationName").ToString(),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = row("CustomerName").ToString(),
                    .CompanyName = row("CompanyName").ToString(),
                    .Users = CInt(row("Users")),
                    .EnterpriseVoiceUsers = CInt(row("EnterpriseVoiceUsers")),
                    .SIPDomains = CInt(row("SIPDomains"))}).ToList()
        End Function

    End Class

End Namespace
