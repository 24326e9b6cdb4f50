Imports Newtonsoft.Json

Namespace RendaVik.O365.DataModels.Entities.CSP.Products

    ''' <summary>
    ''' One price of a product SKU of the CSP catalogue (a commercial SaaS product): its commitment term
    ''' (ISO 8601 duration, P1M one month, P1Y one year), how it is billed within the term and what it
    ''' sells for. A plan keeps the list of its product's prices as JSON (PackagePriceDetails); a reseller's
    ''' allocation marks the prices it may sell (IsSelectedInPackage). Two prices are the same price when term
    ''' and billing cycle match.
    ''' </summary>
    <Serializable()>
    Public Class SkuPriceInfo

        Private _commitmentTerm As String = String.Empty

        ''' <summary>
        ''' The commitment term, kept in lower case as WHMCS option keys name it ("p1m", "p1y"; the key's
        ''' segment is compared with it as it is).
        ''' </summary>
        Public Property CommitmentTerm As String
            Get
                Return _commitmentTerm
            End Get
            Set(value As String)
                _commitmentTerm = If(value, String.Empty).Trim().ToLowerInvariant()
            End Set
        End Property

        ''' <summary>The commitment term (the same value as CommitmentTerm).</summary>
        <JsonIgnore(), System.Xml.Serialization.XmlIgnore()>
        Public Property Term As String
            Get
                Return CommitmentTerm
            End Get
            Set(value As String)
                CommitmentTerm = value
            End Set
        End Property

        Public Property BillingCycleType As BillingCycleType?

        ''' <summary>The price one licence sells for per billing cycle.</summary>
        Public Property SalePrice As Double

        ''' <summary>The price is one the plan (or the reseller's allocation) sells.</summary>
        Public Property IsSelectedInPackage As Boolean

        ''' <summary>
        ''' The panel's billing cycle (HB_tblBillingCycles.CycleId) this price is billed in: 4 monthly, 8
        ''' yearly, 18 one-time.
        ''' </summary>
        Public Function GetPanelBillingCycleId() As String
            Select Case BillingCycleType.GetValueOrDefault()
                Case Products.BillingCycleType.Monthly : Return "4"
                Case Products.BillingCycleType.Annual : Return "8"
                Case Products.BillingCycleType.OneTime : Return "18"
                Case Else
                    Throw New InvalidOperationException("The price of term " & CommitmentTerm & " has no billing cycle.")
            End Select
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As SkuPriceInfo = TryCast(obj, SkuPriceInfo)
            Return other IsNot Nothing AndAlso String.Equals(other.CommitmentTerm, CommitmentTerm, StringComparison.OrdinalIgnoreCase) AndAlso
                Nullable.Equals(other.BillingCycleType, BillingCycleType)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(CommitmentTerm, String.Empty).ToUpperInvariant().GetHashCode() Xor BillingCycleType.GetValueOrDefault().GetHashCode()
        End Function

    End Class

End Namespace
