Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The billing system's (WHMCS) services and the panel accounts they stand for (HB_tblWHMCSToMPHostings).
    ''' </summary>
    Partial Public Class Subscriptions

#Region "WHMCS services"

        ''' <summary>
        ''' The panel accounts (MPHostingId, MPHostingTypeId; type 15 a sold add-on) of a WHMCS service of the
        ''' company, the subscription first. Throws an exception whose message contains "No records found" when
        ''' the service stands for none.
        ''' </summary>
        Public Shared Function GetWHMCSToMPHostingByWHMCSHostingId(ByVal WHMCSHostingId As Object, ByVal CompanyId As Object) As SqlDataReader
            Dim reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblWHMCSToMPHostings WHERE WHMCSHostingId = @WHMCSHostingId AND CompanyId = @CompanyId " &
                "ORDER BY CASE WHEN MPHostingTypeId = 15 THEN 1 ELSE 0 END, Id",
                General.Param("@WHMCSHostingId", General.ToInt(WHMCSHostingId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If Not reader.HasRows Then
                reader.Close()
                Throw New DataException("No records found: WHMCS service " & General.ToText(WHMCSHostingId) & " of company " & General.ToText(CompanyId) & " stands for no panel account.")
            End If
            Return reader
        End Function

#End Region

    End Class

End Namespace
