Imports System.Data.SqlClient
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels.Entities.CSP.Order
Imports RendaVik.O365.DataModels.Entities.CSP.Products
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports CSPOperations = RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' One Microsoft 365 (CSP) offer ordered for a tenant: the offer, its quantity of licences and, for an
    ''' add-on offer, the offer it belongs to. The shopping cart keeps these inside an O365Hosting order
    ''' (Cart.RemoveO365OfferItem, UpdateOfferAddonQuantity), so they serialise to XML as they are. Once
    ''' bought it is a CSP subscription of the tenant (HB_tblO365HostingDetails, O365HostingDetailId above 0)
    ''' at Microsoft's partner services (MSSubscriptionId): its licences change, it is suspended and resumed
    ''' there, and each change is queued (HB_tblServiceQueue) for the billing of the subscription.
    ''' </summary>
    <Serializable()>
    Public Class O365Subscription

#Region "Properties"

        ''' <summary>
        ''' The plan's offer (HB_tblO365PackageOffers.PackageOfferId; for a commercial SaaS product its
        ''' HB_tblO365PackageSaaSProducts row).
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

        ''' <summary>The bought subscription (HB_tblO365HostingDetails); 0 while only ordered.</summary>
        Public Property O365HostingDetailId As Integer

        ''' <summary>The tenant record it is bought for (HB_tblO365Hosting).</summary>
        Public Property O365HostingId As Integer

        ''' <summary>Microsoft's offer ("product:sku" for a commercial SaaS product) and its name there.</summary>
        Public Property MSOfferId As String = String.Empty
        Public Property MSOfferName As String = String.Empty

        ''' <summary>Microsoft's subscription; Guid.Empty until bought.</summary>
        Public Property MSSubscriptionId As Guid

        ''' <summary>For an add-on offer, Microsoft's subscription of the offer it is bought with.</summary>
        Public Property O365ParentSubscriptionId As Guid

        ''' <summary>The subscription's name on invoices.</summary>
        Public Property SubscriptionName As String = String.Empty

        ''' <summary>One licence's price per billing cycle, and the discount on it.</summary>
        Public Property UnitPrice As Double
        Public Property DiscountInPercent As Double

        ''' <summary>Its state at Microsoft.</summary>
        Public Property MSStatus As SubscriptionStatus = SubscriptionStatus.Invalid

        ''' <summary>The action pending on it.</summary>
        Public Property SubsAction As O365SubscriptionActions = O365SubscriptionActions.Invalid

        ''' <summary>When it was bought.</summary>
        Public Property SubscriptionSetupDate As Date = Date.Today

        ''' <summary>It is set up at Microsoft.</summary>
        Public Property IsProvisioned As Boolean

        ''' <summary>
        ''' It replaced another offer of the tenant (IsUpgraded; UpgradedFrom "0": none); a bought commercial
        ''' SaaS product keeps here the commitment term it was bought for (e.g. "p1m").
        ''' </summary>
        Public Property IsUpgraded As Boolean
        Public Property UpgradedFrom As String = "0"

        ''' <summary>
        ''' A commercial SaaS product (third-party software of the CSP marketplace), priced by BillingDetails.
        ''' </summary>
        Public Property IsCommercialSaaSProduct As Boolean
        Public Property BillingDetails As SkuPriceInfo

        ''' <summary>A free trial.</summary>
        Public Property IsTrial As Boolean

        ''' <summary>Values the provisioning of the offer needs (e.g. a SaaS product's settings).</summary>
        Public Property SubscriptionProvVars As New Utility.SerializableDictionary(Of String, String)

#End Region

#Region "Records"

        ''' <summary>
        ''' The bought subscriptions of a tenant record, by O365HostingDetailId.
        ''' </summary>
        Friend Shared Function GetList(ByVal O365HostingId As Integer) As List(Of O365Subscription)
            Return General.ReadList(DBCore.O365Hosting.GetHostingDetails(O365HostingId), Function(row) New O365Subscription With {
                .O365HostingDetailId = CInt(row("O365HostingDetailId")),
                .O365HostingId = CInt(row("O365HostingId")),
                .OfferId = General.ToText(row("OfferId")),
                .OfferName = General.ToText(row("OfferName")),
                .ParentOfferId = General.ToText(row("ParentOfferId")),
                .MSOfferId = General.ToText(row("MSOfferId")),
                .MSOfferName = General.ToText(row("MSOfferName")),
                .MSSubscriptionId = ToGuid(row("MSSubscriptionId")),
                .O365ParentSubscriptionId = ToGuid(row("O365ParentSubscriptionId")),
                .SubscriptionName = General.ToText(row("SubscriptionName")),
                .Quantity = CInt(row("Quantity")),
                .UnitPrice = CDbl(row("UnitPrice")),
                .DiscountInPercent = CDbl(row("DiscountInPercent")),
                .MSStatus = CType(CInt(row("MSStatus")), SubscriptionStatus),
                .SubsAction = CType(CInt(row("SubsAction")), O365SubscriptionActions),
                .SubscriptionSetupDate = CDate(row("SubscriptionSetupDate")),
                .IsProvisioned = CBool(row("IsProvisioned")),
                .IsUpgraded = CBool(row("IsUpgraded")),
                .UpgradedFrom = General.ToText(row("UpgradedFrom")),
                .IsCommercialSaaSProduct = CBool(row("IsCommercialSaaSProduct")),
                .IsTrial = CBool(row("IsTrial")),
                .BillingDetails = If(General.ToText(row("BillingDetails")) = String.Empty, Nothing, JsonConvert.DeserializeObject(Of SkuPriceInfo)(General.ToText(row("BillingDetails")))),
                .SubscriptionProvVars = ToProvVars(General.ToText(row("ProvVars")))})
        End Function

        ''' <summary>
        ''' Records the subscription as bought for its tenant record and sets O365HostingDetailId.
        ''' </summary>
        Friend Sub InsertSubscription(ByVal Cmd As SqlCommand)
            O365HostingDetailId = DBCore.O365Hosting.InsertHostingDetail(Cmd, O365HostingId, Columns())
        End Sub

        ''' <summary>
        ''' Saves the subscription as it now is (a bought one: O365HostingDetailId above 0). With Cmd it is
        ''' saved on the caller's connection and transaction.
        ''' </summary>
        Public Sub UpdateSubscription(ByVal Cmd As SqlCommand)
            If O365HostingDetailId <= 0 Then Throw New InvalidOperationException("Offer " & OfferName & " is not a bought subscription.")
            DBCore.O365Hosting.UpdateHostingDetail(Cmd, O365HostingDetailId, Columns())
        End Sub

        Private Function Columns() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"OfferId", If(OfferId, String.Empty)}, {"OfferName", If(OfferName, String.Empty)}, {"ParentOfferId", If(ParentOfferId, "0")},
                {"MSOfferId", If(MSOfferId, String.Empty)}, {"MSOfferName", If(MSOfferName, String.Empty)},
                {"MSSubscriptionId", If(MSSubscriptionId = Guid.Empty, String.Empty, MSSubscriptionId.ToString())},
                {"O365ParentSubscriptionId", If(O365ParentSubscriptionId = Guid.Empty, String.Empty, O365ParentSubscriptionId.ToString())},
                {"SubscriptionName", If(SubscriptionName, String.Empty)}, {"Quantity", Quantity}, {"UnitPrice", UnitPrice},
                {"DiscountInPercent", DiscountInPercent}, {"MSStatus", CInt(MSStatus)}, {"SubsAction", CInt(SubsAction)},
                {"SubscriptionSetupDate", SubscriptionSetupDate}, {"IsProvisioned", IsProvisioned}, {"IsUpgraded", IsUpgraded},
                {"UpgradedFrom", If(UpgradedFrom, "0")}, {"IsCommercialSaaSProduct", IsCommercialSaaSProduct}, {"IsTrial", IsTrial},
                {"BillingDetails", If(BillingDetails Is Nothing, String.Empty, JsonConvert.SerializeObject(BillingDetails))},
                {"ProvVars", If(SubscriptionProvVars Is Nothing OrElse SubscriptionProvVars.Count = 0, String.Empty,
                                JsonConvert.SerializeObject(New Dictionary(Of String, String)(SubscriptionProvVars)))}}
        End Function

        Private Shared Function ToGuid(ByVal Value As Object) As Guid
            Dim id As Guid
            Return If(Guid.TryParse(General.ToText(Value), id), id, Guid.Empty)
        End Function

        Private Shared Function ToProvVars(ByVal Json As String) As Utility.SerializableDictionary(Of String, String)
            Dim vars As New Utility.SerializableDictionary(Of String, String)
            If Json <> String.Empty Then
                For Each pair In JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(Json)
                    vars(pair.Key) = pair.Value
                Next
            End If
            Return vars
        End Function

#End Region

#Region "Changes"

        ''' <summary>
        ''' Changes the licences of the bought subscription to Quantity at Microsoft and saves it; the change
        ''' is queued ("O365QuantityChange") for the subscription's billing from ChangeDate: with BillingOn
        ''' billed (and with SendInvoiceEmail e-mailed), with CreditUnusedDays a decrease credited for the
        ''' unused days; IsResellerPackage marks a reseller's own subscription. AuditAccount names who asked.
        ''' Throws when Microsoft refuses (e.g. a subscription that is not active).
        ''' </summary>
        Public Sub UpdateSubscriptionQuantity(ByVal NewQuantity As Integer, ByVal BillingOn As Boolean, ByVal SendInvoiceEmail As Boolean, ByVal EmployeeId As Object,
                                              ByVal CreditUnusedDays As Boolean, ByVal ChangeDate As Date, ByVal IsResellerPackage As Boolean, ByVal AuditAccount As String)
            If NewQuantity < 1 Then Throw New ArgumentOutOfRangeException(NameOf(NewQuantity), "A subscription keeps at least one licence.")
            Dim record = Tenant()
            Dim answer As CSPSubscription = CSPOperations.ChangeSubscription(record.PartnerProfileId, record.TenantId, MSSubscriptionId, NewQuantity, Nothing)
            Dim previous As Integer = Quantity
            Quantity = answer.Quantity
            MSStatus = answer.Status
            UpdateSubscription(Nothing)
            QueueChange(Nothing, record, "O365QuantityChange", EmployeeId,
                        "Licences of " & SubscriptionName & " changed from " & previous & " to " & Quantity & " by " & AuditAccount & ".",
                        New XAttribute("From", previous), New XAttribute("To", Quantity), New XAttribute("BillingOn", BillingOn),
                        New XAttribute("SendInvoiceEmail", SendInvoiceEmail), New XAttribute("CreditUnusedDays", CreditUnusedDays),
                        New XAttribute("ChangeDate", ChangeDate.ToString("yyyy-MM-dd")), New XAttribute("IsResellerPackage", IsResellerPackage))
        End Sub

        ''' <summary>
        ''' Suspends the bought subscription at Microsoft (as the partner PartnerProfileId, in the tenant
        ''' TenantId) and saves it Suspended; the suspension is queued ("O365Suspend") for the billing of the
        ''' tenant's subscription (CustomerId, CompanyId) with its reason, date and the way it is billed:
        ''' BillingOn / SendInvoiceEmail, CreditToAccount (the unused days), IsDeferredBilling (billed with the
        ''' next invoice), IsResellerPackage, RemoveLicences (the licences are taken from the tenant's users),
        ''' NotifyCustomer, and SetupDate (the subscription's start, from which its billing periods run).
        ''' Source names where the request came from, AuditAccount who made it. With Cmd it is saved on the
        ''' caller's connection and transaction. Throws when Microsoft refuses.
        ''' </summary>
        Public Sub Suspend(ByVal Cmd As SqlCommand, ByVal PartnerProfileId As Object, ByVal TenantId As String, ByVal Reason As String, ByVal SuspendDate As Date,
                           ByVal BillingOn As Boolean, ByVal SendInvoiceEmail As Boolean, ByVal EmployeeId As Object, ByVal IsResellerPackage As Boolean,
                           ByVal CustomerId As Object, ByVal CreditToAccount As Boolean, ByVal Source As String, ByVal AuditAccount As String,
                           ByVal IsDeferredBilling As Boolean, ByVal CompanyId As Object, ByVal RemoveLicences As Boolean, ByVal NotifyCustomer As Boolean,
                           ByVal SetupDate As Date)
            Dim record = Tenant()
            If General.ToInt(CustomerId) <> record.CustomerId OrElse General.ToInt(CompanyId) <> record.CompanyId Then
                Throw New InvalidOperationException("The subscription is not one of customer " & General.ToText(CustomerId) & " of company " & General.ToText(CompanyId) & ".")
            End If
            Dim answer As CSPSubscription = CSPOperations.ChangeSubscription(General.ToInt(PartnerProfileId), TenantId, MSSubscriptionId, Nothing, SubscriptionStatus.Suspended)
            MSStatus = answer.Status
            UpdateSubscription(Cmd)
            QueueChange(Cmd, record, "O365Suspend", EmployeeId,
                        SubscriptionName & " suspended (" & Source & ", " & AuditAccount & "): " & Reason,
                        New XAttribute("SuspendDate", SuspendDate.ToString("yyyy-MM-dd")), New XAttribute("BillingOn", BillingOn),
                        New XAttribute("SendInvoiceEmail", SendInvoiceEmail), New XAttribute("CreditToAccount", CreditToAccount),
                        New XAttribute("IsDeferredBilling", IsDeferredBilling), New XAttribute("IsResellerPackage", IsResellerPackage),
                        New XAttribute("RemoveLicences", RemoveLicences), New XAttribute("NotifyCustomer", NotifyCustomer),
                        New XAttribute("SetupDate", SetupDate.ToString("yyyy-MM-dd")))
        End Sub

        ''' <summary>
        ''' Resumes the suspended subscription at Microsoft (as the partner, in the tenant) and saves it
        ''' Active; the resumption is queued ("O365Resume") for the billing from ResumeDate: with BillingOn
        ''' billed (SendInvoiceEmail: e-mailed); IsResellerPackage marks a reseller's own subscription. The
        ''' tenant must be one of CompanyId's. Throws when Microsoft refuses.
        ''' </summary>
        Public Sub [Resume](ByVal PartnerProfileId As Object, ByVal TenantId As String, ByVal ResumeDate As Date, ByVal BillingOn As Boolean,
                            ByVal SendInvoiceEmail As Boolean, ByVal CompanyId As Object, ByVal IsResellerPackage As Boolean, ByVal AuditAccount As String)
            Dim record = Tenant()
            If General.ToInt(CompanyId) <> record.CompanyId Then
                Throw New InvalidOperationException("The subscription is not one of company " & General.ToText(CompanyId) & ".")
            End If
            Dim answer As CSPSubscription = CSPOperations.ChangeSubscription(General.ToInt(PartnerProfileId), TenantId, MSSubscriptionId, Nothing, SubscriptionStatus.Active)
            MSStatus = answer.Status
            SubsAction = O365SubscriptionActions.Invalid
            UpdateSubscription(Nothing)
            QueueChange(Nothing, record, "O365Resume", 0, SubscriptionName & " resumed by " & AuditAccount & ".",
                        New XAttribute("ResumeDate", ResumeDate.ToString("s")), New XAttribute("BillingOn", BillingOn),
                        New XAttribute("SendInvoiceEmail", SendInvoiceEmail), New XAttribute("IsResellerPackage", IsResellerPackage))
        End Sub

        ''' <summary>
        ''' The tenant record the subscription is bought for, with its Microsoft tenant and its subscription.
        ''' </summary>
        Friend Function Tenant() As O365Hosting.TenantRecord
            Return O365Hosting.ReadTenant(O365HostingId)
        End Function

        ''' <summary>
        ''' Queues a change of the subscription for the billing of the tenant's subscription: the action, who
        ''' asked, a note, and the subscription (O365HostingDetailId) with what the billing needs as XML.
        ''' </summary>
        Friend Sub QueueChange(ByVal Cmd As SqlCommand, ByVal Tenant As O365Hosting.TenantRecord, ByVal Action As String, ByVal EmployeeId As Object,
                               ByVal Comments As String, ByVal ParamArray Values() As XAttribute)
            Dim parameters As New XElement("O365Subscription", New XAttribute("O365HostingDetailId", O365HostingDetailId),
                                           New XAttribute("MSSubscriptionId", MSSubscriptionId), New XAttribute("Quantity", Quantity),
                                           New XAttribute("UnitPrice", UnitPrice), Values)
            DBCore.ServiceHosting.InsertServiceJob(Cmd, Tenant.CompanyId, Tenant.CustomerId, Tenant.SubscriptionId, CInt(Utility.Constants.PackageTypes.Office365),
                                                   Action, Tenant.PackageId, Tenant.CycleId, General.ToInt(EmployeeId), Comments, parameters.ToString(), 1)
        End Sub

#End Region

    End Class

End Namespace
