Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a domain name (service type 10): DomainName registered (or transferred in, OrderType) for the
    ''' registration period of the TLD price CycleId. The subscription's sold package records the TLD; the
    ''' registrar is asked through the provisioning service.
    ''' </summary>
    <Serializable()>
    Public Class DomainNameService
        Inherits ServiceHostingBase

        ''' <summary>
        ''' A registration or a transfer (which adds the TLD's transfer price).
        ''' </summary>
        Public Property OrderType As Constants.DomainOrderTypes = Constants.DomainOrderTypes.Registration

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.DomainNames), "Domain Name", False)
        End Sub

        ''' <summary>
        ''' The TLD price CycleId, of the domain name's TLD, which the company sells; PackageId becomes the TLD.
        ''' </summary>
        Protected Overrides Function ReadPrice() As OrderPrice
            RequireDomainName()
            Dim price As New OrderPrice With {.PackageTypeId = HostingTypeId}
            Using reader As SqlDataReader = DBCore.Domain.GetTLDPrice(CycleId, CompanyId)
                If Not reader.Read() Then Throw New OrderRefusedException(ResponseCodes.InvalidCycle, "Price " & CycleId & " is not a TLD price the company sells.")
                Dim tld As String = General.ToText(reader("TLD")).Trim().TrimStart("."c).ToLowerInvariant()
                If Not DomainName.Trim().ToLowerInvariant().EndsWith("." & tld) Then
                    Throw New OrderRefusedException(ResponseCodes.InvalidInput, DomainName & " is not a ." & tld & " domain.")
                End If
                price.ItemId = CInt(reader("TLDID"))
                price.ItemName = DomainName.Trim().ToLowerInvariant()
                price.PGID = CInt(reader("PGID"))
                price.BillingCycleId = CInt(reader("BillingCycleId"))
                price.Price = DBCore.Billing.ToDouble(reader("Price")) +
                              If(OrderType = Constants.DomainOrderTypes.Transfer, DBCore.Billing.ToDouble(reader("TransferPrice")), 0)
                price.Discount = DBCore.Billing.ToDouble(reader("Discount"))
            End Using
            If price.BillingCycleId = 0 Then Throw New OrderRefusedException(ResponseCodes.InvalidCycle, "Price " & CycleId & " has no registration period the panel bills.")
            PackageId = price.ItemId
            SetSubscriptionName(price.ItemName)
            Return price
        End Function

    End Class

End Namespace
