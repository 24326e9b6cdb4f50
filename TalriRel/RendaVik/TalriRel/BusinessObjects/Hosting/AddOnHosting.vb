Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of an add-on (AddOnId, the add-on type) on one of the customer's subscriptions
    ''' (LinkedSubscriptionId of service type LinkedServiceType), AddOnQuantity units at the add-on price CycleId
    ''' (its AddOnPriceId). Subscribing sells the add-on (HB_tblSoldAddOns; HostingId becomes the SoldAddOnId),
    ''' bills it on an invoice line of package type 15 and queues its provisioning.
    ''' </summary>
    <Serializable()>
    Public Class AddOnHosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The add-on type ordered.
        ''' </summary>
        Public Property AddOnId As Integer

        ''' <summary>
        ''' The units ordered (at least 1).
        ''' </summary>
        Public Property AddOnQuantity As Integer = 1

        ''' <summary>
        ''' The customer's subscription the add-on is sold on.
        ''' </summary>
        Public Property LinkedSubscriptionId As Integer

        ''' <summary>
        ''' The service type of that subscription (the add-on type's).
        ''' </summary>
        Public Property LinkedServiceType As Integer

        Public Sub New()
            MyBase.New(DBCore.Billing.AddOnPackageTypeId, "Add-on", False)
        End Sub

        Protected Overrides ReadOnly Property OrderedUnits As Integer
            Get
                Return AddOnQuantity
            End Get
        End Property

        ''' <summary>
        ''' The add-on price (CycleId: its AddOnPriceId) of the ordered add-on type, which the company sells for
        ''' the linked subscription's service type.
        ''' </summary>
        Protected Overrides Function ReadPrice() As OrderPrice
            Dim price As New OrderPrice With {.ItemId = AddOnId, .PackageTypeId = DBCore.Billing.AddOnPackageTypeId}
            Dim addOnServiceType As Integer
            Using reader As SqlDataReader = DBCore.AddOns.GetAddOnPrice(CycleId, CompanyId)
                If Not reader.Read() OrElse CInt(reader("AddOnTypeId")) <> AddOnId Then
                    Throw New OrderRefusedException(ResponseCodes.InvalidCycle, "Price " & CycleId & " is not a price of add-on " & AddOnId & " the company sells.")
                End If
                price.ItemName = General.ToText(reader("AddOnTypeName"))
                price.PGID = CInt(reader("PGID"))
                price.BillingCycleId = CInt(reader("CycleId"))
                price.SetupPrice = DBCore.Billing.ToDouble(reader("SetupPrice"))
                price.Price = DBCore.Billing.ToDouble(reader("Price"))
                addOnServiceType = CInt(reader("PackageTypeId"))
            End Using
            If addOnServiceType <> LinkedServiceType Then
                Throw New OrderRefusedException(ResponseCodes.InvalidServiceId, "Add-on " & AddOnId & " is not sold with service type " & LinkedServiceType & ".")
            End If
            Using reader As SqlDataReader = DBCore.AddOns.GetAddonType(AddOnId, CompanyId)
                reader.Read()
                price.Markup = DBCore.Billing.ToDouble(reader("Markup"))
                price.Commission = DBCore.Billing.ToDouble(reader("ComissioninPercentage"))
            End Using
            Return price
        End Function

        ''' <summary>
        ''' At least one unit, on a subscription of the customer that is not cancelled.
        ''' </summary>
        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            If AddOnQuantity < 1 Then Throw New OrderRefusedException(ResponseCodes.OutOfRange, "At least one unit of the add-on is ordered.")
            Using reader As SqlDataReader = DBCore.Subscriptions.GetCompanySubscription(Nothing, CompanyId, LinkedSubscriptionId, LinkedServiceType)
                If Not reader.Read() OrElse CInt(reader("CustomerId")) <> CustomerId OrElse CBool(reader("IsCancelled")) Then
                    Throw New OrderRefusedException(ResponseCodes.InvalidServiceId, "Subscription " & LinkedSubscriptionId & " is not an active subscription of the customer.")
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Sells the add-on on the linked subscription; its invoice line bills the add-on type.
        ''' </summary>
        Protected Overrides Function SaveAccount(ByVal Cmd As SqlCommand, ByVal Price As OrderPrice, ByVal EmployeeId As Integer) As Integer
            HostingId = DBCore.AddOns.InsertSoldAddOn(Cmd, AddOnId, LinkedSubscriptionId, CustomerId, CompanyId, Price.PGID, Price.BillingCycleId, AddOnQuantity, CyclePrice(Price))
            DBCore.AddOns.InsertAddOnNotes(Cmd, HostingId, "Sold: " & AddOnQuantity & " unit(s). " & Comments, EmployeeId)
            Return AddOnId
        End Function

    End Class

End Namespace
