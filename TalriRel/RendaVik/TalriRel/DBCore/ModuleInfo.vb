Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The optional features a company has switched on, read from its settings row
    ''' (HB_tblCompanySettings). The hosted services that the installation also switches on or off
    ''' as a whole (HB_tblModules) count only when both are on. Pages keep one per company in the
    ''' session, and one per end customer (GetClone, then LoadCustomerModuleInfo).
    ''' </summary>
    <Serializable>
    Public Class ModuleInfo

#Region "Installation modules"

        ' The ModuleId of each hosted service in HB_tblModules.
        Private Const ModuleSharePoint As Integer = 1
        Private Const ModuleExchange As Integer = 2
        Private Const ModuleVPS As Integer = 4
        Private Const ModuleLync As Integer = 5
        Private Const ModuleOffice365 As Integer = 6
        Private Const ModuleRDS As Integer = 7
        Private Const ModuleWorkFolders As Integer = 8
        Private Const ModuleSIPHosting As Integer = 10
        Private Const ModuleHostedVoice As Integer = 11

#End Region

#Region "Switches"

        Private _advancedBilling As Boolean
        Private _caldavikCustomPages As Boolean
        Private _billing As Boolean
        Private _helpDesk As Boolean
        Private _whmcs As Boolean
        Private _sales As Boolean
        Private _sdn As Boolean
        Private _webHosting As Boolean
        Private _miscHosting As Boolean
        Private _dedicatedHosting As Boolean
        Private _dataCenter As Boolean
        Private _activeDirectory As Boolean
        Private _dnsProvider As Boolean
        Private _domainRegistration As Boolean
        Private _ssl As Boolean
        Private _migrationDirector As Boolean
        Private _networkEye As Boolean
        Private _exchange As Boolean
        Private _wireless As Boolean
        Private _sharePoint As Boolean
        Private _crm As Boolean
        Private _lync As Boolean
        Private _vps As Boolean
        Private _office365 As Boolean
        Private _rds As Boolean
        Private _workFolder As Boolean
        Private _sipHosting As Boolean
        Private _hostedVoice As Boolean

        ''' <summary>Advanced billing (AdvancedBillingEnabled).</summary>
        Public ReadOnly Property IsAdvancedBillingEnabled As Boolean
            Get
                Return _advancedBilling
            End Get
        End Property

        ''' <summary>The company's own custom pages (CaldavikCustomPagesEnabled).</summary>
        Public ReadOnly Property IsCaldavikCustomPagesEnabled As Boolean
            Get
                Return _caldavikCustomPages
            End Get
        End Property

        ''' <summary>Billing: invoices, payments, credits (BillingOn).</summary>
        Public ReadOnly Property IsBillingEnabled As Boolean
            Get
                Return _billing
            End Get
        End Property

        ''' <summary>The help desk (HelpDeskEnabled).</summary>
        Public ReadOnly Property IsHelpDeskEnabled As Boolean
            Get
                Return _helpDesk
            End Get
        End Property

        ''' <summary>The WHMCS link (WHMCSEnabled).</summary>
        Public ReadOnly Property IsWHMCSEnabled As Boolean
            Get
                Return _whmcs
            End Get
        End Property

        ''' <summary>Sales: quotes and leads (SalesEnabled).</summary>
        Public ReadOnly Property IsSalesEnabled As Boolean
            Get
                Return _sales
            End Get
        End Property

        ''' <summary>Software-defined networking (SDNEnabled).</summary>
        Public ReadOnly Property IsSDNEnabled As Boolean
            Get
                Return _sdn
            End Get
        End Property

        ''' <summary>Web hosting, and SSL certificates sold with it (WebHostingEnabled).</summary>
        Public ReadOnly Property IsWebHostingEnabled As Boolean
            Get
                Return _webHosting
            End Get
        End Property

        ''' <summary>Miscellaneous products (MiscProductEnabled).</summary>
        Public ReadOnly Property IsMiscHostingEnabled As Boolean
            Get
                Return _miscHosting
            End Get
        End Property

        ''' <summary>Dedicated servers (DedicatedProductEnabled).</summary>
        Public ReadOnly Property IsDedicatedHostingEnabled As Boolean
            Get
                Return _dedicatedHosting
            End Get
        End Property

        ''' <summary>The data centre (DataCenterEnabled).</summary>
        Public ReadOnly Property IsDataCenterEnabled As Boolean
            Get
                Return _dataCenter
            End Get
        End Property

        ''' <summary>Hosted Active Directory (DirectoryServicesEnabled).</summary>
        Public ReadOnly Property IsActiveDirectoryEnabled As Boolean
            Get
                Return _activeDirectory
            End Get
        End Property

        ''' <summary>DNS providers (DNSProvidersEnabled).</summary>
        Public ReadOnly Property IsDNSProviderEnabled As Boolean
            Get
                Return _dnsProvider
            End Get
        End Property

        ''' <summary>Domain registration through registrars (DomainRegistrarsEnabled).</summary>
        Public ReadOnly Property IsDomainRegistrationEnabled As Boolean
            Get
                Return _domainRegistration
            End Get
        End Property

        ''' <summary>SSL certificate vendors (SSLVendorsEnabled).</summary>
        Public ReadOnly Property IsSSLEnabled As Boolean
            Get
                Return _ssl
            End Get
        End Property

        ''' <summary>Mailbox migration (MigrationDirectorEnabled).</summary>
        Public ReadOnly Property IsMigrationDirectorEnabled As Boolean
            Get
                Return _migrationDirector
            End Get
        End Property

        ''' <summary>Network monitoring (NetworkEyeEnabled).</summary>
        Public ReadOnly Property IsNetworkEyeEnabled As Boolean
            Get
                Return _networkEye
            End Get
        End Property

        ''' <summary>Hosted Exchange (ExchangeEnabled and installation module 2).</summary>
        Public ReadOnly Property IsExchangeEnabled As Boolean
            Get
                Return _exchange
            End Get
        End Property

        ''' <summary>Wireless (WirelessEnabled).</summary>
        Public ReadOnly Property IsWirelessEnabled As Boolean
            Get
                Return _wireless
            End Get
        End Property

        ''' <summary>SharePoint (SharepointEnabled and installation module 1).</summary>
        Public ReadOnly Property IsSharePointEnabled As Boolean
            Get
                Return _sharePoint
            End Get
        End Property

        ''' <summary>Dynamics CRM (CRMEnabled).</summary>
        Public ReadOnly Property IsCRMEnabled As Boolean
            Get
                Return _crm
            End Get
        End Property

        ''' <summary>Skype for Business (LyncEnabled and installation module 5).</summary>
        Public ReadOnly Property IsLyncEnabled As Boolean
            Get
                Return _lync
            End Get
        End Property

        ''' <summary>Virtual servers (VPSEnabled and installation module 4).</summary>
        Public ReadOnly Property IsVPSEnabled As Boolean
            Get
                Return _vps
            End Get
        End Property

        ''' <summary>Microsoft 365 (Office365Enabled and installation module 6).</summary>
        Public ReadOnly Property IsOffice365Enabled As Boolean
            Get
                Return _office365
            End Get
        End Property

        ''' <summary>Remote desktop services (RDSEnabled and installation module 7).</summary>
        Public ReadOnly Property IsRDSEnabled As Boolean
            Get
                Return _rds
            End Get
        End Property

        ''' <summary>Work folders (WorkfoldersEnabled and installation module 8).</summary>
        Public ReadOnly Property IsWorkFolderEnabled As Boolean
            Get
                Return _workFolder
            End Get
        End Property

        ''' <summary>SIP hosting (SIPHostingEnabled and installation module 10).</summary>
        Public ReadOnly Property IsSIPHostingEnabled As Boolean
            Get
                Return _sipHosting
            End Get
        End Property

        ''' <summary>Hosted voice (HostedVoiceEnabled and installation module 11).</summary>
        Public ReadOnly Property IsHostedVoiceEnabled As Boolean
            Get
                Return _hostedVoice
            End Get
        End Property

