Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A payment group: a currency a company bills in (HB_tblPaymentGroups). Catalogue prices are kept
    ''' per payment group. Returned by the web methods, so it has public read/write properties and a
    ''' parameterless constructor.
    ''' </summary>
    <Serializable()>
    Public Class PaymentGroup

#Region "Properties"
        Public Property PaymentGroupId As Integer

        Public Property PaymentGroupName As String = String.Empty

        ''' <summary>
        ''' The sign shown with amounts, e.g. "$".
        ''' </summary>
        Public Property CurrencySymbol As String = String.Empty

        ''' <summary>
        ''' The ISO 4217 code, e.g. "USD".
        ''' </summary>
        Public Property CurrencyCode As String = String.Empty

        ''' <summary>
        ''' The company's default payment group.
        ''' </summary>
        Public Property IsDefault As Boolean
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The company's payment groups, the default first. Empty when it has none.
        ''' </summary>
        Public Shared Function GetList(ByVal CompanyId As Integer) As PaymentGroup()
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT PGID, PGName, CurrencySymbol, CurrencyCode, IsDefault FROM HB_tblPaymentGroups WHERE CompanyId = @CompanyId ORDER BY IsDefault DESC, PGName",
                DBCore.General.Param("@CompanyId", CompanyId))
                Return ReadAll(reader).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' The payment groups of a reader with the columns PGID, PGName, CurrencySymbol, CurrencyCode and
        ''' IsDefault (as DBCore's priced-payment-group readers return them), in its order.
        ''' </summary>
        Friend Shared Function ReadAll(ByVal Reader As SqlDataReader) As List(Of PaymentGroup)
            Return DBCore.General.ReadList(Reader, Function(row) New PaymentGroup With {
                .PaymentGroupId = CInt(row("PGID")),
                .PaymentGroupName = DBCore.General.ToText(row("PGName")),
                .CurrencySymbol = DBCore.General.ToText(row("CurrencySymbol")),
                .CurrencyCode = DBCore.General.ToText(row("CurrencyCode")),
                .IsDefault = CBool(row("IsDefault"))})
        End Function
#End Region

    End Class

End Namespace
