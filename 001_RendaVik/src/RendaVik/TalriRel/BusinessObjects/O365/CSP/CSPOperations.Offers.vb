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
            Dim baseUrl As String = ConfigurationManager.AppSettings(CatalogueURLSetting)
            If String.IsNullOrWhiteSpace(baseUrl) Then
                Throw New ConfigurationErrorsException("The appSetting " & CatalogueURLSetting & " (the CSP catalogue's address) is missing.")
            End If
            Dim url As String = baseUrl.TrimEnd("/"c) & "/v1/offers/" & Uri.EscapeDataString(If(OfferId, String.Empty).Trim())
            If Not String.IsNullOrWhiteSpace(CountryCode) Then url &= "?country=" & Uri.EscapeDataString(CountryCode.Trim())

            Dim requestError As CSPRequestError = Nothing
            Dim answer As String = RestRequestHelper.ProcessRestRequest(url, "GET", String.Empty,
                New Dictionary(Of String, String) From {{"Accept", "application/json"}}, requestError)
            If requestError IsNot Nothing Then
                Throw New InvalidOperationException("CSP offer " & OfferId & ": " & requestError.Code & " " & requestError.Description)
            End If

            Dim offer As JObject = JObject.Parse(answer)
            Return New CSPOffer With {
                .OfferId = CStr(offer("id")),
                .MSOfferId = CStr(offer("productId")) & ":" & CStr(offer("skuId")),
                .OfferName = If(CStr(offer("name")), String.Empty)}
        End Function

#End Region

    End Class

End Namespace
