Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The mailing lists (MailChimp) a company keeps of its customers: its switches in the company
    ''' settings.
    ''' </summary>
    Public Class MailChimp

        ''' <summary>
        ''' The company's mailing-list settings, one row: CompanyId, MailChimpEnabled and
        ''' MailChimpAllowedForReseller. Throws "No record found" when the company has no settings row.
        ''' </summary>
        Public Shared Function GetMailChimpSetting(ByVal CompanyId As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "settings of company " & CompanyId,
                "SELECT CompanyId, MailChimpEnabled, MailChimpAllowedForReseller FROM HB_tblCompanySettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

    End Class

End Namespace
