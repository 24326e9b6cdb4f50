Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Order forms of the web store (HB_tblOrderForms).
    ''' </summary>
    Public Class Order

        ''' <summary>
        ''' The order form: FormName, CompanyId and which store header and footer it shows
        ''' (ShowMCHeaderFooter, ShowINETHeaderFooter, ShowUnified365HeaderFooter).
        ''' </summary>
        Public Shared Function GetOrderForm(ByVal OrderFormId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblOrderForms", "OrderFormId", OrderFormId)
        End Function

    End Class

End Namespace
