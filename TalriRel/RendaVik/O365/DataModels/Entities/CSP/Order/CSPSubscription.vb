Namespace RendaVik.O365.DataModels.Entities.CSP.Order

    ''' <summary>
    ''' A customer's subscription as Microsoft's partner services answer for it (an order line placed, a
    ''' quantity changed, a subscription suspended or resumed): its id, the offer, the licences and its state.
    ''' </summary>
    <Serializable()>
    Public Class CSPSubscription

        Public Property SubscriptionId As Guid

        ''' <summary>The offer bought (the catalogue's offer id, or "product:sku" for a commercial SaaS product).</summary>
        Public Property OfferId As String = String.Empty

        Public Property FriendlyName As String = String.Empty

        Public Property Quantity As Integer

        Public Property Status As SubscriptionStatus = SubscriptionStatus.Invalid

        ''' <summary>The subscription an add-on offer is bought with; Guid.Empty for one of its own.</summary>
        Public Property ParentSubscriptionId As Guid

    End Class

End Namespace
