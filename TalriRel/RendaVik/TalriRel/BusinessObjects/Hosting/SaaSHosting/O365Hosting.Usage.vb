Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    Partial Public Class O365Hosting

#Region "Usage report"

        ''' <summary>
        ''' The CSP subscriptions (offers) of the Microsoft 365 subscriptions of a company's customers, with
        ''' their licences as last read from Microsoft, as a report table in the language LanguageCode (see
        ''' DBCore.Reports.GenerateCSPSubscriptionUsageReport): narrowed by plan, partner profile, names,
        ''' tenant and subscription name; prices only with ShowPrices.
        ''' </summary>
        Public Shared Function GetO365SubscriptionUsageReport(ByVal LanguageCode As Object, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                                              ByVal PackageId As Integer, ByVal PartnerProfileId As Integer, ByVal CompanyName As String,
                                                              ByVal CustomerName As String, ByVal TenantName As String, ByVal OrganizationName As String,
                                                              ByVal ActiveOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal OwnCustomersOnly As Boolean,
                                                              ByVal ShowPrices As Boolean, ByVal SortColumn As String, ByVal SortDirection As String,
                                                              ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SubResellerID As Object,
                                                              ByVal DeferredBillingOnly As Boolean, ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            Return New DBCore.Reports(LanguageCode, CompanyId, CustomerId, OwnCustomersOnly, IncludeCancelled).GenerateCSPSubscriptionUsageReport(
                CompanyId, CustomerId, PackageId, PartnerProfileId, CompanyName, CustomerName, TenantName, OrganizationName, ActiveOnly, ShowPrices,
                SortColumn, SortDirection, PageIndex, PageSize, SubResellerID, DeferredBillingOnly, TotalRecords, StaffRoleId)
        End Function

#End Region

    End Class

End Namespace
