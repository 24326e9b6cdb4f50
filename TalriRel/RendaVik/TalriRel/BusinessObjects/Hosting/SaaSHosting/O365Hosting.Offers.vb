Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports RendaVik.O365.DataModels.Entities.CSP.Order
Imports CSPOperations = RendaVik.TalriRel.BusinessObjects.O365.CSP.CSPOperations
Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    Partial Public Class O365Hosting

#Region "Tenant"

        ''' <summary>
        ''' The tenant record (HB_tblO365Hosting.O365HostingId); 0 for an order not subscribed yet.
        ''' </summary>
        Public Property O365HostingId As Integer

        ''' <summary>
        ''' The CSP partner profile the tenant's offers are bought through, and the market (country) and
        ''' culture (e.g. en-us) of its offers.
        ''' </summary>
        Public Property PartnerProfileId As Integer
        Public Property CountryId As Integer
        Public Property LocaleId As String = String.Empty

        ''' <summary>
        ''' Microsoft's id of the customer's tenant (HB_tblO365Tenants.MicrosoftTenantId); Guid.Empty while it
        ''' has none.
        ''' </summary>
        Public Property MSTenantID As Guid

        ''' <summary>
        ''' The order is for a tenant the customer has already (IsExistingTenant) or for a new one named
        ''' TenantPrefix + ".onmicrosoft.com", made for the company and contact below.
        ''' </summary>
        Public Property IsExistingTenant As Boolean
        Public Property TenantPrefix As String = String.Empty

        ''' <summary>
        ''' The tenant is linked with the customer's hosted organisation (OU), which the order makes when
        ''' IsNewOrg.
        ''' </summary>
        Public Property LinkedWithLocalOrg As Boolean
        Public Property IsNewOrg As Boolean

        ''' <summary>
        ''' The company and contact a new tenant is made for.
        ''' </summary>
        Public Property CompanyName As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property PhoneNumber As String = String.Empty
        Public Property Address1 As String = String.Empty
        Public Property Address2 As String = String.Empty
        Public Property City As String = String.Empty
        Public Property StateORProvince As String = String.Empty
        Public Property ZipORpostalCode As String = String.Empty

        ''' <summary>
        ''' A Microsoft 365 subscription's tenant, by its tenant record (O365HostingId): the subscription
        ''' (HostingId, its customer, company, package, billing cycle and payment group), the partner profile,
        ''' market, culture and Microsoft tenant, and the offers bought for it (O365SubscriptionsList). Throws
        ''' "No record found" when there is no such record.
        ''' </summary>
        Public Sub New(ByVal O365HostingId As Integer)
            Me.New()
            Dim record As TenantRecord = ReadTenant(O365HostingId)
            Me.O365HostingId = record.O365HostingId
            HostingId = record.SubscriptionId
            PartnerProfileId = record.PartnerProfileId
            CountryId = record.CountryId
            LocaleId = record.LocaleId
            Guid.TryParse(record.TenantId, MSTenantID)
            CustomerId = record.CustomerId
            CompanyId = record.CompanyId
            PackageId = record.PackageId
            CycleId = record.CycleId
            PaymentGroupId = record.PGId
            SubscriptionName = record.SubscriptionName
            O365SubscriptionsList = O365Subscription.GetList(O365HostingId)
        End Sub

        ''' <summary>
        ''' A tenant record as DBCore.O365Hosting.GetO365Hosting reads it.
        ''' </summary>
        Friend Class TenantRecord
            Public O365HostingId, SubscriptionId, PartnerProfileId, CountryId, CustomerId, CompanyId, PackageId, CycleId, PGId As Integer
            Public LocaleId, TenantId, SubscriptionName As String
        End Class

        Friend Shared Function ReadTenant(ByVal O365HostingId As Integer) As TenantRecord
            Using reader As SqlDataReader = DBCore.O365Hosting.GetO365Hosting(O365HostingId)
                If Not reader.Read() Then Throw New DataException("No record found: Microsoft 365 hosting " & O365HostingId & ".")
                Return New TenantRecord With {
                    .O365HostingId = CInt(reader("O365HostingId")), .SubscriptionId = CInt(reader("SubscriptionId")),
                    .PartnerProfileId = CInt(reader("PartnerProfileId")), .CountryId = CInt(reader("CountryId")),
                    .LocaleId = General.ToText(reader("LocaleId")), .TenantId = General.ToText(reader("MicrosoftTenantId")),
                    .CustomerId = CInt(reader("CustomerId")), .CompanyId = CInt(reader("CompanyId")),
                    .PackageId = General.ToInt(reader("PackageId")), .CycleId = General.ToInt(reader("CycleId")),
                    .PGId = General.ToInt(reader("PGId")), .SubscriptionName = General.ToText(reader("SubscriptionName"))}
            End Using
        End Function

#End Region

#Region "Offers"

        ''' <summary>
        ''' Checks the order before it is placed: at least one offer, each with at least one licence, each
        ''' add-on offer with its parent offer in the order; for a new tenant a free, valid prefix (letters and
        ''' digits, at most 27) and the company and contact it is made for (name, e-mail, address, city, postal
        ''' code, country). A failed response names the first problem.
        ''' </summary>
        Public Function ValidateOrder() As ResponseArguments
            Const Title As String = "Validate Microsoft 365 order"
            Dim offers As List(Of O365Subscription) = If(O365SubscriptionsList, New List(Of O365Subscription))
            If offers.Count = 0 Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The order has no offers.", False)
            For Each offer As O365Subscription In offers
                If offer.Quantity < 1 Then Return New ResponseArguments(Title, ResponseCodes.InvalidValue, "Offer " & offer.SubscriptionName & " is ordered with no licences.", False)
                If IsAddOnOffer(offer) AndAlso Not offers.Exists(Function(o) o.OfferId = offer.ParentOfferId) Then
                    Return New ResponseArguments(Title, ResponseCodes.RequiredField, "Add-on offer " & offer.SubscriptionName & " is ordered without its offer " & offer.ParentOfferId & ".", False)
                End If
            Next
            If Not IsExistingTenant Then
                Dim prefix As String = If(TenantPrefix, String.Empty).Trim()
                If Not Regex.IsMatch(prefix, "^[A-Za-z0-9]{1,27}$") Then
                    Return New ResponseArguments(Title, ResponseCodes.InvalidValue, "The tenant prefix '" & prefix & "' is not valid: up to 27 letters and digits.", False)
                End If
                If DBCore.O365Hosting.IsTenantNameTaken(prefix & ".onmicrosoft.com") Then
                    Return New ResponseArguments(Title, ResponseCodes.O365DomainAlreadyExists, "The tenant " & prefix & ".onmicrosoft.com exists already.", False)
                End If
                Dim required As New Dictionary(Of String, String) From {
                    {"company name", CompanyName}, {"first name", FirstName}, {"last name", LastName}, {"e-mail", Email},
                    {"address", Address1}, {"city", City}, {"postal code", ZipORpostalCode}}
                For Each field In required
                    If String.IsNullOrWhiteSpace(field.Value) Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The new tenant's " & field.Key & " is missing.", False)
                Next
                If Not Regex.IsMatch(Email.Trim(), "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then Return New ResponseArguments(Title, ResponseCodes.InvalidValue, "The new tenant's e-mail is not valid.", False)
                If CountryId <= 0 Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The new tenant's country is missing.", False)
            End If
            Return New ResponseArguments(Title, ResponseCodes.Success, "The order is valid.", True)
        End Function

        ''' <summary>
        ''' Buys offers for the subscribed tenant (O365HostingId, with its Microsoft tenant) at Microsoft's
        ''' partner services, each offer its own subscription there, offers of their own before add-on offers:
        ''' an add-on offer is bought with the subscription of its parent offer (among the tenant's
        ''' subscriptions or the offers bought here, by OfferId), else with ParentSubscriptionId. Each bought
        ''' offer is recorded (O365HostingDetailId, MSSubscriptionId, Active; a commercial SaaS product with the
        ''' commitment term of its price in UpgradedFrom, by which later option keys find it) from SignUpDate and queued
        ''' ("O365Subscribe") for the billing (with BillingOn billed; IsResellerPackage: a reseller's own
        ''' subscription). Throws at the first offer that cannot be bought; the ones before it stay bought.
        ''' </summary>
        Public Sub SubscribeOffers(ByVal EmployeeId As Object, ByVal BillingOn As Boolean, ByVal SignUpDate As Date, ByVal ParentSubscriptionId As Guid,
                                   ByVal Offers As List(Of O365Subscription), ByVal IsResellerPackage As Boolean)
            If O365HostingId <= 0 Then Throw New InvalidOperationException("Offers are bought for a subscribed tenant only.")
            If MSTenantID = Guid.Empty Then Throw New InvalidOperationException("Subscription " & HostingId & " has no Microsoft tenant yet.")
            Dim record As TenantRecord = ReadTenant(O365HostingId)
            Dim bought As New List(Of O365Subscription)
            For Each offer As O365Subscription In Offers.OrderBy(Function(o) If(IsAddOnOffer(o), 1, 0)).ToList()
                If IsAddOnOffer(offer) AndAlso offer.O365ParentSubscriptionId = Guid.Empty Then
                    Dim parent As O365Subscription = bought.Concat(O365SubscriptionsList).FirstOrDefault(
                        Function(s) s.OfferId = offer.ParentOfferId AndAlso s.MSSubscriptionId <> Guid.Empty)
                    offer.O365ParentSubscriptionId = If(parent IsNot Nothing, parent.MSSubscriptionId, ParentSubscriptionId)
                    If offer.O365ParentSubscriptionId = Guid.Empty Then
                        Throw New InvalidOperationException("Add-on offer " & offer.SubscriptionName & " has no subscription of its offer " & offer.ParentOfferId & " to be bought with.")
                    End If
                End If
                Dim answer As CSPSubscription = CSPOperations.PlaceOrder(PartnerProfileId, MSTenantID.ToString(), offer)
                offer.O365HostingId = O365HostingId
                offer.MSSubscriptionId = answer.SubscriptionId
                offer.MSStatus = answer.Status
                offer.Quantity = answer.Quantity
                offer.IsProvisioned = True
                If offer.IsCommercialSaaSProduct AndAlso offer.BillingDetails IsNot Nothing AndAlso offer.UpgradedFrom = "0" Then offer.UpgradedFrom = offer.BillingDetails.CommitmentTerm
                offer.SubscriptionSetupDate = SignUpDate
                offer.InsertSubscription(Nothing)
                offer.QueueChange(Nothing, record, "O365Subscribe", EmployeeId, offer.SubscriptionName & " bought with " & offer.Quantity & " licences.",
                                  New XAttribute("SignUpDate", SignUpDate.ToString("yyyy-MM-dd")), New XAttribute("BillingOn", BillingOn),
                                  New XAttribute("IsResellerPackage", IsResellerPackage))
                bought.Add(offer)
            Next
        End Sub

        ''' <summary>
        ''' The offer is an add-on of another offer (ParentOfferId other than "0").
        ''' </summary>
        Private Shared Function IsAddOnOffer(ByVal Offer As O365Subscription) As Boolean
            Return Not String.IsNullOrEmpty(Offer.ParentOfferId) AndAlso Offer.ParentOfferId <> "0"
        End Function

#End Region

    End Class

End Namespace
