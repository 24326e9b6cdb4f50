Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The billing system's (WHMCS) services and the panel accounts they stand for (HB_tblWHMCSToMPHostings).
    ''' </summary>
    Partial Public Class Subscriptions

#Region "WHMCS services"

        ''' <summary>
        ''' The columns every look-up gives: the mapping row (Id, CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId,
        ''' CreatedDate), MPCustomerId (the panel customer owning the subscription or, for type 15, the sold add-on) and
        ''' WHMCS_UserId (that customer's WHMCS client id, 0 for none).
        ''' </summary>
        Private Const MappingSelect As String =
            "SELECT w.*, ISNULL(COALESCE(sa.CustomerId, s.CustomerId), 0) AS MPCustomerId, ISNULL(c.WHMCS_UserId, 0) AS WHMCS_UserId " &
            "FROM HB_tblWHMCSToMPHostings w " &
            "LEFT JOIN HB_tblSubscriptions s ON w.MPHostingTypeId <> 15 AND s.Id = w.MPHostingId " &
            "LEFT JOIN HB_tblSoldAddOns sa ON w.MPHostingTypeId = 15 AND sa.SoldAddOnId = w.MPHostingId " &
            "LEFT JOIN HB_tblCustomers c ON c.CustomerId = COALESCE(sa.CustomerId, s.CustomerId) "

        ''' <summary>
        ''' Runs a mapping look-up; with no row the reader is closed and an exception whose message contains
        ''' "No records found" is thrown (callers test for that text).
        ''' </summary>
        Private Shared Function ReadMappings(ByVal Where As String, ByVal OrderBy As String, ByVal What As String, ByVal ParamArray Parameters() As SqlParameter) As SqlDataReader
            Return General.ExecuteFoundReader(What, MappingSelect & "WHERE " & Where & " ORDER BY " & OrderBy, Parameters)
        End Function

        ''' <summary>
        ''' The panel accounts (MPHostingId, MPHostingTypeId; type 15 a sold add-on) of a WHMCS service of the
        ''' company, the subscription first, with MPCustomerId and WHMCS_UserId. Throws an exception whose message
        ''' contains "No records found" when the service stands for none.
        ''' </summary>
        Public Shared Function GetWHMCSToMPHostingByWHMCSHostingId(ByVal WHMCSHostingId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return ReadMappings("w.WHMCSHostingId = @WHMCSHostingId AND w.CompanyId = @CompanyId",
                "CASE WHEN w.MPHostingTypeId = 15 THEN 1 ELSE 0 END, w.Id",
                "WHMCS service " & General.ToText(WHMCSHostingId) & " of company " & General.ToText(CompanyId) & " stands for no panel account",
                General.Param("@WHMCSHostingId", General.ToInt(WHMCSHostingId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The panel account of one hosting type (15: a sold add-on) a WHMCS service (or add-on) of the company
        ''' stands for, with MPCustomerId and WHMCS_UserId. Throws an exception whose message contains
        ''' "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetWHMCSToMPHostingByWHMCSHostingAndHostingTypeId(ByVal WHMCSHostingId As Object, ByVal HostingTypeId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return ReadMappings("w.WHMCSHostingId = @WHMCSHostingId AND w.MPHostingTypeId = @HostingTypeId AND w.CompanyId = @CompanyId", "w.Id",
                "WHMCS service " & General.ToText(WHMCSHostingId) & " of company " & General.ToText(CompanyId) & " stands for no panel account of type " & General.ToText(HostingTypeId),
                General.Param("@WHMCSHostingId", General.ToInt(WHMCSHostingId)),
                General.Param("@HostingTypeId", General.ToInt(HostingTypeId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The WHMCS service (or add-on) a panel account of one hosting type of the company came from, with
        ''' MPCustomerId and WHMCS_UserId. Throws an exception whose message contains "No records found" when the
        ''' account came from none.
        ''' </summary>
        Public Shared Function GetWHMCSToMPHostingByMPHostingAndHostingTypeId(ByVal MPHostingId As Object, ByVal HostingTypeId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return ReadMappings("w.MPHostingId = @MPHostingId AND w.MPHostingTypeId = @HostingTypeId AND w.CompanyId = @CompanyId", "w.Id",
                "panel account " & General.ToText(MPHostingId) & " of type " & General.ToText(HostingTypeId) & " of company " & General.ToText(CompanyId) & " came from no WHMCS service",
                General.Param("@MPHostingId", General.ToInt(MPHostingId)),
                General.Param("@HostingTypeId", General.ToInt(HostingTypeId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' Records that a WHMCS service (or add-on) of the company stands for a panel account (a subscription or,
        ''' for type 15, a sold add-on), on the caller's command.
        ''' </summary>
        Public Shared Sub InsertWHMCSToMPHosting(ByVal Cmd As SqlCommand, ByVal CompanyId As Integer, ByVal WHMCSHostingId As Integer, ByVal MPHostingId As Integer, ByVal HostingTypeId As Integer)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblWHMCSToMPHostings (CompanyId, WHMCSHostingId, MPHostingId, MPHostingTypeId, CreatedDate) " &
                "VALUES (@CompanyId, @WHMCSHostingId, @MPHostingId, @HostingTypeId, GETDATE())",
                General.Param("@CompanyId", CompanyId),
                General.Param("@WHMCSHostingId", WHMCSHostingId),
                General.Param("@MPHostingId", MPHostingId),
                General.Param("@HostingTypeId", HostingTypeId))
        End Sub

        ''' <summary>
        ''' Forgets that a WHMCS service of the company stands for a panel account (after the account was
        ''' terminated).
        ''' </summary>
        Public Shared Sub DeleteWHMCSMPHosting(ByVal WHMCSHostingId As Integer, ByVal MPHostingId As Integer, ByVal HostingTypeId As Integer, ByVal CompanyId As Object)
            General.ExecuteNonQuery(Nothing,
                "DELETE FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = @WHMCSHostingId AND MPHostingId = @MPHostingId " &
                "AND MPHostingTypeId = @HostingTypeId AND CompanyId = @CompanyId",
                General.Param("@WHMCSHostingId", WHMCSHostingId),
                General.Param("@MPHostingId", MPHostingId),
                General.Param("@HostingTypeId", HostingTypeId),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Sub

#End Region

    End Class

End Namespace
