Namespace RendaVik.TalriRel.Utility.Constants

#Region "Audit log"

    ''' <summary>
    ''' The area of the panel an audit-log entry belongs to; the first classifier that
    ''' SystemSettings.InsertAuditLog stores. The numbers are what the database keeps, so a member's
    ''' value never changes once released. Callers also pass groups by number
    ''' (CType(84, EventGroup) for the hosted organizational units), so values outside the named
    ''' members are valid too.
    ''' </summary>
    Public Enum EventGroup
        About = 1
        ADaaS = 2
        AddOnHosting = 3
        AddOnSubscriptions = 4
        ADSyncUsage_Reporting = 5
        API = 6
        APIGetSubscriptions = 7
        APIO365Hosting = 8
        APIService = 9
        APIServiceLog = 10
        APISubscribeMultipleHosting = 11
        CatlogAddOns = 12
        Clients = 13
        ClientSupport = 14
        CompanySettings = 15
        CPWebService = 16
        CreditCard = 17
        CRM = 18
        CSP = 19
        Customer = 20
        Customers = 21
        DistributionList = 22
        Domains = 23
        Employee = 24
        EmployeeLogin = 25
        Exchange = 26
        ExchangeServer = 27
        ExchangeService = 28
        ExchangeWebService = 29
        HostedExchange = 30
        Hosting = 31
        HostingServices = 32
        HyperV = 33
        Lead = 34
        Leads_Bulk_Upload = 35
        Login = 36
        Lync = 37
        MachUserProductRelated = 38
        Mailbox = 39
        MailboxLanguage = 40
        MailContact = 41
        ManageOCS = 42
        MicrosoftExchange = 43
        MiscHosting = 44
        OCSPhone = 45
        Package = 46
        PaymentGroups = 47
        Payments = 48
        Reseller = 49
        ResellerCustomer = 50
        SaaSHosting = 51
        ServiceOCS = 52
        Settings = 53
        SharePoint = 54
        SharePointOnline = 55
        SIP = 56
        Skype4B = 57
        SSL = 58
        SubmitReceipt = 59
        Subscriptions = 60
        TestAPI = 61
        UC_Management = 62
        User = 63
        Web_Services = 64
        WebHosting = 65
        WebServiceCall = 66
        WHMCS = 67
        WHMCS_Addon = 68
        WHMCSAddOn = 69
        WHMCSAPI = 70
        ''' <summary>
        ''' Some callers write EventGroup.WHMCS.id. VB reads a constant reached through a value as
        ''' the type's own constant, so that expression is EventGroup.id; it is the WHMCS group so
        ''' that those entries land where the callers mean them to.
        ''' </summary>
        id = WHMCS
    End Enum

    ''' <summary>
    ''' What happened, within an EventGroup: the second classifier of an audit-log entry. None
    ''' marks an entry whose group alone says enough. Callers may write EventItem.WHMCS.X, which
    ''' VB reads as EventItem.X.
    ''' </summary>
    Public Enum EventItem
        None = 0
        a18_TalriRelServiceCustomerLanguageChanged = 1
        a59_TalriRelServceDeactivateCustomer = 2
        a61_TalriRelServiceActivateCustomer = 3
        AccountLogin = 4
        ActiveSipDomain = 5
        Add = 6
        AddCustomer = 7
        AddExchangeOrganization = 8
        AddLyncPhoneGroup = 9
        AddMailbox = 10
        AddSipDomain = 11
        ADUser = 12
        ADUserList = 13
        API = 14
        APICalled = 15
        API_Authenticate = 16
        API_Domains = 17
        API_GetBillingCycles = 18
        API_GetInvoiceDetail = 19
        API_GetInvoicesByCustomer = 20
        API_GetPaymentGroups = 21
        API_GetPlanCSPCommercialSaaSProducts = 22
        API_SecurityError = 23
        AuthenticateCustomer = 24
        CancelAddOn = 25
        CancelPSTJob = 26
        ConfigurableMachOptions = 27
        CPWSWHMCSContactUpdate = 28
        Create = 29
        CSP_Reports_Retrieved_Skype4B_User_Report = 30
        CurrentCompany = 31
        Customer = 32
        CustomerTimeZone = 33
        Delete = 34
        DeleteCreditCard = 35
        DeleteLyncPhoneGroup = 36
        DeleteLyncUser = 37
        DeleteSipDomain = 38
        DeleteWHMCSAddOn = 39
        DeleteWHMCSUser = 40
        Disable = 41
        DisableMailbox = 42
        DistributionList = 43
        DListDataAddition = 44
        DListDataDelete = 45
        DListDataModification = 46
        DListDataView = 47
        Edit = 48
        EditExchangeOrganization = 49
        EditLyncUser = 50
        Enable = 51
        EnableMailbox = 52
        Exchange = 53
        ExchangeMailboxInfo = 54
        ExchangeWSGetOrganizationUsageReport = 55
        ExportPSTJob = 56
        fetchSkype4BPhoneGroupNumbers = 57
        General = 58
        Get_PublicAPI_Report_ADSync_Usage = 59
        GetAllCustomers = 60
        GetAllPaymentGroups = 61
        GetAllResellers = 62
        GetAllSubscriptionsWS = 63
        GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers = 64
        GetHostingId = 65
        GetPaymentStatus = 66
        GetPlans = 67
        GetResellerByCredentials = 68
        Groups = 69
        HostingAPI = 70
        HostingUpdate = 71
        InitiateReinitOnOSSServer = 72
        ISO = 73
        Lead_Add = 74
        List = 75
        LoginExists = 76
        Lync = 77
        ModifyADUser = 78
        Office365_CreateMailbox = 79
        Office365_GetAvailableGroupsForMailboxMembership = 80
        Office365_GetMailboxGroupMembership = 81
        Office365_GetMailboxJournaling = 82
        Office365_GetMailboxUMPolicies = 83
        Office365_GetMailboxUMSettings = 84
        RemoveADUser = 85
        RemoveExchangeOrganization = 86
        RemoveMailbox = 87
        RendaVikAPI = 88
        RequestResource = 89
        Reseller_Customer_Updated = 90
        ResetPassword = 91
        ResetWHMCSUserPassword = 92
        Sales_Lead_Add = 93
        Sales_Lead_Request = 94
        Skype4BGroupDeletion = 95
        Skype4BGroupRetrieval = 96
        Skype4BNumberAddition = 97
        SubmitOrder = 98
        SubscribeDomainServiceWS = 99
        SubscribeSaaSHostingWS = 100
        Subscription = 101
        SubscriptionModification = 102
        SwitchPackage = 103
        Update = 104
        UpdateCustomer = 105
        UpdateMailboxGeneralSettings = 106
        UpdateWHMCSAccount = 107
        View = 108
        WebMethods = 109
        WHMCS = 110
        WHMCS_Addon_Cancel = 111
        WHMCS_Addon_Subscription = 112
    End Enum

    ''' <summary>
    ''' The outcome recorded with an audit-log entry. The code names the same outcome in several
    ''' ways (Fail, Failed, Failure, Unsuccessful...); those names share one value so the log
    ''' groups them together.
    ''' </summary>
    Public Enum ResponseType
        Success = 1
        Successful = Success
        Successfull = Success
        Failure = 2
        Fail = Failure
        Failed = Failure
        Unsuccessful = Failure
        [Error] = 3
        Err = [Error]
        Exception = 4
        Information = 5
        Info = Information
        Warning = 6
        Blocked = 7
        Completed = 8
        APIMessage = 9
        Others = 10
    End Enum

