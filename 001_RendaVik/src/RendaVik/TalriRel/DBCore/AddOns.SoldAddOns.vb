Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Add-ons sold on a subscription (HB_tblSoldAddOns): the sold row, its resources, the subscription it
    ''' is sold on and its notes (HB_tblAddOnNotes).
    ''' </summary>
    Partial Public Class AddOns

#Region "Sold add-ons"

        ''' <summary>
        ''' The sold add-on (every column of HB_tblSoldAddOns), with AddOnId (its add-on type, the item
        ''' its invoice lines bill), the add-on type's AddOnTypeName and the PackageTypeId of the
        ''' subscription it is sold on. No row when there is none.
        ''' </summary>
        Public Shared Function GetSoldAddOn(ByVal SoldAddonId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT sa.*, sa.AddOnTypeId AS AddOnId, t.AddOnTypeName, s.PackageTypeId AS SoldToPackageTypeId " &
                "FROM HB_tblSoldAddOns sa " &
                "INNER JOIN HB_tblAddOnTypes t ON t.AddOnTypeId = sa.AddOnTypeId " &
                "LEFT JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
        End Function

        ''' <summary>
        ''' True when the subscription the add-on is sold on is a reseller subscription (a reseller's own
        ''' account with its parent company: HB_tblSubscriptions.ResellerPackage). Read on the caller's
        ''' command when Cmd is given. An unknown sold add-on throws.
        ''' </summary>
        Public Shared Function GetAddonSubscriptionIsResellerSubscription(ByVal Cmd As SqlCommand, ByVal SoldAddonId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Cmd,
                "SELECT ISNULL(s.ResellerPackage, 0) FROM HB_tblSoldAddOns sa LEFT JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
            If value Is Nothing Then Throw New DataException("No record found: sold add-on " & General.ToText(SoldAddonId) & ".")
            Return CBool(value)
        End Function

        ''' <summary>
        ''' How much of a resource one unit of the company's sold add-on gives: the sold add-on's own
        ''' quantity (HB_tblSoldAddOnResources) or else its add-on type's (HB_tblAddOnTypeResources); 0
        ''' when neither names the resource or the add-on is not the company's. -1 is unlimited.
        ''' </summary>
        ''' <param name="ResourceId">The resource (HB_tblResources), e.g. "801" Skype for Business users per unit.</param>
        Public Shared Function GetSoldAddOnResourceInfo(ByVal SoldAddonId As Object, ByVal ResourceId As Object, ByVal CompanyId As Object) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT ISNULL(sr.Quantity, ISNULL(tr.Quantity, 0)) FROM HB_tblSoldAddOns sa " &
                "LEFT JOIN HB_tblSoldAddOnResources sr ON sr.SoldAddOnId = sa.SoldAddOnId AND sr.ResourceId = @ResourceId " &
                "LEFT JOIN HB_tblAddOnTypeResources tr ON tr.AddOnTypeId = sa.AddOnTypeId AND tr.ResourceId = @ResourceId " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId AND sa.CompanyId = @CompanyId",
                General.Param("@ResourceId", General.ToInt(ResourceId)),
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)),
                General.Param("@CompanyId", General.ToInt(CompanyId))))
        End Function

        ''' <summary>
        ''' Adds a note to a sold add-on's history (HB_tblAddOnNotes), on the caller's connection and
        ''' transaction.
        ''' </summary>
        Public Shared Sub InsertAddOnNotes(ByVal Cmd As SqlCommand, ByVal SoldAddonId As Object, ByVal Comments As String, ByVal EmployeeId As Object)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblAddOnNotes (SoldAddOnId, Comments, EmployeeId, CreatedDate) VALUES (@SoldAddOnId, @Comments, @EmployeeId, GETDATE())",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)),
                General.Param("@Comments", If(Comments, String.Empty)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId)))
        End Sub

#End Region

    End Class

End Namespace
