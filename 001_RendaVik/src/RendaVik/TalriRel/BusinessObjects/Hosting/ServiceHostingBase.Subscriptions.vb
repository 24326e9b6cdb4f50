Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a hosted service for a customer (a subscription to be), as the web methods and the
    ''' shopping cart hand it over: who orders what (company, customer, package, billing cycle, payment
    ''' group), how it is named and its state once subscribed (HostingId).
    ''' </summary>
    Partial Public Class ServiceHostingBase

#Region "Order"

        ''' <summary>
        ''' The subscription (HB_tblSubscriptions.Id) once subscribed; 0 before.
        ''' </summary>
        Public Property HostingId As Integer

        ''' <summary>
        ''' The company that sells the service (the web methods set the caller's company).
        ''' </summary>
        Public Property CompanyId As Integer

        ''' <summary>
        ''' The customer the service is sold to.
        ''' </summary>
        Public Property CustomerId As Integer

        ''' <summary>
        ''' The package (plan) ordered.
        ''' </summary>
        Public Property PackageId As Integer

        ''' <summary>
        ''' The package price ordered (HB_tblPackagePrices.PackagePriceId: the billing cycle the cycle pickers offer).
        ''' </summary>
        Public Property CycleId As Integer

        ''' <summary>
        ''' The payment group (currency) the service is billed in.
        ''' </summary>
        Public Property PaymentGroupId As Integer

        ''' <summary>
        ''' The employee credited with the sale (the web methods set the caller's employee).
        ''' </summary>
        Public Property SalesAgentId As Integer

        ''' <summary>
        ''' The service type (Constants.ServiceTypes value) the order is of.
        ''' </summary>
        Public Property HostingTypeId As Integer

        ''' <summary>
        ''' The domain the service is for, when it has one.
        ''' </summary>
        Public Property DomainName As String = String.Empty

        ''' <summary>
        ''' The subscription's name; empty until SetSubscriptionName or the subscription names it
        ''' after its package and domain.
        ''' </summary>
        Public Property SubscriptionName As String = String.Empty

        ''' <summary>
        ''' The order's comments, kept with the subscription.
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
        ''' The order comes with add-ons of its own.
        ''' </summary>
        Public Property HasAddOns As Boolean

        ''' <summary>
        ''' The WHMCS user the order came from (0: not from WHMCS).
        ''' </summary>
        Public Property WHMCS_UserId As Integer

        ''' <summary>
        ''' The WHMCS service the order came from (0: not from WHMCS).
        ''' </summary>
        Public Property WHMCSHostingId As Integer

        ''' <summary>
        ''' Names the subscription.
        ''' </summary>
        Public Sub SetSubscriptionName(ByVal Name As String)
            SubscriptionName = If(Name, String.Empty).Trim()
        End Sub

#End Region

    End Class

End Namespace
