Imports SystemSettings = RendaVik.TalriRel.DBCore.SystemSettings

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A payment group of a company: a currency its prices are kept and billed in.
    ''' </summary>
    <Serializable()>
    Public Class PaymentGroup

        Public Property PaymentGroupId As Integer
        Public Property PaymentGroupName As String = String.Empty
        Public Property CurrencySymbol As String = String.Empty

        ''' <summary>
        ''' The ISO 4217 code, e.g. "USD".
        ''' </summary>
        Public Property CurrencyCode As String = String.Empty

        ''' <summary>
        ''' The company's default currency, in which customers are billed unless they chose another.
        ''' </summary>
        Public Property IsDefault As Boolean

        ''' <summary>
        ''' The company's payment groups, the default first; none when it has none.
        ''' </summary>
        Public Shared Function GetList(ByVal CompanyId As Integer) As PaymentGroup()
            Dim groups As DataSet
            Try
                groups = SystemSettings.GetPaymentGroupsOfCompany(CompanyId, Nothing, "PaymentGroups")
            Catch ex As DataException When ex.Message.StartsWith("No record found")
                Return New PaymentGroup() {}
            End Try
            Return groups.Tables("PaymentGroups").Rows.Cast(Of DataRow)().Select(
                Function(row) New PaymentGroup With {
                    .PaymentGroupId = CInt(row("PGID")), .PaymentGroupName = row("PGName").ToString(), .CurrencySymbol = row("CurrencySymbol").ToString(),
                    .CurrencyCode = row("CurrencyCode").ToString(), .IsDefault = CBool(row("IsDefault"))}).ToArray()
        End Function

    End Class

End Namespace
