' CSP catalogue stand-in: this program stands in for Microsoft's CSP (partner) offer catalogue, which the panel
' reads offers from (BusinessObjects.O365.CSP.CSPOperations.GETCSPOffer, appSetting CSPCatalogueURL) and which
' can't be had here. It answers the one call the panel makes, an offer by its id, from its own catalogue file
' (offers.json beside the program unless --data names another: id, name, productId, skuId and the countries
' the offer is sold in).
'
' Usage: dotnet CSPCatalogue.dll --port N [--data FILE] [--parent-pid N]
'   GET /v1/offers/ID[?country=XX] -> {"id", "name", "productId", "skuId", "country"}
'   GET /v1/agreements?country=XX[&agreementType=T] (header X-Partner-Tenant: the partner's tenant)
'       -> {"items": [{"templateId", "agreementType", "agreementLink"}]}
'   Customer subscriptions, kept by the stand-in (in memory, per customer tenant; header X-Partner-Tenant):
'   POST /v1/customers/TENANT/orders {"lineItems": [{"offerId", "quantity", "friendlyName", "parentSubscriptionId"?}]}
'       -> {"items": [subscription…]}: one new active subscription per line; offerId is a catalogue offer's id or
'          its "productId:skuId"; an add-on line names an active subscription of the same tenant as its parent
'   PATCH /v1/customers/TENANT/subscriptions/ID {"quantity"?, "status"? ("active" | "suspended")} -> subscription
'   GET /v1/customers/TENANT/subscriptions[/ID] -> {"items": […]} or subscription
'   subscription: {"id", "offerId", "friendlyName", "quantity", "status", "parentSubscriptionId"}
' Errors: 404 OfferNotFound, 404 OfferNotInMarket (not sold in that country), 401 NoPartner (no partner tenant),
' 404 CustomerNotFound (TENANT is not a tenant id), 404 SubscriptionNotFound, 400 InvalidQuantity (below 1),
' 400 InvalidStatus, 409 SubscriptionNotActive (the licences of a suspended subscription do not change; an add-on
' needs an active parent), as {"code": …, "description": …}.

Imports System.IO
Imports System.Net
Imports System.Text.Json.Nodes

