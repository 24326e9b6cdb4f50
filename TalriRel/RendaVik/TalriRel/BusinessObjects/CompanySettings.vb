Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' What a company may sell and how it bills, as the API and the subscription web methods see it:
    ''' billing on/off, whether invoices are e-mailed, and one switch per service. Built from the
    ''' company's settings row (DBCore.SystemSettings.GetCompanySettingsRow). For a reseller (any
    ''' company but "1") a switch is on only when it is also on in the settings of company "1", so a
    ''' reseller cannot offer what the panel administrator turned off; and WHMCS billing, when
    ''' enabled, replaces the panel's own billing, so billing then counts as off.
    ''' Returned by a web method, so it has public read/write properties and a parameterless
    ''' constructor.
    ''' </summary>
    <Serializable()>
    Public Class CompanySettings

#Region "Properties"
        ''' <summary>
        ''' The panel's own billing is on (and WHMCS billing is not): subscriptions are invoiced.
        ''' </summary>
        Public Property IsBillingOn As Boolean

        ''' <summary>
        ''' Invoices raised for new subscriptions are e-mailed to the customer.
        ''' </summary>
        Public Property SendBillingInvoiceEmail As Boolean

        Public Property IsCrmExtensionEnabled As Boolean

        ''' <summary>
        ''' Domain registration and transfer (domain registrars) may be sold.
        ''' </summary>
        Public Property IsDomainHostingEnabled As Boolean

        Public Property IsExchangeExtensionEnabled As Boolean

        ''' <summary>
        ''' Skype for Business (Lync) may be sold.
        ''' </summary>
        Public Property IsLyncExtensionEnabled As Boolean

        ''' <summary>
        ''' Non-hosting (miscellaneous) products may be sold.
        ''' </summary>
        Public Property IsMiscProductEnabled As Boolean

        ''' <summary>
        ''' Office 365 (CSP) may be sold.
        ''' </summary>
        Public Property IsO365HostingEnabled As Boolean

        Public Property IsSharepointExtensionEnabled As Boolean

        ''' <summary>
        ''' SSL certificates (SSL vendors) may be sold.
        ''' </summary>
        Public Property IsSSLEnabled As Boolean

        ''' <summary>
        ''' Virtual private servers (Hyper-V and the other virtualisation platforms) may be sold.
        ''' </summary>
        Public Property IsVpsExtensionEnabled As Boolean

        ''' <summary>
        ''' Shared web hosting may be sold.
        ''' </summary>
        Public Property IsWebHostingEnabled As Boolean
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The settings of this company.
        ''' </summary>
        Public Shared Function GetCompanySettings(ByVal CompanyId As Integer) As CompanySettings
            Dim own As DataRow = GetSettingsRow(CompanyId)
            Dim provider As DataRow = If(CompanyId = 1, own, GetSettingsRow(1))
            ' A service switch is on when it is on for the company and for the provider.
            Dim switchOn As Func(Of String, Boolean) = Function(column) Flag(own, column) AndAlso Flag(provider, column)

            Return New CompanySettings With {
                .IsBillingOn = Flag(own, "BillingOn") AndAlso Not Flag(own, "WHMCSEnabled"),
                .SendBillingInvoiceEmail = Flag(own, "BillingSendInvEmail"),
                .IsCrmExtensionEnabled = switchOn("CRMEnabled"),
                .IsDomainHostingEnabled = switchOn("DomainRegistrarsEnabled"),
                .IsExchangeExtensionEnabled = switchOn("ExchangeEnabled"),
                .IsLyncExtensionEnabled = switchOn("LyncEnabled"),
                .IsMiscProductEnabled = switchOn("MiscProductEnabled"),
                .IsO365HostingEnabled = switchOn("Office365Enabled"),
                .IsSharepointExtensionEnabled = switchOn("SharepointEnabled"),
                .IsSSLEnabled = switchOn("SSLVendorsEnabled"),
                .IsVpsExtensionEnabled = switchOn("VPSEnabled"),
                .IsWebHostingEnabled = switchOn("WebHostingEnabled")}
        End Function

        ''' <summary>
        ''' The service types this company may sell, each as its name and its service type id (the
        ''' ServiceTypeId the plan web methods take), in the order of the plan checks.
        ''' </summary>
        Public Shared Function GetAvailableServices(ByVal CompanyId As Integer) As List(Of EnumIntegerExtension)
            Dim settings As CompanySettings = GetCompanySettings(CompanyId)
            Dim services As (Enabled As Boolean, Name As String, Type As Hosting.Constants.ServiceTypes)() = {
                (settings.IsCrmExtensionEnabled, NameOf(Hosting.Constants.ServiceTypes.CRM), Hosting.Constants.ServiceTypes.CRM),
                (settings.IsDomainHostingEnabled, NameOf(Hosting.Constants.ServiceTypes.DomainHosting), Hosting.Constants.ServiceTypes.DomainHosting),
                (settings.IsExchangeExtensionEnabled, NameOf(Hosting.Constants.ServiceTypes.Exchange), Hosting.Constants.ServiceTypes.Exchange),
                (settings.IsLyncExtensionEnabled, NameOf(Hosting.Constants.ServiceTypes.Skype4B), Hosting.Constants.ServiceTypes.Skype4B),
                (settings.IsMiscProductEnabled, NameOf(Hosting.Constants.ServiceTypes.MiscProducts), Hosting.Constants.ServiceTypes.MiscProducts),
                (settings.IsWebHostingEnabled, NameOf(Hosting.Constants.ServiceTypes.SharedHosting), Hosting.Constants.ServiceTypes.SharedHosting),
                (settings.IsSharepointExtensionEnabled, NameOf(Hosting.Constants.ServiceTypes.Sharepoint), Hosting.Constants.ServiceTypes.Sharepoint),
                (settings.IsSSLEnabled, NameOf(Hosting.Constants.ServiceTypes.SSL), Hosting.Constants.ServiceTypes.SSL),
                (settings.IsVpsExtensionEnabled, NameOf(Hosting.Constants.ServiceTypes.VPS), Hosting.Constants.ServiceTypes.VPS),
                (settings.IsO365HostingEnabled, NameOf(Hosting.Constants.ServiceTypes.O365CSP), Hosting.Constants.ServiceTypes.O365CSP)}

            Return services.Where(Function(s) s.Enabled).Select(Function(s) New EnumIntegerExtension(s.Name, s.Type)).ToList()
        End Function
#End Region

#Region "Helpers"
        ''' <summary>
        ''' The company's settings row; a company without one throws ("No record found").
        ''' </summary>
        Private Shared Function GetSettingsRow(ByVal CompanyId As Integer) As DataRow
            Return DBCore.SystemSettings.GetCompanySettingsRow(CompanyId)
        End Function

        ''' <summary>
        ''' A BIT column of the settings row.
        ''' </summary>
        Private Shared Function Flag(ByVal row As DataRow, ByVal column As String) As Boolean
            Return Convert.ToBoolean(row(column))
        End Function
#End Region

    End Class

End Namespace
