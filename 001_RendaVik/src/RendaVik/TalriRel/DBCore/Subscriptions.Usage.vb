Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Subscriptions

#Region "Usage over quota"

        ''' <summary>
        ''' How many of the company's customers ("-1": of every company; CustomerId "-1": any, else only
        ''' that one) have an organisation using more storage than its quota (HB_tblOrganizationUsage), one
        ''' row: ResellerCount (the accounts that stand for a reseller company) and CustomerCount (end
        ''' customers). Runs on the caller's command when Cmd is given.
        ''' </summary>
        Public Shared Function SubscriptionResourcesOverUsedClientCount(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object) As SqlDataReader
            Dim company As Integer = General.ToInt(CompanyId, -1)
            Dim customer As Integer = General.ToInt(CustomerId, -1)
            Return General.ExecuteReader(Cmd,
                "SELECT ISNULL(SUM(CASE WHEN c.OwnerId <> 0 THEN 1 ELSE 0 END), 0) AS ResellerCount, " &
                "ISNULL(SUM(CASE WHEN c.OwnerId = 0 THEN 1 ELSE 0 END), 0) AS CustomerCount FROM HB_tblCustomers c " &
                "WHERE (@CompanyId = 0 OR c.CompanyId = @CompanyId) AND (@CustomerId = 0 OR c.CustomerId = @CustomerId) " &
                "AND EXISTS (SELECT 1 FROM HB_tblOrganizationUsage u WHERE u.CustomerId = c.CustomerId " &
                "AND u.StorageQuotaMB > 0 AND u.StorageUsedMB > u.StorageQuotaMB)",
                General.Param("@CompanyId", If(company > 0, company, 0)),
                General.Param("@CustomerId", If(customer > 0, customer, 0)))
        End Function

#End Region

    End Class

End Namespace