#End Region

#Region "Loading"

        ''' <summary>
        ''' Reads the company's switches. Throws when the company has no settings row.
        ''' </summary>
        Public Sub New(ByVal CompanyId As String)
            Dim settings As DataRow = SystemSettings.GetCompanySettingsRow(CompanyId)
            Dim modules As DataTable = SystemSettings.GetModules()

            _advancedBilling = Flag(settings, "AdvancedBillingEnabled")
            _caldavikCustomPages = Flag(settings, "CaldavikCustomPagesEnabled")
            _billing = Flag(settings, "BillingOn")
            _helpDesk = Flag(settings, "HelpDeskEnabled")
            _whmcs = Flag(settings, "WHMCSEnabled")
            _sales = Flag(settings, "SalesEnabled")
            _sdn = Flag(settings, "SDNEnabled")
            _webHosting = Flag(settings, "WebHostingEnabled")
            _miscHosting = Flag(settings, "MiscProductEnabled")
            _dedicatedHosting = Flag(settings, "DedicatedProductEnabled")
            _dataCenter = Flag(settings, "DataCenterEnabled")
            _activeDirectory = Flag(settings, "DirectoryServicesEnabled")
            _dnsProvider = Flag(settings, "DNSProvidersEnabled")
            _domainRegistration = Flag(settings, "DomainRegistrarsEnabled")
            _ssl = Flag(settings, "SSLVendorsEnabled")
            _migrationDirector = Flag(settings, "MigrationDirectorEnabled")
            _networkEye = Flag(settings, "NetworkEyeEnabled")
            _wireless = Flag(settings, "WirelessEnabled")
            _crm = Flag(settings, "CRMEnabled")
            _exchange = Flag(settings, "ExchangeEnabled") AndAlso ModuleOn(modules, ModuleExchange)
            _sharePoint = Flag(settings, "SharepointEnabled") AndAlso ModuleOn(modules, ModuleSharePoint)
            _lync = Flag(settings, "LyncEnabled") AndAlso ModuleOn(modules, ModuleLync)
            _vps = Flag(settings, "VPSEnabled") AndAlso ModuleOn(modules, ModuleVPS)
            _office365 = Flag(settings, "Office365Enabled") AndAlso ModuleOn(modules, ModuleOffice365)
            _rds = Flag(settings, "RDSEnabled") AndAlso ModuleOn(modules, ModuleRDS)
            _workFolder = Flag(settings, "WorkfoldersEnabled") AndAlso ModuleOn(modules, ModuleWorkFolders)
            _sipHosting = Flag(settings, "SIPHostingEnabled") AndAlso ModuleOn(modules, ModuleSIPHosting)
            _hostedVoice = Flag(settings, "HostedVoiceEnabled") AndAlso ModuleOn(modules, ModuleHostedVoice)
        End Sub

        ''' <summary>
        ''' A copy of these switches, to narrow for one customer without changing the company's copy.
        ''' </summary>
        Public Function GetClone() As ModuleInfo
            Return CType(MemberwiseClone(), ModuleInfo)
        End Function

        ''' <summary>
        ''' Narrows the switches to what a customer of the company may see. A customer account that
        ''' stands for a reseller company (its OwnerId, a sub-reseller) sees only what both the company
        ''' and that reseller company have switched on. An ordinary customer sees the company's
        ''' switches. Throws "No record found" when the customer is not one of the company's.
        ''' </summary>
        Public Sub LoadCustomerModuleInfo(ByVal CompanyId As String, ByVal CustomerId As String)
            Dim owner As Object = General.ExecuteScalar(Nothing,
                "SELECT OwnerId FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If owner Is Nothing Then
                Throw New DataException("No record found: customer " & CustomerId & " of company " & CompanyId & ".")
            End If
            Dim ownerCompanyId As Integer = General.ToInt(owner)
            If ownerCompanyId <= 0 OrElse ownerCompanyId = General.ToInt(CompanyId) Then Return

            Dim reseller As New ModuleInfo(ownerCompanyId.ToString())
            _advancedBilling = _advancedBilling AndAlso reseller._advancedBilling
            _caldavikCustomPages = _caldavikCustomPages AndAlso reseller._caldavikCustomPages
            _billing = _billing AndAlso reseller._billing
            _helpDesk = _helpDesk AndAlso reseller._helpDesk
            _whmcs = _whmcs AndAlso reseller._whmcs
            _sales = _sales AndAlso reseller._sales
            _sdn = _sdn AndAlso reseller._sdn
            _webHosting = _webHosting AndAlso reseller._webHosting
            _miscHosting = _miscHosting AndAlso reseller._miscHosting
            _dedicatedHosting = _dedicatedHosting AndAlso reseller._dedicatedHosting
            _dataCenter = _dataCenter AndAlso reseller._dataCenter
            _activeDirectory = _activeDirectory AndAlso reseller._activeDirectory
            _dnsProvider = _dnsProvider AndAlso reseller._dnsProvider
            _domainRegistration = _domainRegistration AndAlso reseller._domainRegistration
            _ssl = _ssl AndAlso reseller._ssl
            _migrationDirector = _migrationDirector AndAlso reseller._migrationDirector
            _networkEye = _networkEye AndAlso reseller._networkEye
            _exchange = _exchange AndAlso reseller._exchange
            _wireless = _wireless AndAlso reseller._wireless
            _sharePoint = _sharePoint AndAlso reseller._sharePoint
            _crm = _crm AndAlso reseller._crm
            _lync = _lync AndAlso reseller._lync
            _vps = _vps AndAlso reseller._vps
            _office365 = _office365 AndAlso reseller._office365
            _rds = _rds AndAlso reseller._rds
            _workFolder = _workFolder AndAlso reseller._workFolder
            _sipHosting = _sipHosting AndAlso reseller._sipHosting
            _hostedVoice = _hostedVoice AndAlso reseller._hostedVoice
        End Sub

        Private Shared Function Flag(ByVal Row As DataRow, ByVal Column As String) As Boolean
            Dim value As Object = Row(Column)
            Return Not IsDBNull(value) AndAlso CBool(value)
        End Function

        ''' <summary>
        ''' Whether the installation has the module switched on; a module without a row is off.
        ''' </summary>
        Private Shared Function ModuleOn(ByVal Modules As DataTable, ByVal ModuleId As Integer) As Boolean
            For Each row As DataRow In Modules.Rows
                If General.ToInt(row("ModuleId")) = ModuleId Then
                    Return Not IsDBNull(row("IsEnable")) AndAlso CBool(row("IsEnable"))
                End If
            Next
            Return False
        End Function

#End Region


        ''' <summary>
        ''' True when every module of the installation (HB_tblModules) is switched off.
        ''' </summary>
        Public Shared Function AreAllModulesDisabled() As Boolean
            Return General.ToInt(General.ExecuteScalar(Nothing, "SELECT COUNT(*) FROM HB_tblModules WHERE IsEnable = 1")) = 0
        End Function

    End Class

End Namespace
