Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The Skype for Business users of a sold add-on, as the add-on quantity changes check them.
    ''' </summary>
    Partial Public Class OCS

        ''' <summary>
        ''' The users assigned to a sold add-on (LyncUserId, SIPAddress, DisplayName), one row each.
        ''' </summary>
        Public Shared Function GetLyncUsersBySoldAddonId(ByVal SoldAddonId As Object) As DataTable
            Return General.FillTable(Nothing, "LyncUsers",
                "SELECT u.LyncUserId, u.SIPAddress, u.DisplayName FROM HB_tblLyncUsers u " &
                "INNER JOIN HB_tblLyncUserAddOns a ON a.LyncUserId = u.LyncUserId WHERE a.SoldAddOnId = @SoldAddOnId ORDER BY u.SIPAddress",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
        End Function

    End Class

End Namespace
