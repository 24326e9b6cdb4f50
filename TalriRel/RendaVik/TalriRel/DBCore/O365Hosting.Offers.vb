Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The tenants of Microsoft 365 subscriptions and the CSP subscriptions (offers) bought for them
    ''' (HB_tblO365Hosting, HB_tblO365Tenants, HB_tblO365HostingDetails).
    ''' </summary>
    Partial Public Class O365Hosting

        ''' <summary>
        ''' A tenant record by its id: O365HostingId, SubscriptionId, PartnerProfileId, CountryId, LocaleId (the
        ''' culture), DeferBilling, MicrosoftTenantId (empty while there is none), and the subscription's
        ''' CustomerId, CompanyId, SubscriptionName, PackageId, CycleId (its billing cycle) and PGId. No row when
        ''' there is none.
        ''' </summary>
        Public Shared Function GetO365Hosting(ByVal O365HostingId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT o.O365HostingId, o.SubscriptionId, o.PartnerProfileId, o.CountryId, o.LocaleId, o.DeferBilling, " &
                "ISNULL(t.MicrosoftTenantId, N'') AS MicrosoftTenantId, s.CustomerId, s.CompanyId, s.SubscriptionName, " &
                "sp.PackageId, sp.CycleId, sp.PGID AS PGId " &
                "FROM HB_tblO365Hosting o INNER JOIN HB_tblSubscriptions s ON s.Id = o.SubscriptionId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "LEFT JOIN HB_tblO365Tenants t ON t.O365HostingId = o.O365HostingId " &
                "WHERE o.O365HostingId = @O365HostingId",
                General.Param("@O365HostingId", General.ToInt(O365HostingId)))
        End Function

        ''' <summary>
        ''' True when a tenant of that name (e.g. acme.onmicrosoft.com) is recorded already.
        ''' </summary>
        Public Shared Function IsTenantNameTaken(ByVal TenantName As String) As Boolean
            Return General.ToInt(General.ExecuteScalar(Nothing, "SELECT COUNT(*) FROM HB_tblO365Tenants WHERE TenantName = @TenantName",
                                                       General.Param("@TenantName", If(TenantName, String.Empty).Trim()))) > 0
        End Function

        ''' <summary>
        ''' The CSP subscriptions bought for a tenant record: every column of HB_tblO365HostingDetails, by
        ''' O365HostingDetailId.
        ''' </summary>
        Public Shared Function GetHostingDetails(ByVal O365HostingId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblO365HostingDetails WHERE O365HostingId = @O365HostingId ORDER BY O365HostingDetailId",
                General.Param("@O365HostingId", General.ToInt(O365HostingId)))
        End Function

        ''' <summary>
        ''' Records a CSP subscription bought for a tenant record with the given column values (names of
        ''' HB_tblO365HostingDetails columns); returns its O365HostingDetailId.
        ''' </summary>
        Public Shared Function InsertHostingDetail(ByVal Cmd As SqlCommand, ByVal O365HostingId As Integer, ByVal Values As Dictionary(Of String, Object)) As Integer
            Dim names As String = String.Join(", ", Values.Keys)
            Dim params As String = String.Join(", ", Values.Keys.Select(Function(k) "@" & k))
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblO365HostingDetails (O365HostingId, " & names & ", UpdatedDate) VALUES (@O365HostingId, " & params & ", GETDATE())",
                Values.Select(Function(v) General.Param("@" & v.Key, v.Value)).Concat({General.Param("@O365HostingId", O365HostingId)}).ToArray())
        End Function

        ''' <summary>
        ''' Saves the given column values of a bought CSP subscription. Throws "No record found" when there is
        ''' no such subscription.
        ''' </summary>
        Public Shared Sub UpdateHostingDetail(ByVal Cmd As SqlCommand, ByVal O365HostingDetailId As Integer, ByVal Values As Dictionary(Of String, Object))
            Dim sets As String = String.Join(", ", Values.Keys.Select(Function(k) k & " = @" & k))
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblO365HostingDetails SET " & sets & ", UpdatedDate = GETDATE() WHERE O365HostingDetailId = @O365HostingDetailId",
                Values.Select(Function(v) General.Param("@" & v.Key, v.Value)).Concat({General.Param("@O365HostingDetailId", O365HostingDetailId)}).ToArray())
            If changed = 0 Then Throw New DataException("No record found: Microsoft 365 subscription " & O365HostingDetailId & ".")
        End Sub

        ''' <summary>
        ''' The prices of a commercial SaaS product SKU (ProductId, SkuId) a reseller company may sell through
        ''' the CSP partner profile in the market (CountryId; 0: any): one row per allocated price, its
        ''' BillingDetails as JSON (RendaVik.O365.DataModels.Entities.CSP.Products.SkuPriceInfo). LocaleId (the
        ''' culture the offers are shown in) does not narrow the prices. With Cmd it is read on the caller's
        ''' connection and transaction.
        ''' </summary>
        Public Shared Function GetResellerCSPAllocatedProductDetails(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal PartnerProfileId As Object,
                                                                     ByVal CountryId As Object, ByVal LocaleId As Object, ByVal ProductId As Object,
                                                                     ByVal SkuId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT Id, ProductId, SkuId, BillingDetails FROM HB_tblCSPResellerProductPrices " &
                "WHERE CompanyId = @CompanyId AND PartnerProfileId = @PartnerProfileId AND (CountryId = 0 OR @CountryId = 0 OR CountryId = @CountryId) " &
                "AND ProductId = @ProductId AND SkuId = @SkuId ORDER BY Id",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PartnerProfileId", General.ToInt(PartnerProfileId)),
                General.Param("@CountryId", General.ToInt(CountryId)),
                General.Param("@ProductId", General.ToText(ProductId)),
                General.Param("@SkuId", General.ToText(SkuId)))
        End Function

    End Class

End Namespace
