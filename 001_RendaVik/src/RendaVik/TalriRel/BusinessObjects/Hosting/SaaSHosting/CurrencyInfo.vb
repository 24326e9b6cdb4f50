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
            Dim currencies As New List(Of CurrencyInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetCurrencies()
                While reader.Read()
                    currencies.Add(New CurrencyInfo With {
                        .CurrencyId = CInt(reader("CurrencyId")),
                        .CurrencyName = DBCore.General.ToText(reader("CurrencyName")),
                        .CurrencySymbol = DBCore.General.ToText(reader("CurrencySymbol")),
                        .ISOSymbol = DBCore.General.ToText(reader("ISOSymbol"))})
                End While
            End Using
            Return currencies
        End Function
#End Region

    End Class

End Namespace
