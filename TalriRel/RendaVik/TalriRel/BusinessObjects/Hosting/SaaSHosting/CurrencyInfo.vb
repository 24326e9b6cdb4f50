Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An ISO 4217 currency a payment group can bill in (HB_tblCurrencies).
    ''' </summary>
    <Serializable()>
    Public Class CurrencyInfo

#Region "Properties"
        Public Property CurrencyId As Integer

        Public Property CurrencyName As String = String.Empty

        ''' <summary>
        ''' The sign shown with amounts, e.g. "€".
        ''' </summary>
        Public Property CurrencySymbol As String = String.Empty

        ''' <summary>
        ''' The three-letter code, e.g. "EUR".
        ''' </summary>
        Public Property ISOSymbol As String = String.Empty
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The active currencies, by ISO code.
        ''' </summary>
        Public Shared Function GetCurrencies() As List(Of CurrencyInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetCurrencies()
                Return DBCore.General.ReadList(reader, Function(row) New CurrencyInfo With {
                    .CurrencyId = CInt(row("CurrencyId")),
                    .CurrencyName = DBCore.General.ToText(row("CurrencyName")),
                    .CurrencySymbol = DBCore.General.ToText(row("CurrencySymbol")),
                    .ISOSymbol = DBCore.General.ToText(row("ISOSymbol"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
