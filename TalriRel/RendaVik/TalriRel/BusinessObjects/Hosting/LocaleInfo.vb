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
                Return DBCore.General.ReadList(reader, AddressOf FromRow)
            End Using
        End Function

        ''' <summary>
        ''' The locale with that id, active or not; Nothing when there is none.
        ''' </summary>
        Public Shared Function GetLocale(ByVal LocaleId As Integer) As LocaleInfo
            Using reader As SqlDataReader = DBCore.SystemSettings.GetLocale(LocaleId)
                Return DBCore.General.ReadList(reader, AddressOf FromRow).FirstOrDefault()
            End Using
        End Function

        Private Shared Function FromRow(ByVal Row As SqlDataReader) As LocaleInfo
            Return New LocaleInfo With {
                .LocaleId = CInt(Row("LocaleId")),
                .Culture = DBCore.General.ToText(Row("Culture")),
                .Name = DBCore.General.ToText(Row("Name")),
                .DecimalSeparator = DBCore.General.ToText(Row("Separater")),
                .GroupSeparator = DBCore.General.ToText(Row("GroupSeparater")),
                .FormatString = DBCore.General.ToText(Row("FormatString"))}
        End Function
#End Region

    End Class

End Namespace
