Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Billing

#Region "Invoiced cycles"

        ''' <summary>
        ''' The billing cycle a subscription (or, for HostingTypeId 15, a sold add-on) is invoiced in: that of its
        ''' latest recurring invoice line, else that of its sold package; "0" when it has neither.
        ''' </summary>
        Public Shared Function GetInvoiceBillingCycle(ByVal HostingId As Object, ByVal HostingTypeId As Object) As String
            Dim cycle As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 CycleId FROM HB_tblInvoiceDetails WHERE AccountId = @HostingId AND PackageTypeId = @HostingTypeId " &
                "AND IsRecurring = 1 AND IsProrated = 0 AND IsCancelled = 0 AND CycleId > 0 ORDER BY Id DESC",
                General.Param("@HostingId", General.ToInt(HostingId)), General.Param("@HostingTypeId", General.ToInt(HostingTypeId)))
            If cycle Is Nothing Then
                cycle = General.ExecuteScalar(Nothing,
                    "SELECT sp.CycleId FROM HB_tblSubscriptions s INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                    "WHERE s.Id = @HostingId AND s.PackageTypeId = @HostingTypeId",
                    General.Param("@HostingId", General.ToInt(HostingId)), General.Param("@HostingTypeId", General.ToInt(HostingTypeId)))
            End If
            Return If(cycle Is Nothing, "0", cycle.ToString())
        End Function

#End Region

    End Class

End Namespace
