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
' Errors: 404 OfferNotFound, 404 OfferNotInMarket (not sold in that country), 401 NoPartner (no partner tenant),
' as {"code": …, "description": …}.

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
