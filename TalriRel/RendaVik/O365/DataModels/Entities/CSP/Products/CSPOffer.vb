Namespace RendaVik.O365.DataModels.Entities.CSP.Products

    ''' <summary>
    ''' An offer of Microsoft's CSP catalogue as the panel reads it (BusinessObjects.O365.CSP.CSPOperations.GETCSPOffer):
    ''' OfferId is the id the panel's plans store (HB_tblO365PackageOffers.OfferId); MSOfferId is the
    ''' catalogue's product and SKU ("product:sku"), the id web stores name offers by.
    ''' </summary>
    <Serializable()>
    Public Class CSPOffer

        Public Property OfferId As String = String.Empty

        Public Property MSOfferId As String = String.Empty

        Public Property OfferName As String = String.Empty

    End Class

End Namespace
