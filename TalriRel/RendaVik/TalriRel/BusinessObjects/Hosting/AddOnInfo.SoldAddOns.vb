Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An add-on as sold on a subscription: the sale (HB_tblSoldAddOns) beside the add-on type.
    ''' </summary>
    Partial Public Class AddOnInfo

#Region "Sold add-on"
        ''' <summary>
        ''' The sold add-on (HB_tblSoldAddOns.SoldAddOnId); 0 for an add-on of the catalogue.
        ''' </summary>
        Public Property SoldAddOnId As Integer

        ''' <summary>
        ''' The subscription it is sold on.
        ''' </summary>
        Public Property SubscriptionId As Integer

        ''' <summary>
        ''' The units sold, one unit's price per billing cycle, the billing cycle and the payment group.
        ''' </summary>
        Public Property Quantity As Integer
        Public Property Price As Double
        Public Property BillingCycleId As Integer
        Public Property PaymentGroupId As Integer

        ''' <summary>
        ''' Its status (Constants.ServiceStatus value) and whether it is cancelled.
        ''' </summary>
        Public Property Status As Integer
        Public Property IsCancelled As Boolean

        Public Property SoldDate As Date
#End Region

    End Class

End Namespace
