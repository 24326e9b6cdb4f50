Imports System.IO
Imports System.Xml.Serialization
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting
Imports Xunit

''' <summary>
''' The shopping cart as the store pages use it: order items serialised to XML, written into the
''' cart's order document (kept as load-balancer temp data), read back, changed and removed.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class CartTests
    Implements IClassFixture(Of PanelFixture)

    Public Sub New(db As PanelFixture)
    End Sub

    Private Shared Function Serialize(Of T)(item As T) As String
        Using writer As New StringWriter()
            Call New XmlSerializer(GetType(T)).Serialize(writer, item)
            Return writer.ToString()
        End Using
    End Function

    ''' <summary>Adds an item as the pages do: into the empty last slot of what ReadFile gave, with a new empty slot after it.</summary>
    Private Shared Sub Add(cart As Cart, item As String)
        Dim items = If(cart.ItemsCount() = 0, New String(0) {}, cart.ReadFile())
        items(items.Length - 1) = item
        ReDim Preserve items(items.Length)
        cart.WriteFile(items)
    End Sub

    <Fact>
    Public Sub TwoItemsQuantityChangedOneRemoved()
        Dim key = Guid.NewGuid().ToString("N")
        Dim cart As New Cart("C:\carts\" & key & ".xml", "3", "1")
        Dim mail As New ExchangeHostingOrder("buyer.example", 11, "0", 4) With {.OrderQuantity = 2}
        Dim portal As New SharepointHostingOrder("buyer.example", 12, "0", 4, "buyer", "en-us", "team")
        Add(cart, Serialize(mail))
        Add(cart, Serialize(portal))
        Assert.Equal(2, cart.ItemsCount())
        ' another order form's order in the same cart stays apart
        Assert.Equal(0, New Cart(key, "4", "1").ItemsCount())

        cart.UpdateItemQuantity(portal.ID, "7")
        cart.RemoveItem(mail.ID)

        Dim items = cart.ReadFile()
        Assert.Equal(1, cart.ItemsCount())
        Dim left = CType(New XmlSerializer(GetType(SharepointHostingOrder)).Deserialize(New StringReader(items(0))), SharepointHostingOrder)
        Assert.Equal(portal.ID, left.ID)
        Assert.Equal(7, left.OrderQuantity)
    End Sub

    <Fact>
    Public Sub EveryRepeatedDomainIsStripped()
        Dim cart As New Cart("C:\carts\" & Guid.NewGuid().ToString("N") & ".xml", "3", "1")
        For Each name In {"a.example", "a.example", "b.example", "b.example"}
            Add(cart, Serialize(New DomainOrder(name, 1, "0", 4, False, "", "", "", "", "", "", "")))
        Next
        cart.StripDuplicateOrders()
        Assert.Equal(2, cart.ItemsCount())
    End Sub

    <Fact>
    Public Sub AnOfficeAddOnIsRemovedFromItsOwnOfferOnly()
        Dim cart As New Cart("C:\carts\" & Guid.NewGuid().ToString("N") & ".xml", "3", "1")
        Dim offers = {"E3|0", "AC|E3", "E5|0", "AC|E5"}.Select(Function(o) New O365Subscription With {.OfferId = o.Split("|"c)(0), .ParentOfferId = o.Split("|"c)(1)})
        Add(cart, Serialize(New O365Hosting With {.CartId = "o1", .O365SubscriptionsList = offers.ToList()}))
        cart.RemoveO365OfferItem("o1|E5|AC")
        Dim left = CType(New XmlSerializer(GetType(O365Hosting)).Deserialize(New StringReader(cart.ReadFile()(0))), O365Hosting)
        Assert.Equal({"E3|0", "AC|E3", "E5|0"}, left.O365SubscriptionsList.Select(Function(s) s.OfferId & "|" & s.ParentOfferId))
    End Sub

    <Fact>
    Public Sub TheSameCertificateForTheSameDomainIsAddedOnce()
        Dim cart As New Cart("C:\carts\" & Guid.NewGuid().ToString("N") & ".xml", "3", "1")
        ' Nothing stored yet: no certificate in the cart, and no items.
        cart.SectigoOrderExists("7", "shop.example")
        Assert.Null(Assert.Single(cart.ReadFile()))
        Add(cart, Serialize(New SSLOrder(21, "0", 4, 7, 1, 1, "PositiveSSL", 49) With {.DomainName = "shop.example"}))
        cart.SectigoOrderExists("7", "other.example")
        cart.SectigoOrderExists("8", "shop.example")
        Assert.Equal("Selected product for the specified domain is already added to the cart",
                     Assert.Throws(Of Exception)(Sub() cart.SectigoOrderExists("7", "shop.example")).Message)
    End Sub

End Class
