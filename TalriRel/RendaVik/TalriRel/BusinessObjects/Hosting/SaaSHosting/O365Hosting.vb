Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' An order of Microsoft 365 (CSP) services for a customer's tenant (service type 21): the package and the
    ''' offers with their quantities, and the Microsoft Customer Agreement the customer accepted. In a shopping
    ''' cart the order is one item, kept as its XML (Cart), told apart from the other items by its CartId.
    ''' Subscribing keeps the tenant (HB_tblO365Hosting: the package's partner profile, market and culture);
    ''' the offers go to the provisioning service with the order.
    ''' </summary>
    <Serializable()>
    Partial Public Class O365Hosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The item's id in the shopping cart ("Property_CartId" of the other order items).
        ''' </summary>
        Public Property CartId As String = String.Empty

        ''' <summary>
        ''' The offers ordered, each with its quantity; add-on offers name their parent offer.
        ''' </summary>
        Public Property O365SubscriptionsList As New List(Of O365Subscription)

        ''' <summary>
        ''' The template of the Microsoft Customer Agreement the customer accepted; needed when the package is
        ''' sold through a CSP partner profile to a customer (not a reseller's own plan).
        ''' </summary>
        Public Property MSAgreementTemplateId As String = String.Empty

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.Office365), "Microsoft 365", True)
        End Sub

        ''' <summary>
        ''' The customer's acceptance of the Microsoft Customer Agreement, where the package's partner profile
        ''' sells to the customer.
        ''' </summary>
        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            MyBase.CheckOrder(Price)
            If Not Price.IsResellerPackage AndAlso PackageProfile().PartnerProfileId > 0 AndAlso String.IsNullOrWhiteSpace(MSAgreementTemplateId) Then
                Throw New OrderRefusedException(ResponseCodes.RequiredField, "The customer has not accepted the Microsoft Customer Agreement (MSAgreementTemplateId).")
            End If
        End Sub

        ''' <summary>
        ''' Keeps the tenant: the package's partner profile, its market and the culture of its offers.
        ''' </summary>
        Protected Overrides Sub SaveServiceDetails(ByVal Cmd As SqlCommand, ByVal Price As OrderPrice)
            Dim profile = PackageProfile()
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblO365Hosting (SubscriptionId, PartnerProfileId, CountryId, LocaleId, MSAgreementTemplateId, CreatedDate) " &
                "VALUES (@SubscriptionId, @PartnerProfileId, @CountryId, ISNULL((SELECT Culture FROM HB_tblLocales WHERE LocaleId = @LocaleId), N''), @MSAgreementTemplateId, GETDATE())",
                General.Param("@SubscriptionId", HostingId),
                General.Param("@PartnerProfileId", profile.PartnerProfileId),
                General.Param("@CountryId", profile.CountryId),
                General.Param("@LocaleId", profile.LocaleId),
                General.Param("@MSAgreementTemplateId", If(MSAgreementTemplateId, String.Empty).Trim()))
        End Sub

        ''' <summary>
        ''' The package's CSP partner profile, market and offer culture.
        ''' </summary>
        Private Function PackageProfile() As (PartnerProfileId As Integer, CountryId As Integer, LocaleId As Integer)
            Using reader As SqlDataReader = DBCore.Products.GetProduct(PackageId, CompanyId)
                reader.Read()
                Return (General.ToInt(reader("PartnerProfileID")), General.ToInt(reader("CountryID")), General.ToInt(reader("LocaleID")))
            End Using
        End Function

    End Class

End Namespace
