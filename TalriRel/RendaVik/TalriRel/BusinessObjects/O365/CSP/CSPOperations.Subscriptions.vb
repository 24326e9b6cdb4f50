Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Order
Imports RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    Partial Public Class CSPOperations

#Region "Customer subscriptions"

        ''' <summary>
        ''' Resumes a suspended subscription of the tenant at Microsoft's partner services, as the tenant's
        ''' partner profile. The panel's record of it is left to the caller. Throws with the service's reason
        ''' when it refuses.
        ''' </summary>
        Public Shared Sub ResumeSubscription(ByVal Hosting As O365Hosting, ByVal Subscription As O365Subscription)
            ChangeSubscription(Hosting.PartnerProfileId, Hosting.MSTenantID.ToString(), Subscription.MSSubscriptionId, Nothing, SubscriptionStatus.Active)
        End Sub

        ''' <summary>
        ''' Buys an offer for the customer's tenant (TenantId) at Microsoft's partner services as the partner
        ''' profile (CSPCatalogueURL + "v1/customers/{tenant}/orders"): the offer (MSOfferId), its licences,
        ''' its name and, for an add-on offer, the subscription it is bought with. Returns the subscription
        ''' made. Throws with the service's reason when it refuses.
        ''' </summary>
        Friend Shared Function PlaceOrder(ByVal PartnerProfileId As Integer, ByVal TenantId As String, ByVal Offer As O365Subscription) As CSPSubscription
            Dim line As New JObject From {
                {"offerId", Offer.MSOfferId}, {"quantity", Offer.Quantity}, {"friendlyName", Offer.SubscriptionName}}
            If Offer.O365ParentSubscriptionId <> Guid.Empty Then line("parentSubscriptionId") = Offer.O365ParentSubscriptionId.ToString()
            Dim answer As JObject = CallPartnerService(PartnerProfileId, "POST", "v1/customers/" & Uri.EscapeDataString(TenantId) & "/orders",
                                                       New JObject From {{"lineItems", New JArray(line)}})
            Return ToSubscription(CType(answer("items")(0), JObject))
        End Function

        ''' <summary>
        ''' Changes a subscription of the customer's tenant at Microsoft's partner services as the partner
        ''' profile: its licences (Quantity) and/or its state (Status: Active or Suspended). Returns the
        ''' subscription as changed. Throws with the service's reason when it refuses.
        ''' </summary>
        Friend Shared Function ChangeSubscription(ByVal PartnerProfileId As Integer, ByVal TenantId As String, ByVal SubscriptionId As Guid,
                                                  ByVal Quantity As Integer?, ByVal Status As SubscriptionStatus?) As CSPSubscription
            If SubscriptionId = Guid.Empty Then Throw New InvalidOperationException("The offer has no subscription at Microsoft.")
            Dim change As New JObject
            If Quantity.HasValue Then change("quantity") = Quantity.Value
            If Status.HasValue Then change("status") = Status.Value.ToString().ToLowerInvariant()
            Return ToSubscription(CallPartnerService(PartnerProfileId, "PATCH",
                "v1/customers/" & Uri.EscapeDataString(TenantId) & "/subscriptions/" & SubscriptionId.ToString(), change))
        End Function

        Private Shared Function ToSubscription(ByVal Item As JObject) As CSPSubscription
            Dim parent As Guid
            Guid.TryParse(CStr(Item("parentSubscriptionId")), parent)
            Return New CSPSubscription With {
                .SubscriptionId = Guid.Parse(CStr(Item("id"))),
                .OfferId = CStr(Item("offerId")),
                .FriendlyName = If(CStr(Item("friendlyName")), String.Empty),
                .Quantity = CInt(Item("quantity")),
                .Status = CType([Enum].Parse(GetType(SubscriptionStatus), CStr(Item("status")), True), SubscriptionStatus),
                .ParentSubscriptionId = parent}
        End Function

        ''' <summary>
        ''' One call of Microsoft's partner services (appSetting CSPCatalogueURL) as the partner profile's
        ''' tenant, with a JSON body; returns the JSON answer.
        ''' </summary>
        Private Shared Function CallPartnerService(ByVal PartnerProfileId As Integer, ByVal Method As String, ByVal Path As String, ByVal Body As JObject) As JObject
            Return CallCSPServices(Method, Path, Body.ToString(Newtonsoft.Json.Formatting.None),
                New Dictionary(Of String, String) From {{"Accept", "application/json"}, {"Content-Type", "application/json"},
                                                        {"X-Partner-Tenant", GetCSPProfile(PartnerProfileId).PartnerTenantId}}, "CSP " & Method & " " & Path)
        End Function

#End Region

    End Class

End Namespace
