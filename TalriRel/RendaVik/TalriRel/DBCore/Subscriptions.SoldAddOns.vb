Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Changes to what a subscription holds: the quantity of a sold add-on and the flag that has the
    ''' provisioning service check the subscription's quotas again.
    ''' </summary>
    Partial Public Class Subscriptions

#Region "Quantities and quotas"

        ''' <summary>
        ''' Sets or clears the subscription's VerifyQuota flag (HB_tblSubscriptions), which has the
        ''' provisioning service compare what the subscription uses with what it now holds. The
        ''' subscription must be of the package type; otherwise nothing changes.
        ''' </summary>
        Public Shared Sub UpdateVerifyQuotaBit(ByVal Cmd As SqlCommand, ByVal PackageTypeId As Object, ByVal AccountId As Object, ByVal VerifyQuota As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSubscriptions SET VerifyQuota = @VerifyQuota, UpdatedDate = GETDATE() WHERE Id = @Id AND PackageTypeId = @PackageTypeId",
                General.Param("@VerifyQuota", VerifyQuota),
                General.Param("@Id", General.ToInt(AccountId)),
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
        End Sub

        ''' <summary>
        ''' Sets the quantity of a sold add-on (HB_tblSoldAddOns.Quantity; 0 while it is being cancelled, as a
        ''' WHMCS option set to 0 does). A negative quantity or an unknown sold add-on throws.
        ''' </summary>
        Public Shared Sub UpdateSoldAddonQuantity(ByVal Cmd As SqlCommand, ByVal SoldAddonId As Object, ByVal Quantity As Integer)
            If Quantity < 0 Then Throw New ArgumentOutOfRangeException(NameOf(Quantity), Quantity, "A sold add-on's quantity is not negative.")
            Dim changed As Integer = General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblSoldAddOns SET Quantity = @Quantity WHERE SoldAddOnId = @SoldAddOnId",
                General.Param("@Quantity", Quantity),
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
            If changed = 0 Then Throw New DataException("No record found: sold add-on " & General.ToText(SoldAddonId) & ".")
        End Sub

#End Region

    End Class

End Namespace
