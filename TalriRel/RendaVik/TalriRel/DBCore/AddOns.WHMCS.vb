Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The add-on types the billing system (WHMCS) sells by its own add-on ids (HB_tblAddOnTypes.WHMCS_AddOnId) and
    ''' what an add-on order of one needs: the add-on and its prices.
    ''' </summary>
    Partial Public Class AddOns

#Region "WHMCS add-ons"

        ''' <summary>
        ''' The company's active add-on type (AddOnTypeId, AddOnTypeName, PackageTypeId…) that WHMCS sells as the
        ''' given add-on. Throws an exception whose message contains "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetAddOnTypeByWHMCS_AddOnId(ByVal WHMCSAddOnId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("company " & General.ToText(CompanyId) & " sells no add-on as WHMCS add-on " & General.ToText(WHMCSAddOnId),
                "SELECT TOP 1 * FROM HB_tblAddOnTypes WHERE WHMCS_AddOnId = @WHMCSAddOnId AND WHMCS_AddOnId > 0 AND CompanyId = @CompanyId " &
                "AND IsActive = 1 ORDER BY AddOnTypeId",
                General.Param("@WHMCSAddOnId", General.ToInt(WHMCSAddOnId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The add-on an order of the add-on type sells (add-ons are sold per type, so the type's own id while it is
        ''' on sale). Throws an exception whose message contains "No records found" when the type is not on sale.
        ''' </summary>
        Public Shared Function GetDefaultAddOnId(ByVal AddOnTypeId As Object) As String
            Dim id As Object = General.ExecuteScalar(Nothing,
                "SELECT AddOnTypeId FROM HB_tblAddOnTypes WHERE AddOnTypeId = @AddOnTypeId AND IsActive = 1",
                General.Param("@AddOnTypeId", General.ToInt(AddOnTypeId)))
            If id Is Nothing Then Throw New DataException("No records found: add-on type " & General.ToText(AddOnTypeId) & " is not on sale.")
            Return CStr(id)
        End Function

        ''' <summary>
        ''' The add-on type's active prices an order can pick, those of the company's default payment group first
        ''' (the order GetAddonPaymentGroups gives the groups in): CycleId (the price's id, which an add-on order holds
        ''' as its CycleId), BillingCycleId (the cycle it is charged per), PGID, SetupPrice and Price. Throws an
        ''' exception whose message contains "No records found" when it has none.
        ''' </summary>
        Public Shared Function GetAddonCycles(ByVal AddOnTypeId As Object) As SqlDataReader
            Return General.ExecuteFoundReader("add-on type " & General.ToText(AddOnTypeId) & " has no price",
                "SELECT ap.AddOnPriceId AS CycleId, ap.CycleId AS BillingCycleId, ap.PGID, ap.SetupPrice, ap.Price " &
                "FROM HB_tblAddOnPrices ap LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = ap.PGID " &
                "WHERE ap.AddOnTypeId = @AddOnTypeId AND ap.IsActive = 1 ORDER BY ISNULL(pg.IsDefault, 0) DESC, ap.PGID, ap.CycleId",
                General.Param("@AddOnTypeId", General.ToInt(AddOnTypeId)))
        End Function

#End Region

    End Class

End Namespace
