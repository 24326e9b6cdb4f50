Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Output
Imports RendaVik.O365.DataModels.Entities.CSP.Products

Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    Partial Public Class CSPOperations

#Region "Catalogue"

        ''' <summary>
        ''' The name of the appSetting that holds the address of Microsoft's CSP catalogue (its offers
        ''' are read at CSPCatalogueURL + "v1/offers/{offer id}").
        ''' </summary>
        Public Const CatalogueURLSetting As String = "CSPCatalogueURL"

        ''' <summary>
        ''' An offer of the CSP catalogue, read from the catalogue. CountryCode (ISO 3166 two letters)
        ''' asks for the offer as sold in that market; Nothing takes it as the catalogue has it. Throws
        ''' when the catalogue does not know the offer or cannot be reached (the message is the
        ''' catalogue's reason).
        ''' </summary>
        Public Shared Function GETCSPOffer(ByVal OfferId As String, ByVal CountryCode As String) As CSPOffer
            Dim path As String = "v1/offers/" & Uri.EscapeDataString(If(OfferId, String.Empty).Trim())
            If Not String.IsNullOrWhiteSpace(CountryCode) Then path &= "?country=" & Uri.EscapeDataString(CountryCode.Trim())
            Dim offer As JObject = CallCSPServices("GET", path, String.Empty,
                New Dictionary(Of String, String) From {{"Accept", "application/json"}}, "CSP offer " & OfferId)
            Return New CSPOffer With {
                .OfferId = CStr(offer("id")),
                .MSOfferId = CStr(offer("productId")) & ":" & CStr(offer("skuId")),
                .OfferName = If(CStr(offer("name")), String.Empty)}
        End Function

        ''' <summary>
        ''' One request to Microsoft's CSP services (appSetting CSPCatalogueURL + Path) with its body and headers;
        ''' returns the JSON answer. A refusal throws with What and the service's reason.
        ''' </summary>
        Private Shared Function CallCSPServices(ByVal Method As String, ByVal Path As String, ByVal Body As String,
                                                ByVal Headers As Dictionary(Of String, String), ByVal What As String) As JObject
            Dim baseUrl As String = DBCore.General.RequiredAppSetting(CatalogueURLSetting, "the CSP services' address")
            Dim requestError As CSPRequestError = Nothing
            Dim answer As String = RestRequestHelper.ProcessRestRequest(baseUrl.TrimEnd("/"c) & "/" & Path, Method, Body, Headers, requestError)
            If requestError IsNot Nothing Then
                Throw New InvalidOperationException(What & ": " & requestError.Code & " " & requestError.Description)
            End If
            Return JObject.Parse(answer)
        End Function

#End Region

    End Class

End Namespace