#End Region

#Region "Accounts"

    ''' <summary>
    ''' Who is signed in. The name (not the number) is the first "|"-separated field of the
    ''' encrypted AuditAccount value, so callers compare it with LoginType.X.ToString.
    ''' </summary>
    Public Enum LoginType
        Admin = 1
        EndUser = 2
        EndCustomer = 3
        CustomerStaffMember = 4
        API = 5
    End Enum

#End Region

#Region "Products"

    ''' <summary>
    ''' Package (hosting) type ids, as stored in PackageTypeId/HostingTypeId columns. Several
    ''' names of the same type are in use and share its id: 1 Windows web hosting, 2 Linux/misc
    ''' hosting, 8 SSL certificates (once Windows mail hosting), 10 domain names, 14 CRM,
    ''' 16 Exchange, 21 Office 365, 23 work folders, 24 SIP. Id 15 is the add-on type, which is
    ''' not a package type.
    ''' </summary>
    Public Enum PackageTypes
        WebHosting = 1
        WindowsHosting = WebHosting
        DNSHostingWindowsBased = WebHosting
        MiscHosting = 2
        DNSHostingLinuxBased = MiscHosting
        ActiveDirectory = 3
        DedicatedHosting = 5
        dedicateHosting = DedicatedHosting
        SSLCertificate = 8
        MailHostingWindowsBased = SSLCertificate
        DomainNames = 10
        DomainRegistration = DomainNames
        CRM = 14
        MSCRM = CRM
        Exchange = 16
        EXCHANGE_PLAN = Exchange
        SharePoint = 17
        Lync = 18
        VPS = 19
        HostedVoice = 20
        Voice = HostedVoice
        Office365 = 21
        Azure = Office365
        RDS = 22
        Workfolders = 23
        WorkFolder = Workfolders
        WorkFolderHosting = Workfolders
        SIPHosting = 24
        SIP = SIPHosting
        SplaMServentory = 25
        WorkFromHome = 26
    End Enum

    ''' <summary>
    ''' The kind of an Exchange group, as stored in the DistributionListType column. Rooms are
    ''' room lists: only room mailboxes may join them.
    ''' </summary>
    Public Enum DistributionListType
        DistributionGroup = 1
        SecurityGroup = 2
        Room = 3
    End Enum

#End Region

End Namespace
