Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization
Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a hosted service for a customer (a subscription to be), as the web methods, WHMCS and the
    ''' shopping cart hand it over: who orders what (company, customer, package, price, payment group), how it
    ''' is named and, once subscribed, the subscription (HostingId). Subscribing records the subscription, bills
    ''' it and queues its provisioning in one SQL transaction.
    ''' </summary>
    ''' <remarks>
    ''' The order types (AddOnHosting, MiscHosting, VPSHosting, WebHosting, SSLService, DomainNameService and the
    ''' SaaS orders) override what differs: the price they are sold at, the account they make and what they
    ''' keep besides. The provisioning service takes the queued "Provision" entry (HB_tblServiceQueue) with the
    ''' order as placed (its XML) and sets the service up on the servers.
    ''' </remarks>
    <XmlInclude(GetType(AddOnHosting)), XmlInclude(GetType(MiscHosting)), XmlInclude(GetType(VPSHosting)), XmlInclude(GetType(WebHosting)),
     XmlInclude(GetType(SSLService)), XmlInclude(GetType(DomainNameService)), XmlInclude(GetType(SaaSHosting.CRMHosting)),
     XmlInclude(GetType(SaaSHosting.SharePointHosting)), XmlInclude(GetType(SaaSHosting.ExchangeHosting)), XmlInclude(GetType(SaaSHosting.LyncHosting)),
     XmlInclude(GetType(SaaSHosting.ADHosting)), XmlInclude(GetType(SaaSHosting.O365Hosting)), XmlInclude(GetType(SaaSHosting.RDSHosting)),
     XmlInclude(GetType(SaaSHosting.WorkfolderHosting)), XmlInclude(GetType(DedicatedHosting))>
    Partial Public Class ServiceHostingBase

        ''' <summary>
        ''' The service-queue action that sets a new subscription up (HB_tblServiceQueue.Action).
        ''' </summary>
        Public Const ProvisionAction As String = "Provision"

        ''' <summary>
        ''' The kind of invoice a new order raises (HB_tblInvoices.InvoiceTypeId; changes to a subscription raise "2").
        ''' </summary>
        Friend Const NewOrderInvoiceType As Integer = 1

#Region "Order"

        ''' <summary>
        ''' The subscription (HB_tblSubscriptions.Id; for an add-on the sold add-on) once subscribed; 0 before.
        ''' </summary>
        Public Property HostingId As Integer

        ''' <summary>
        ''' The company that sells the service (the web methods set the caller's company).
        ''' </summary>
        Public Property CompanyId As Integer

        ''' <summary>
        ''' The customer the service is sold to; a customer of the company.
        ''' </summary>
        Public Property CustomerId As Integer

        ''' <summary>
        ''' The package (plan) ordered.
        ''' </summary>
        Public Property PackageId As Integer

        ''' <summary>
        ''' The price ordered: the id of the price row the cycle pickers offer (a package's PackagePriceId, an
        ''' add-on's AddOnPriceId, a TLD's registration price).
        ''' </summary>
        Public Property CycleId As Integer

        ''' <summary>
        ''' The payment group (currency) the service is billed in; 0 takes the price's.
        ''' </summary>
        Public Property PaymentGroupId As Integer

        ''' <summary>
        ''' The employee credited with the sale (the web methods set the caller's employee).
        ''' </summary>
        Public Property SalesAgentId As Integer

        ''' <summary>
        ''' The service type (Utility.Constants.PackageTypes value) the order is of; each order type sets its own.
        ''' </summary>
        Public Property HostingTypeId As Integer

        ''' <summary>
        ''' The domain the service is for, when it has one.
        ''' </summary>
        Public Property DomainName As String = String.Empty

        ''' <summary>
        ''' The subscription's name; empty names it after its package and domain.
        ''' </summary>
        Public Property SubscriptionName As String = String.Empty

        ''' <summary>
        ''' The order's comments, kept with the subscription, its invoice and its provisioning.
        ''' </summary>
        Public Property Comments As String = String.Empty

        ''' <summary>
        ''' The state the subscription starts in.
        ''' </summary>
        Public Property Status As Constants.ServiceStatus = Constants.ServiceStatus.Active

        ''' <summary>
        ''' The day the service starts and its billing is counted from.
        ''' </summary>
        Public Property SignUpDate As Date = Date.Today

        ''' <summary>
        ''' The order comes with add-ons of its own, ordered after it.
        ''' </summary>
        Public Property HasAddOns As Boolean

        ''' <summary>
        ''' The WHMCS user the order came from (0: not from WHMCS).
        ''' </summary>
        Public Property WHMCS_UserId As Integer

        ''' <summary>
        ''' The WHMCS service the order came from (0: not from WHMCS); subscribing records that it stands for the
        ''' new account (HB_tblWHMCSToMPHostings).
        ''' </summary>
        Public Property WHMCSHostingId As Integer

        ''' <summary>
        ''' The customer's hosted organisation the service is for: an existing one (OrganizationId) or, with
        ''' only a name, one to make for the subscription (SubscribeSaaSHosting).
        ''' </summary>
        Public Property OU As SaaSHosting.OrganizationalUnit

        ''' <summary>
        ''' Names the subscription.
        ''' </summary>
        Public Sub SetSubscriptionName(ByVal Name As String)
            SubscriptionName = If(Name, String.Empty).Trim()
        End Sub

#End Region

#Region "What an order type overrides"

        ''' <summary>
        ''' The price an order is sold at, read before the transaction.
        ''' </summary>
        Protected Friend Class OrderPrice
            ''' <summary>The package, add-on type or TLD sold.</summary>
            Public ItemId As Integer
            Public ItemName As String = String.Empty
            ''' <summary>The package type the item is of.</summary>
            Public PackageTypeId As Integer
            Public PGID As Integer
            ''' <summary>The billing cycle it is charged per (HB_tblBillingCycles).</summary>
            Public BillingCycleId As Integer
            Public SetupPrice As Double
            ''' <summary>One unit's price for one cycle, before discount.</summary>
            Public Price As Double
            Public Discount As Double
            ''' <summary>A reseller's own plan (bought from its parent company).</summary>
            Public IsResellerPackage As Boolean
            ''' <summary>The selling company's markup and commission on the item, in percent.</summary>
            Public Markup As Double
            Public Commission As Double
        End Class

        ''' <summary>
        ''' An order that cannot be placed as it is: the response code and the reason.
        ''' </summary>
        Protected Friend Class OrderRefusedException
            Inherits Exception

            Public ReadOnly Property Code As ResponseCodes

            Public Sub New(ByVal Code As ResponseCodes, ByVal Message As String)
                MyBase.New(Message)
                Me.Code = Code
            End Sub
        End Class

        Private ReadOnly _serviceName As String = "Hosting service"
        Private ReadOnly _isSaaS As Boolean

        ''' <summary>
        ''' An order whose service type HostingTypeId names (the serialisers make orders this way).
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' An order of a service type: its package type, its name in responses and whether it is a hosted
        ''' (SaaS) service that lives in a hosted organisation.
        ''' </summary>
        Protected Sub New(ByVal PackageTypeId As Integer, ByVal Name As String, ByVal SaaS As Boolean)
            HostingTypeId = PackageTypeId
            _serviceName = Name
            _isSaaS = SaaS
        End Sub

        ''' <summary>
        ''' The name of the service in responses, e.g. "Exchange Hosting".
        ''' </summary>
        Protected ReadOnly Property ServiceName As String
            Get
                Return _serviceName
            End Get
        End Property



        ''' <summary>
        ''' The units ordered.
        ''' </summary>
        Protected Overridable ReadOnly Property OrderedUnits As Integer
            Get
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' The order is of a hosted (SaaS) service that lives in a hosted organisation.
        ''' </summary>
        Protected ReadOnly Property IsSaaS As Boolean
            Get
                Return _isSaaS
            End Get
        End Property

        ''' <summary>
        ''' The price of the ordered package (CycleId: its PackagePriceId), which must be of the order's service
        ''' type, sold by the company and priced in the payment group.
        ''' </summary>
        Protected Overridable Function ReadPrice() As OrderPrice
            Dim price As New OrderPrice
            Using reader As SqlDataReader = DBCore.Billing.GetPackagePrice(CycleId, CompanyId)
                If Not reader.Read() OrElse CInt(reader("PackageId")) <> PackageId Then
                    Throw New OrderRefusedException(ResponseCodes.InvalidCycle, "Price " & CycleId & " is not a price of package " & PackageId & " the company sells.")
                End If
                price.ItemId = PackageId
                price.PGID = CInt(reader("PGID"))
                price.BillingCycleId = CInt(reader("CycleId"))
                price.SetupPrice = DBCore.Billing.ToDouble(reader("SetupPrice"))
                price.Price = DBCore.Billing.ToDouble(reader("Price"))
                price.Discount = DBCore.Billing.ToDouble(reader("PercentageDiscount"))
            End Using
            ReadPackage(price)
            Return price
        End Function

        ''' <summary>
        ''' What the price takes from the ordered package, which must be sold still and be of the order's service
        ''' type: its type, name, whether it is a reseller plan, and the company's markup and commission on it.
        ''' </summary>
        Protected Sub ReadPackage(ByVal Price As OrderPrice)
            Using reader As SqlDataReader = DBCore.Products.GetProduct(PackageId, CompanyId)
                reader.Read()
                If Not CBool(reader("IsActive")) Then Throw New OrderRefusedException(ResponseCodes.InvalidPackage, "Package " & PackageId & " is not sold any more.")
                price.PackageTypeId = CInt(reader("PackageTypeId"))
                price.ItemName = General.ToText(reader("PackageName"))
                price.IsResellerPackage = CBool(reader("IsResellerPackage"))
                price.Markup = DBCore.Billing.ToDouble(reader("Markup"))
                price.Commission = DBCore.Billing.ToDouble(reader("ComissioninPercentage"))
            End Using
            If price.PackageTypeId <> HostingTypeId Then
                Throw New OrderRefusedException(ResponseCodes.InvalidPackage, "Package " & PackageId & " is not a " & ServiceName & " package.")
            End If
        End Sub

        ''' <summary>
        ''' Records the account the order makes and sets HostingId; returns the item its invoice line bills (the
        ''' sold package).
        ''' </summary>
        Protected Overridable Function SaveAccount(ByVal Cmd As SqlCommand, ByVal Price As OrderPrice, ByVal EmployeeId As Integer) As Integer
            Dim soldPackageId As Integer = DBCore.Subscriptions.InsertSoldPackage(Cmd, PackageId, CustomerId, CompanyId, Price.PGID, Price.BillingCycleId, OrderedUnits,
                                                                                  CyclePrice(Price))
            HostingId = DBCore.Subscriptions.InsertSubscription(Cmd, HostingTypeId, soldPackageId, CustomerId, CompanyId, SubscriptionName, CInt(Status),
                                                                Price.IsResellerPackage, EmployeeId, Comments, SignUpDate)
            Return soldPackageId
        End Function

        ''' <summary>
        ''' Keeps what the service type needs besides the subscription, in the same transaction.
        ''' </summary>
        Protected Overridable Sub SaveServiceDetails(ByVal Cmd As SqlCommand, ByVal Price As OrderPrice)
        End Sub

#End Region

#Region "Subscribe"

        ''' <summary>
        ''' Subscribes the customer to the ordered service in one transaction: the subscription (pending until
        ''' the provisioning service has set it up), its invoice for the first cycle (with BillingOn False the
        ''' invoice and its line carry zero amounts), the reseller commission on it and the queued provisioning;
        ''' with SendInvoiceEmail the customer is e-mailed the invoice. AssociatedKey is the new HostingId. An
        ''' order that cannot be placed, or a failed step (everything is rolled back), gives a failed response.
        ''' </summary>
        Public Function SubscribeHosting(ByVal EmployeeId As Object, ByVal BillingOn As Object, ByVal SendInvoiceEmail As Object) As ResponseArguments
            Dim title As String = "Subscribe " & ServiceName
            Dim employee As Integer = General.ToInt(EmployeeId)
            Dim billing As Boolean = CBool(BillingOn)
            Dim price As OrderPrice
            Try
                CheckCustomer()
                price = ReadPrice()
                If PaymentGroupId > 0 AndAlso PaymentGroupId <> price.PGID Then
                    Throw New OrderRefusedException(ResponseCodes.InvalidGroupId, "The price is not one of payment group " & PaymentGroupId & ".")
                End If
                PaymentGroupId = price.PGID
                CheckOrder(price)
            Catch ex As OrderRefusedException
                Return New ResponseArguments(title, ex.Code, ex.Message, False)
            End Try
            If String.IsNullOrWhiteSpace(SubscriptionName) Then
                SetSubscriptionName(price.ItemName & If(String.IsNullOrWhiteSpace(DomainName), String.Empty, " for " & DomainName.Trim()))
            End If

            Dim invoiceId As Integer = 0
            Try
                General.InTransaction(
                    Sub(cmd)
                        Dim billedItem As Integer = SaveAccount(cmd, price, employee)
                        SaveServiceDetails(cmd, price)
                        If WHMCSHostingId > 0 Then DBCore.Subscriptions.InsertWHMCSToMPHosting(cmd, CompanyId, WHMCSHostingId, HostingId, HostingTypeId)
                        invoiceId = Bill(cmd, price, billedItem, employee, billing, CBool(SendInvoiceEmail))
                        DBCore.ServiceHosting.InsertServiceJob(cmd, CompanyId, CustomerId, HostingId, HostingTypeId, ProvisionAction, price.ItemId, price.BillingCycleId,
                                                               employee, Comments, ToXml(), 1)
                    End Sub)
            Catch ex As Exception
                HostingId = 0
                Return New ResponseArguments(title, ResponseCodes.OperationFailed, "The subscription was not made: " & ex.Message, False)
            End Try

            Dim message As String = SubscriptionName & " subscribed successfully (subscription " & HostingId & ", invoice " & invoiceId & ")."
            Dim extra As String = AfterSubscribe(employee)
            If Not String.IsNullOrEmpty(extra) Then message &= " " & extra
            If billing AndAlso CBool(SendInvoiceEmail) Then
                Try
                    Call New DBCore.SubscriptionEmails(CompanyId, CustomerId).SubscriptionCreatedEmail(SubscriptionName, invoiceId)
                Catch ex As Exception
                    message &= " The invoice e-mail was not sent: " & ex.Message
                End Try
            End If
            Return New ResponseArguments(title, ResponseCodes.ServiceAddedSuccessfully, message, True, CStr(HostingId))
        End Function

        ''' <summary>
        ''' Subscribes a hosted (SaaS) service as SubscribeHosting does and then, when the order names a new
        ''' organisation (OU with a name and no OrganizationId), makes the customer's hosted organisation for the
        ''' subscription on the directory servers. An existing organisation must be the customer's.
        ''' </summary>
        Public Function SubscribeSaaSHosting(ByVal EmployeeId As Object, ByVal BillingOn As Object, ByVal SendInvoiceEmail As Object) As ResponseArguments
            If Not IsSaaS Then
                Return New ResponseArguments("Subscribe " & ServiceName, ResponseCodes.OperationNotSupported, ServiceName & " is not a hosted (SaaS) service.", False)
            End If
            Return SubscribeHosting(EmployeeId, BillingOn, SendInvoiceEmail)
        End Function

        ''' <summary>
        ''' What the order type checks besides the price: the order is refused with OrderRefusedException.
        ''' </summary>
        Protected Overridable Sub CheckOrder(ByVal Price As OrderPrice)
            If IsSaaS AndAlso OU IsNot Nothing AndAlso OU.OrganizationId > 0 Then
                Dim owner As Object = General.ExecuteScalar(Nothing, "SELECT CustomerId FROM HB_tblHostedOrganizations WHERE HostedOrgId = @HostedOrgId",
                                                            General.Param("@HostedOrgId", OU.OrganizationId))
                If owner Is Nothing OrElse CInt(owner) <> CustomerId Then
                    Throw New OrderRefusedException(ResponseCodes.O365OrganizationNotFound, "Organisation " & OU.OrganizationId & " is not the customer's.")
                End If
            End If
        End Sub

        ''' <summary>
        ''' What follows a committed subscription; returns a note for the response, or empty. For a SaaS order
        ''' with a new organisation, the organisation is made on the directory servers.
        ''' </summary>
        Protected Overridable Function AfterSubscribe(ByVal EmployeeId As Integer) As String
            If Not IsSaaS OrElse OU Is Nothing OrElse OU.OrganizationId > 0 OrElse String.IsNullOrWhiteSpace(OU.OrganizationName) Then Return String.Empty
            Dim organisation As New SaaSHosting.OrganizationalUnitDetail With {
                .CustomerId = CustomerId, .OrganizationName = OU.OrganizationName, .SubscriptionId = HostingId, .PlanId = PackageId,
                .ServiceTypeId = HostingTypeId, .ADDomainId = OU.ADDomainId, .UPNSuffix = OU.UPNSuffix}
            Dim made As ResponseArguments
            Try
                made = SaaSHosting.OrganizationalUnitDetail.CreateOrganizationalUnit(organisation)
            Catch ex As Exception
                Return "The organisation was not made: " & ex.Message
            End Try
            If Not made.ResponseStatus Then Return "The organisation was not made: " & made.ResponseMessage
            OU.OrganizationId = CInt(made.AssociatedKey)
            Return made.ResponseMessage
        End Function

        ''' <summary>
        ''' The order must name its domain (a valid domain name).
        ''' </summary>
        Protected Sub RequireDomainName()
            If String.IsNullOrWhiteSpace(DomainName) OrElse Not Text.RegularExpressions.Regex.IsMatch(DomainName.Trim(), "^[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)+$") Then
                Throw New OrderRefusedException(ResponseCodes.DomainNameNotFound, "The order names no valid domain.")
            End If
        End Sub

        ''' <summary>
        ''' The customer must be one of the company's.
        ''' </summary>
        Private Sub CheckCustomer()
            Using reader As SqlDataReader = DBCore.Clients.GetCustomer(CustomerId, CompanyId)
                If Not reader.HasRows Then
                    Throw New OrderRefusedException(ResponseCodes.CustomerIdsNotValid, "Customer " & CustomerId & " is not a customer of the company.")
                End If
            End Using
        End Sub

        ''' <summary>
        ''' One unit's price for one cycle after discount.
        ''' </summary>
        Protected Shared Function CyclePrice(ByVal Price As OrderPrice) As Double
            Return Utility.Utility.RoundTo2(Price.Price - Price.Price * Price.Discount / 100)
        End Function

        ''' <summary>
        ''' Raises the invoice of the first cycle from SignUpDate (set-up fee included, tax added) with one line
        ''' for the account, the reseller commission on it, applies the customer's credit and returns the
        ''' invoice's id. With BillingOn False the amounts are 0 (the line still records the units, the period
        ''' and the price the units would cost).
        ''' </summary>
        Private Function Bill(ByVal Cmd As SqlCommand, ByVal Price As OrderPrice, ByVal BilledItem As Integer, ByVal EmployeeId As Integer,
                              ByVal BillingOn As Boolean, ByVal SendEmail As Boolean) As Integer
            Dim period() As String = Utility.Utility.ProratedBill(Price.BillingCycleId, Price.SetupPrice, Price.Price, Price.Discount, 0, SignUpDate, False)
            Dim fromDate As Date = CDate(period(0))
            Dim toDate As Date = CDate(period(1))
            Dim unitPrice As Double = CyclePrice(Price)
            Dim units As Integer = OrderedUnits
            Dim net As Double = Utility.Utility.RoundTo2(unitPrice * units + Price.SetupPrice)
            Dim tax As New DBCore.Taxation(0, CustomerId, CompanyId)
            Dim amount As Double = If(BillingOn, Utility.Utility.RoundTo2(net + tax.CalculateTax(net)), 0)
            Dim shown As Func(Of Double, Double) = Function(value) If(BillingOn, value, 0)

            Dim invoiceId As String = DBCore.Billing.InsertInvoice(Cmd, CompanyId, CustomerId, NewOrderInvoiceType, amount, tax.Type, tax.Rate, Date.Today, "0", SendEmail,
                                                                   Price.PGID, Comments, EmployeeId, True, tax.T2Type, tax.T2Rate, fromDate, False)
            DBCore.Billing.InsertInvoice_Log(Cmd, invoiceId, CompanyId, amount, "0", EmployeeId, "New subscription " & HostingId & ". " & Comments)
            Dim lineId As String = DBCore.Billing.InsertInvoiceDetail(Cmd, invoiceId, CompanyId, HostingId, HostingTypeId, BilledItem, shown(Price.SetupPrice),
                                                                      shown(unitPrice), Price.Discount, shown(unitPrice), shown(unitPrice), fromDate, toDate, False,
                                                                      Price.BillingCycleId, Price.SetupPrice > 0, 0, True, Price.Price, Price.Discount, unitPrice, unitPrice, units)
            DBCore.Billing.InsertInvoiceDetail_Log(Cmd, lineId, shown(unitPrice), Comments, EmployeeId, False)
            DBCore.Billing.UpdateInvoiceDetailArchive(Cmd, lineId, CompanyId)

            If BillingOn AndAlso (Price.Markup > 0 OrElse Price.Commission > 0) Then
                Dim isResellerType As Boolean
                Using company As SqlDataReader = DBCore.SystemSettings.GetCompany(Cmd, CompanyId)
                    company.Read()
                    isResellerType = CBool(company("ResellerType"))
                End Using
                If Not isResellerType Then
                    ' The markup sits inside the price; the commission is a share of what is left.
                    Dim recurring As Double = unitPrice * units
                    Dim markup As Double = Utility.Utility.RoundTo2(recurring * Price.Markup / (100 + Price.Markup))
                    Dim commission As Double = Utility.Utility.RoundTo2((recurring - markup) * Price.Commission / 100)
                    Dim commissionId As String = DBCore.Billing.InsertResellerComission(Cmd, invoiceId, CompanyId, DBCore.Constants.CommissionStatus.Pending,
                                                                                        markup + commission, Date.Now, Comments, Price.PGID)
                    DBCore.Billing.InsertResellerComissionDetail(Cmd, commissionId, lineId, recurring, Price.Commission, Price.Markup, markup + commission, Comments, units)
                End If
            End If
            DBCore.Billing.ApplyBalanceOnInvoicesOfCustomer(Cmd, CustomerId, EmployeeId, CompanyId)
            DBCore.Billing.ProcessResellerCommmission(Cmd)
            Return CInt(invoiceId)
        End Function

        ''' <summary>
        ''' The order as placed, as XML, for the provisioning service.
        ''' </summary>
        Private Function ToXml() As String
            Using writer As New StringWriter()
                Call New XmlSerializer(Me.GetType()).Serialize(writer, Me)
                Return writer.ToString()
            End Using
        End Function

        ''' <summary>
        ''' Subscribes a customer of the company to several services, each in its own transaction as
        ''' SubscribeHosting (or SubscribeSaaSHosting) does, in the payment group given: one response a request,
        ''' in their order. A request that is Nothing gets a failed response.
        ''' </summary>
        Public Shared Function SubscribeMultiple(ByVal HostingRequests() As ServiceHostingBase, ByVal EmployeeId As Object, ByVal CustomerId As Integer,
                                                 ByVal CompanyId As Object, ByVal PaymentGroupId As Integer, ByVal BillingOn As Object,
                                                 ByVal SendInvoiceEmail As Object) As List(Of ResponseArguments)
            Dim responses As New List(Of ResponseArguments)
            If HostingRequests Is Nothing Then Return responses
            For Each request As ServiceHostingBase In HostingRequests
                If request Is Nothing Then
                    responses.Add(New ResponseArguments("Subscribe multiple services", ResponseCodes.MissingParameter, "An empty request.", False))
                    Continue For
                End If
                request.CustomerId = CustomerId
                request.CompanyId = General.ToInt(CompanyId)
                request.PaymentGroupId = PaymentGroupId
                If request.SalesAgentId = 0 Then request.SalesAgentId = General.ToInt(EmployeeId)
                responses.Add(If(request.IsSaaS, request.SubscribeSaaSHosting(EmployeeId, BillingOn, SendInvoiceEmail),
                                                 request.SubscribeHosting(EmployeeId, BillingOn, SendInvoiceEmail)))
            Next
            Return responses
        End Function

#End Region

#Region "Status"

        ''' <summary>
        ''' UpdateServiceStatus for an add-on sold by the company (service type 15, HostingId its SoldAddOnId): only the
        ''' cancelling actions apply (CancelByProvider also sets its status); the add-on is marked cancelled, its notes
        ''' say why and the cancellation is queued for the provisioning service. AssociatedKey is the queue entry.
        ''' </summary>
        Private Shared Function UpdateSoldAddOnStatus(ByVal CompanyId As Integer, ByVal SoldAddOnId As Integer, ByVal Action As Constants.ServiceActions,
                                                      ByVal EmployeeId As Integer, ByVal Comments As String) As ResponseArguments
            Dim title As String = Action.ToString() & " add-on"
            Dim cancelled As Boolean, status As Integer
            Using reader As SqlDataReader = DBCore.AddOns.GetSoldAddOn(SoldAddOnId)
                If Not reader.Read() OrElse CInt(reader("CompanyId")) <> CompanyId Then
                    Return New ResponseArguments(title, ResponseCodes.InvalidServiceId, "Add-on " & SoldAddOnId & " is not an add-on the company sold.", False)
                End If
                cancelled = CBool(reader("IsCancelled"))
                status = CInt(reader("Status"))
            End Using
            If Action = Constants.ServiceActions.Suspend OrElse Action = Constants.ServiceActions.UnSuspend Then
                Return New ResponseArguments(title, ResponseCodes.OperationNotSupported, "An add-on is not suspended on its own.", False)
            End If
            If cancelled Then Return New ResponseArguments(title, ResponseCodes.NoChangesToApply, "Add-on " & SoldAddOnId & " is cancelled already.", False)
            If Action = Constants.ServiceActions.CancelByProvider Then status = CInt(Constants.ServiceStatus.CancelByProvider)
            Dim queueId As String = String.Empty
            Try
                General.InTransaction(
                    Sub(cmd)
                        DBCore.AddOns.UpdateSoldAddOnState(cmd, SoldAddOnId, True, status)
                        DBCore.AddOns.InsertAddOnNotes(cmd, SoldAddOnId, Action.ToString() & ": " & If(Comments, String.Empty), EmployeeId)
                        queueId = DBCore.Billing.InsertInServiceQueue(cmd, 0, CompanyId, DBCore.Billing.AddOnPackageTypeId, SoldAddOnId, 1, EmployeeId, Comments, CInt(Action), True)
                    End Sub)
            Catch ex As Exception
                Return New ResponseArguments(title, ResponseCodes.OperationFailed, "The add-on's state was not changed: " & ex.Message, False)
            End Try
            Return New ResponseArguments(title, ResponseCodes.Success, "Add-on " & SoldAddOnId & ": " & Action.ToString() & " queued as task " & queueId & ".", True, queueId)
        End Function

        ''' <summary>
        ''' Changes the state of one of the company's subscriptions of the service type in one transaction:
        ''' Suspend and UnSuspend suspend and resume it; Cancel, Cancelled, CancelByProvider and Terminate cancel
        ''' it (CancelByProvider also sets its status), with CreditToAccount crediting the customer the unused
        ''' days of its current billing; the action is queued for the provisioning service to carry out on the
        ''' servers and the customer is e-mailed. AssociatedKey is the queue entry. Service type 15 is a sold add-on
        ''' (UpdateSoldAddOnStatus).
        ''' </summary>
        Public Shared Function UpdateServiceStatus(ByVal CompanyId As Object, ByVal HostingId As Integer, ByVal ServiceTypeId As Integer,
                                                   ByVal Action As Constants.ServiceActions, ByVal EmployeeId As Object, ByVal Comments As String,
                                                   ByVal CreditToAccount As Boolean) As ResponseArguments
            Dim title As String = Action.ToString() & " subscription"
            Dim company As Integer = General.ToInt(CompanyId)
            Dim employee As Integer = General.ToInt(EmployeeId)
            If ServiceTypeId = DBCore.Billing.AddOnPackageTypeId Then Return UpdateSoldAddOnStatus(company, HostingId, Action, employee, Comments)
            Dim customer As Integer, name As String, suspended As Boolean, cancelled As Boolean, status As Integer
            Using reader As SqlDataReader = DBCore.Subscriptions.GetCompanySubscription(Nothing, company, HostingId, ServiceTypeId)
                If Not reader.Read() Then
                    Return New ResponseArguments(title, ResponseCodes.InvalidServiceId, "Subscription " & HostingId & " is not a subscription of the company of service type " & ServiceTypeId & ".", False)
                End If
                customer = CInt(reader("CustomerId"))
                name = General.ToText(reader("SubscriptionName"))
                suspended = CBool(reader("IsSuspended"))
                cancelled = CBool(reader("IsCancelled"))
                status = CInt(reader("Status"))
            End Using

            Dim cancelling As Boolean = False
            Select Case Action
                Case Constants.ServiceActions.Suspend, Constants.ServiceActions.UnSuspend
                    If cancelled Then Return New ResponseArguments(title, ResponseCodes.OperationNotAllowed, "Subscription " & HostingId & " is cancelled.", False)
                    Dim suspend As Boolean = Action = Constants.ServiceActions.Suspend
                    If suspended = suspend Then Return New ResponseArguments(title, ResponseCodes.NoChangesToApply, "Subscription " & HostingId & " is " & If(suspend, "suspended", "active") & " already.", False)
                    suspended = suspend
                Case Else
                    If cancelled Then Return New ResponseArguments(title, ResponseCodes.NoChangesToApply, "Subscription " & HostingId & " is cancelled already.", False)
                    cancelled = True
                    cancelling = True
                    If Action = Constants.ServiceActions.CancelByProvider Then status = CInt(Constants.ServiceStatus.CancelByProvider)
            End Select

            ' The unused days of the current billing, read before the transaction.
            Dim creditLine As Integer = 0, creditInvoice As Integer = 0, credit As Double = 0
            If cancelling AndAlso CreditToAccount Then
                Using line As SqlDataReader = DBCore.Billing.GetCurrentInvoiceDetail(ServiceTypeId, HostingId)
                    If line.Read() AndAlso CInt(line("CycleId")) <> 18 AndAlso Not IsDBNull(line("InvoicedToDate")) Then
                        Dim fromDate As Date = CDate(line("InvoicedFromDate")).Date
                        Dim daysLeft As Integer = Math.Max(0, CDate(line("InvoicedToDate")).Date.Subtract(Date.Today).Days)
                        Dim lineTotal As Double = DBCore.Billing.ToDouble(line("TotalAmount")) * CInt(line("Quantity")) * General.ToInt(line("CycleQuantity"), 1)
                        credit = Utility.Utility.RoundTo2(daysLeft * Utility.Utility.GetPricePerDay(CInt(line("CycleId")), lineTotal, fromDate))
                        creditLine = CInt(line("Id"))
                        creditInvoice = CInt(line("InvoiceId"))
                    End If
                End Using
            End If

            Dim queueId As String = String.Empty
            Try
                General.InTransaction(
                    Sub(cmd)
                        DBCore.Subscriptions.UpdateSubscriptionState(cmd, HostingId, suspended, cancelled, status, Comments)
                        If creditLine > 0 Then
                            DBCore.Billing.CancelInvoiceItem(cmd, creditInvoice, company, creditLine, Comments, employee, customer, credit, credit > 0)
                            DBCore.Billing.ApplyBalanceOnInvoicesOfCustomer(cmd, customer, employee, company)
                        End If
                        queueId = DBCore.Billing.InsertInServiceQueue(cmd, 0, company, ServiceTypeId, HostingId, 1, employee, Comments, CInt(Action), True)
                    End Sub)
            Catch ex As Exception
                Return New ResponseArguments(title, ResponseCodes.OperationFailed, "The subscription's state was not changed: " & ex.Message, False)
            End Try

            Dim message As String = "Subscription " & HostingId & ": " & Action.ToString() & " queued as task " & queueId & "."
            If credit > 0 Then message &= " Credit given: " & credit.ToString("0.00", Globalization.CultureInfo.InvariantCulture) & "."
            Try
                Call New DBCore.SubscriptionEmails(company, customer).SubscriptionStatusEmail(name, Action.ToString(), Comments)
            Catch ex As Exception
                message &= " The customer was not e-mailed: " & ex.Message
            End Try
            Return New ResponseArguments(title, ResponseCodes.Success, message, True, queueId)
        End Function

#End Region

    End Class

End Namespace
