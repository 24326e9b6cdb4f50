Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The two-factor sign-in settings of a company (HB_tbl2FASettings).
    ''' </summary>
    Public Class MFA

        ''' <summary>
        ''' The company's two-factor settings: CompanyId and SMSEnabled (codes may be sent by text
        ''' message). The table is empty when the company has none (then no text messages are sent).
        ''' </summary>
        Public Shared Function Get2FASettings(ByVal CompanyId As Object) As DataTable
            Return General.FillTable(Nothing, "2FASettings",
                "SELECT CompanyId, SMSEnabled FROM HB_tbl2FASettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

    End Class

End Namespace