Module Program

    Private _offers As JsonArray
    Private _agreements As JsonArray

    Function Main(args As String()) As Integer
        Return HttpStandIn.Run("CSPCatalogue", args, AddressOf Load, AddressOf Handle)
    End Function

    Private Sub Load(given As String)
        _offers = JsonNode.Parse(File.ReadAllText(HttpStandIn.DataFile(given, "offers.json"))).AsArray()
        _agreements = JsonNode.Parse(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "agreements.json"))).AsArray()
    End Sub

    Private Function Handle(request As HttpListenerRequest) As JsonNode
        Const prefix As String = "/v1/offers/"
        Dim path = request.Url.AbsolutePath
        If request.HttpMethod = "GET" AndAlso path.Equals("/v1/agreements", StringComparison.OrdinalIgnoreCase) Then Return Agreements(request)
        If path.StartsWith("/v1/customers/", StringComparison.OrdinalIgnoreCase) Then Return Customers(request, path.Substring("/v1/customers/".Length).Split("/"c))
        If request.HttpMethod <> "GET" OrElse Not path.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
            Throw New StandInError(404, "NoSuchCall", "Ask GET /v1/offers/ID.")
        End If
        Dim id = Uri.UnescapeDataString(path.Substring(prefix.Length)).Trim()
        Dim offer = _offers.FirstOrDefault(Function(o) String.Equals(o("id").GetValue(Of String)(), id, StringComparison.OrdinalIgnoreCase))
        If offer Is Nothing Then Throw New StandInError(404, "OfferNotFound", $"No offer {id} in the catalogue.")

        Dim country = If(request.QueryString("country"), String.Empty).Trim().ToUpperInvariant()
        Dim countries = offer("countries").AsArray().Select(Function(c) c.GetValue(Of String)().ToUpperInvariant()).ToList()
        If country.Length > 0 AndAlso Not countries.Contains(country) Then
            Throw New StandInError(404, "OfferNotInMarket", $"Offer {id} is not sold in {country}.")
        End If
        Return New JsonObject From {
            {"id", offer("id").GetValue(Of String)()},
            {"name", offer("name").GetValue(Of String)()},
            {"productId", offer("productId").GetValue(Of String)()},
            {"skuId", offer("skuId").GetValue(Of String)()},
            {"country", If(country.Length > 0, country, countries.FirstOrDefault())}}
    End Function

    Private ReadOnly _subscriptions As New List(Of JsonObject)

    ''' <summary>
    ''' The calls on a customer's subscriptions: parts are the path after /v1/customers/ (tenant, then
    ''' "orders" or "subscriptions" and maybe a subscription id).
    ''' </summary>
    Private Function Customers(request As HttpListenerRequest, parts As String()) As JsonNode
        If String.IsNullOrWhiteSpace(request.Headers("X-Partner-Tenant")) Then Throw New StandInError(401, "NoPartner", "The partner's tenant is missing.")
        Dim tenant As Guid
        If Not Guid.TryParse(Uri.UnescapeDataString(parts(0)), tenant) OrElse tenant = Guid.Empty Then
            Throw New StandInError(404, "CustomerNotFound", $"{parts(0)} is not a customer tenant.")
        End If
        Dim kind = If(parts.Length > 1, parts(1).ToLowerInvariant(), String.Empty)
        If request.HttpMethod = "POST" AndAlso kind = "orders" AndAlso parts.Length = 2 Then Return PlaceOrder(tenant, ReadBody(request))
        If kind = "subscriptions" AndAlso parts.Length = 2 AndAlso request.HttpMethod = "GET" Then
            Return New JsonObject From {{"items", New JsonArray(_subscriptions.Where(Function(s) s("tenant").GetValue(Of String)() = tenant.ToString()).Select(Function(s) Shown(s)).ToArray())}}
        End If
        If kind = "subscriptions" AndAlso parts.Length = 3 Then
            Dim subscription = Find(tenant, parts(2))
            If request.HttpMethod = "GET" Then Return Shown(subscription)
            If request.HttpMethod = "PATCH" Then Return Change(subscription, ReadBody(request))
        End If
        Throw New StandInError(404, "NoSuchCall", "Ask POST orders, GET or PATCH subscriptions.")
    End Function

    Private Function PlaceOrder(tenant As Guid, body As JsonObject) As JsonNode
        Dim made As New List(Of JsonObject)
        For Each line In body("lineItems").AsArray()
            Dim offerId = line("offerId").GetValue(Of String)().Trim()
            Dim known = _offers.Any(Function(o) String.Equals(o("id").GetValue(Of String)(), offerId, StringComparison.OrdinalIgnoreCase) OrElse
                                        String.Equals(o("productId").GetValue(Of String)() & ":" & o("skuId").GetValue(Of String)(), offerId, StringComparison.OrdinalIgnoreCase))
            If Not known Then Throw New StandInError(404, "OfferNotFound", $"No offer {offerId} in the catalogue.")
            Dim quantity = line("quantity").GetValue(Of Integer)()
            If quantity < 1 Then Throw New StandInError(400, "InvalidQuantity", "A subscription has at least one licence.")
            Dim parent = String.Empty
            If line("parentSubscriptionId") IsNot Nothing Then
                Dim parentSubscription = Find(tenant, line("parentSubscriptionId").GetValue(Of String)())
                If parentSubscription("status").GetValue(Of String)() <> "active" Then Throw New StandInError(409, "SubscriptionNotActive", "The parent subscription is not active.")
                parent = parentSubscription("id").GetValue(Of String)()
            End If
            made.Add(New JsonObject From {
                {"id", Guid.NewGuid().ToString()}, {"tenant", tenant.ToString()}, {"offerId", offerId},
                {"friendlyName", If(line("friendlyName")?.GetValue(Of String)(), String.Empty)}, {"quantity", quantity},
                {"status", "active"}, {"parentSubscriptionId", parent}})
        Next
        _subscriptions.AddRange(made)
        Return New JsonObject From {{"items", New JsonArray(made.Select(Function(s) Shown(s)).ToArray())}}
    End Function

    Private Function Change(subscription As JsonObject, body As JsonObject) As JsonNode
        If body("status") IsNot Nothing Then
            Dim status = body("status").GetValue(Of String)().ToLowerInvariant()
            If status <> "active" AndAlso status <> "suspended" Then Throw New StandInError(400, "InvalidStatus", $"A subscription is not set {status}.")
            subscription("status") = status
        End If
        If body("quantity") IsNot Nothing Then
            Dim quantity = body("quantity").GetValue(Of Integer)()
            If quantity < 1 Then Throw New StandInError(400, "InvalidQuantity", "A subscription has at least one licence.")
            If subscription("status").GetValue(Of String)() <> "active" Then Throw New StandInError(409, "SubscriptionNotActive", "The licences of a suspended subscription do not change.")
            subscription("quantity") = quantity
        End If
        Return Shown(subscription)
    End Function

    Private Function Find(tenant As Guid, id As String) As JsonObject
        Dim found = _subscriptions.FirstOrDefault(Function(s) s("tenant").GetValue(Of String)() = tenant.ToString() AndAlso
                                                      String.Equals(s("id").GetValue(Of String)(), id.Trim(), StringComparison.OrdinalIgnoreCase))
        If found Is Nothing Then Throw New StandInError(404, "SubscriptionNotFound", $"No subscription {id} of customer {tenant}.")
        Return found
    End Function

    Private Function Shown(subscription As JsonObject) As JsonNode
        Dim copy = subscription.DeepClone().AsObject()
        copy.Remove("tenant")
        Return copy
    End Function

    Private Function ReadBody(request As HttpListenerRequest) As JsonObject
        Using reader As New StreamReader(request.InputStream, request.ContentEncoding)
            Dim text = reader.ReadToEnd()
            If String.IsNullOrWhiteSpace(text) Then Return New JsonObject()
            Return JsonNode.Parse(text).AsObject()
        End Using
    End Function

    ''' <summary>
    ''' The agreements of a market a partner's customers accept, of one type when asked.
    ''' </summary>
    Private Function Agreements(request As HttpListenerRequest) As JsonNode
        If String.IsNullOrWhiteSpace(request.Headers("X-Partner-Tenant")) Then Throw New StandInError(401, "NoPartner", "The partner's tenant is missing.")
        Dim country = If(request.QueryString("country"), String.Empty).Trim().ToUpperInvariant()
        Dim kind = If(request.QueryString("agreementType"), String.Empty).Trim()
        Dim items As New JsonArray()
        For Each agreement In _agreements
            Dim countries = agreement("countries").AsArray().Select(Function(c) c.GetValue(Of String)().ToUpperInvariant())
            If country.Length > 0 AndAlso Not countries.Contains(country) Then Continue For
            If kind.Length > 0 AndAlso Not String.Equals(kind, agreement("agreementType").GetValue(Of String)(), StringComparison.OrdinalIgnoreCase) Then Continue For
            items.Add(New JsonObject From {
                {"templateId", agreement("templateId").GetValue(Of String)()},
                {"agreementType", agreement("agreementType").GetValue(Of String)()},
                {"agreementLink", agreement("agreementLink").GetValue(Of String)()}})
        Next
        Return New JsonObject From {{"items", items}}
    End Function

End Module
