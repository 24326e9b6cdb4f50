Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' One Microsoft 365 (CSP) offer ordered for a tenant: the offer, its quantity of licences and, for an
    ''' add-on offer, the offer it belongs to. The shopping cart keeps these inside an O365Hosting order
    ''' (Cart.RemoveO365OfferItem, UpdateOfferAddonQuantity), so they serialise to XML as they are.
    ''' </summary>
    <Serializable()>
    Public Class O365Subscription

        ''' <summary>
        ''' Microsoft's id of the offer (HB_tblO365PackageOffers.OfferId).
        ''' </summary>
        Public Property OfferId As String = String.Empty

        ''' <summary>
        ''' The offer's name as the catalogue shows it.
        ''' </summary>
        Public Property OfferName As String = String.Empty

        ''' <summary>
        ''' The offer this add-on offer is bought with; "0" for an offer of its own.
        ''' </summary>
        Public Property ParentOfferId As String = "0"

        ''' <summary>
        ''' The licences ordered.
        ''' </summary>
        Public Property Quantity As Integer = 1

    End Class

End Namespace
