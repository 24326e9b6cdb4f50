Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The taxes a company charges one of its customers (DBCore.Taxation): up to two taxes, the rate for
    ''' the customer's country else the company's rate for all countries; none for a tax-exempt customer.
    ''' </summary>
    <Serializable()>
    Public Class TaxationSettings

#Region "Properties"
        Public Property CustomerId As Integer

        Public Property IsTaxExempt As Boolean

        ''' <summary>
        ''' The name of the first tax (e.g. "VAT") and its rate in percent; empty and 0 when none applies.
        ''' </summary>
        Public Property TaxType As String = String.Empty

        Public Property TaxRate As Double

        ''' <summary>
        ''' The name of the second tax and its rate in percent.
        ''' </summary>
        Public Property Tax2Type As String = String.Empty

        Public Property Tax2Rate As Double
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The taxes the company charges the customer.
        ''' </summary>
        Public Shared Function GetTaxationSettings(ByVal CustomerId As Integer, ByVal CompanyId As Integer) As TaxationSettings
            Dim taxes As New DBCore.Taxation(0, CustomerId, CompanyId)
            Return New TaxationSettings With {
                .CustomerId = CustomerId,
                .IsTaxExempt = taxes.IsTaxExempt,
                .TaxType = taxes.Type,
                .TaxRate = taxes.Rate,
                .Tax2Type = taxes.T2Type,
                .Tax2Rate = taxes.T2Rate}
        End Function
#End Region

    End Class

End Namespace
