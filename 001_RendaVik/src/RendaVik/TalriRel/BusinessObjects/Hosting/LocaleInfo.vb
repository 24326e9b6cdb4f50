Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A locale: a culture and how it writes numbers (HB_tblLocales).
    ''' </summary>
    <Serializable()>
    Public Class LocaleInfo

#Region "Properties"
        Public Property LocaleId As Integer

        ''' <summary>
        ''' The culture name, e.g. "en-us".
        ''' </summary>
        Public Property Culture As String = String.Empty

        Public Property Name As String = String.Empty

        Public Property DecimalSeparator As String = String.Empty

        Public Property GroupSeparator As String = String.Empty

        ''' <summary>
        ''' How an amount looks, e.g. "0,000.00".
        ''' </summary>
        Public Property FormatString As String = String.Empty
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The active locales, by name.
        ''' </summary>
        Public Shared Function GetLocales() As List(Of LocaleInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetLocales()
                Return DBCore.General.ReadList(reader, Function(row) New LocaleInfo With {
                    .LocaleId = CInt(row("LocaleId")),
                    .Culture = DBCore.General.ToText(row("Culture")),
                    .Name = DBCore.General.ToText(row("Name")),
                    .DecimalSeparator = DBCore.General.ToText(row("Separater")),
                    .GroupSeparator = DBCore.General.ToText(row("GroupSeparater")),
                    .FormatString = DBCore.General.ToText(row("FormatString"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
