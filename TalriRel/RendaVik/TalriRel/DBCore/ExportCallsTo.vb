Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The Excel format a company exports its lists in (HB_tblCompanies.ExportFileAs, read with
    ''' SystemSettings.GetCompanyExportFileAs). 0 keeps each export in the form its page writes.
    ''' </summary>
    Public Enum ExportCallsTo
        Excel2003 = 1
        Excel07 = 2
    End Enum

End Namespace
