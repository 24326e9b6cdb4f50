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
            Dim locales As New List(Of LocaleInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetLocales()
                While reader.Read()
                    locales.Add(New LocaleInfo With {
                        .LocaleId = CInt(reader("LocaleId")),
                        .Culture = DBCore.General.ToText(reader("Culture")),
                        .Name = DBCore.General.ToText(reader("Name")),
                        .DecimalSeparator = DBCore.General.ToText(reader("Separater")),
                        .GroupSeparator = DBCore.General.ToText(reader("GroupSeparater")),
                        .FormatString = DBCore.General.ToText(reader("FormatString"))})
                End While
            End Using
            Return locales
        End Function
#End Region

    End Class

End Namespace
