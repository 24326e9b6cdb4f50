Namespace RendaVik.TalriRel.BusinessObjects.O365

    ''' <summary>
    ''' Microsoft Teams telephony of the tenants of a company's customers, as the reports show it.
    ''' </summary>
    Public Class O365Teams

        ''' <summary>
        ''' The tenants' Teams Direct Routing calls as last read from Microsoft (see
        ''' DBCore.Reports.GenerateDirectRoutingReport), with headers in the current culture.
        ''' </summary>
        Public Shared Function GetO365DirectRoutingReport(ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                                          ByVal CustomerId As Object, ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean,
                                                          ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SortColumn As String,
                                                          ByVal SortDirection As String, ByVal PageIndex As Integer, ByVal PageSize As Integer,
                                                          ByVal SummaryOnly As Boolean, ByVal SubResellerID As Object, ByRef TotalRecords As Integer,
                                                          ByVal StaffRoleId As Object) As DataTable
            Dim language As String = Threading.Thread.CurrentThread.CurrentUICulture.Name
            Return New DBCore.Reports(If(language = "", "en-us", language), CompanyId, CustomerId, OwnCustomersOnly, IncludeCancelled).GenerateDirectRoutingReport(
                TenantName, CustomerName, CompanyId, CustomerId, CompanyName, IncludeEmptyTenants, SortColumn, SortDirection, PageIndex, PageSize,
                SummaryOnly, SubResellerID, TotalRecords, StaffRoleId)
        End Function

    End Class

End Namespace
