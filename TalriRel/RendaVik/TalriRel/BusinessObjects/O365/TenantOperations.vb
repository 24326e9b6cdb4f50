Namespace RendaVik.TalriRel.BusinessObjects.O365

    ''' <summary>
    ''' The Microsoft 365 tenants of a company's customers as the reports show them: their licences and
    ''' Azure consumption as last read from Microsoft's partner services.
    ''' </summary>
    Public Class TenantOperations

        ''' <summary>
        ''' One row per tenant: its offers and the licences bought and assigned (see
        ''' DBCore.Reports.CSPTenantUsage), in the language LanguageCode; with Detailed one row per tenant
        ''' and offer (GetDetailedUsageReport).
        ''' </summary>
        Public Shared Function GetUsageReport(ByVal LanguageCode As Object, ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                              ByVal CustomerId As Object, ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean,
                                              ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SortColumn As String,
                                              ByVal SortDirection As String, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SubResellerID As Object,
                                              ByRef TotalRecords As Integer, ByVal StaffRoleId As Object, Optional ByVal Detailed As Boolean = False) As DataTable
            Return New DBCore.Reports(LanguageCode, CompanyId, CustomerId, OwnCustomersOnly, IncludeCancelled).GenerateCSPTenantUsageReport(
                TenantName, CustomerName, CompanyId, CustomerId, CompanyName, IncludeEmptyTenants, SortColumn, SortDirection, PageIndex, PageSize,
                SubResellerID, TotalRecords, StaffRoleId, Detailed)
        End Function

        ''' <summary>
        ''' One row per tenant and offer: the licences bought, assigned and still free, in the language
        ''' LanguageCode.
        ''' </summary>
        Public Shared Function GetDetailedUsageReport(ByVal LanguageCode As Object, ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                                      ByVal CustomerId As Object, ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean,
                                                      ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SortColumn As String,
                                                      ByVal SortDirection As String, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SubResellerID As Object,
                                                      ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            Return GetUsageReport(LanguageCode, TenantName, CustomerName, CompanyId, CustomerId, CompanyName, IncludeEmptyTenants, OwnCustomersOnly,
                                  IncludeCancelled, SortColumn, SortDirection, PageIndex, PageSize, SubResellerID, TotalRecords, StaffRoleId, True)
        End Function

        ''' <summary>
        ''' The tenants' Azure consumption between two days (see DBCore.Reports.GenerateAzureUsageReport),
        ''' in the language LanguageCode; costs only with ShowCost.
        ''' </summary>
        Public Shared Function GetAzureUsageReport(ByVal LanguageCode As Object, ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object,
                                                   ByVal CustomerId As Object, ByVal CompanyName As String, ByVal FromDate As Date, ByVal ToDate As Date,
                                                   ByVal MeterCategory As String, ByVal ResourceName As String, ByVal ResourceGroup As String,
                                                   ByVal AzureSubscription As String, ByVal Region As String, ByVal GroupByDay As Boolean,
                                                   ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal ShowCost As Boolean,
                                                   ByVal SortColumn As String, ByVal SortDirection As String, ByVal PageSize As Integer, ByVal PageIndex As Integer,
                                                   ByVal SubResellerID As Object, ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            Return New DBCore.Reports(LanguageCode, CompanyId, CustomerId, OwnCustomersOnly, IncludeCancelled).GenerateAzureUsageReport(
                TenantName, CustomerName, CompanyId, CustomerId, CompanyName, FromDate, ToDate, MeterCategory, ResourceName, ResourceGroup,
                AzureSubscription, Region, GroupByDay, ShowCost, SortColumn, SortDirection, PageSize, PageIndex, SubResellerID, TotalRecords, StaffRoleId)
        End Function

    End Class

End Namespace
