Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of Microsoft 365 (CSP) services for a customer's tenant: the package and the offers with
    ''' their quantities. In a shopping cart the order is one item, kept as its XML (Cart), told apart
    ''' from the other items by its CartId.
    ''' </summary>
    <Serializable()>
    Public Class O365Hosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The item's id in the shopping cart ("Property_CartId" of the other order items).
        ''' </summary>
        Public Property CartId As String = String.Empty

        ''' <summary>
        ''' The offers ordered, each with its quantity; add-on offers name their parent offer.
        ''' </summary>
        Public Property O365SubscriptionsList As New List(Of O365Subscription)

    End Class

End Namespace
