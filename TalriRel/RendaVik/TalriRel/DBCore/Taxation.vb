Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The taxes a company charges a customer: up to two taxes (e.g. VAT, or a state and a federal
    ''' tax) from the company's tax rates (HB_tblTaxRates), the rate for the customer's country first,
    ''' else the company's rate for all countries (CountryId 0). A tax-exempt customer pays none.
    ''' </summary>
    Public Class Taxation

        ''' <summary>The name of the first tax (e.g. "VAT"); empty when none applies.</summary>
        Public Property [Type] As String = String.Empty
        ''' <summary>The first tax in percent.</summary>
        Public Property Rate As Double
        ''' <summary>The name of the second tax; empty when none applies.</summary>
        Public Property T2Type As String = String.Empty
        ''' <summary>The second tax in percent.</summary>
        Public Property T2Rate As Double
        ''' <summary>The customer pays no tax.</summary>
        Public Property IsTaxExempt As Boolean

        ''' <summary>
        ''' Loads the taxes: those of tax rate TaxId when it is above 0, otherwise the company's rate
        ''' that fits the customer.
        ''' </summary>
        Public Sub New(ByVal TaxId As Object, ByVal CustomerId As Object, ByVal CompanyId As Object)
            Dim company As Integer = General.ToInt(CompanyId)
            Dim countryId As Integer = 0
            Using customer As SqlDataReader = General.ReadRowById(Nothing, "HB_tblCustomers", "CustomerId", CustomerId)
                If customer.Read() Then
                    countryId = General.ToInt(customer("CountryId"))
                    IsTaxExempt = Not IsDBNull(customer("IsTaxExempt")) AndAlso CBool(customer("IsTaxExempt"))
                End If
            End Using

            Dim rates As DataTable
            Dim id As Integer = General.ToInt(TaxId)
            If id > 0 Then
                rates = General.FillTable(Nothing, "TaxRates",
                    "SELECT * FROM HB_tblTaxRates WHERE TaxId = @TaxId",
                    General.Param("@TaxId", id))
            Else
                rates = General.FillTable(Nothing, "TaxRates",
                    "SELECT TOP 1 * FROM HB_tblTaxRates WHERE CompanyId = @CompanyId AND IsActive = 1 AND (CountryId = @CountryId OR CountryId = 0) " &
                    "ORDER BY CountryId DESC, TaxId",
                    General.Param("@CompanyId", company),
                    General.Param("@CountryId", countryId))
            End If
            If rates.Rows.Count = 0 Then Return

            Dim row As DataRow = rates.Rows(0)
            [Type] = General.ToText(row("TaxType"))
            T2Type = General.ToText(row("Tax2Type"))
            If Not IsTaxExempt Then
                Rate = Billing.ToDouble(row("TaxRate"))
                T2Rate = Billing.ToDouble(row("Tax2Rate"))
            End If
        End Sub

        ''' <summary>
        ''' The tax on an amount: each tax rounded to cents, then added.
        ''' </summary>
        Public Function CalculateTax(ByVal Amount As Double) As Double
            Dim first As Double = Math.Round(Amount * Rate / 100, 2, MidpointRounding.AwayFromZero)
            Dim second As Double = Math.Round(Amount * T2Rate / 100, 2, MidpointRounding.AwayFromZero)
            Return Math.Round(first + second, 2)
        End Function

    End Class

End Namespace
