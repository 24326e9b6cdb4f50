Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The help desk's settings per company (HB_tblTicketGeneralSettings).
    ''' </summary>
    Public Class HelpDesk

        ''' <summary>
        ''' The company's general help-desk settings, one row: CompanyId and HideClient (the help desk is
        ''' not offered to the company's customers). A company that saved none reads HideClient False.
        ''' Throws "No record found" for an unknown company.
        ''' </summary>
        Public Shared Function SP_EM_TicGet_HB_tblTicketGeneralSettings(ByVal CompanyId As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "company " & CompanyId,
                "SELECT c.CompanyId, ISNULL(t.HideClient, 0) AS HideClient FROM HB_tblCompanies c " &
                "LEFT JOIN HB_tblTicketGeneralSettings t ON t.CompanyId = c.CompanyId WHERE c.CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

    End Class

End Namespace
