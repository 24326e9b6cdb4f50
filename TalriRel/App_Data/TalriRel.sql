-- TalriRel database: schema and seed.
-- The tables and columns the data layer (RendaVik.TalriRel.DBCore) reads and writes, then the data a new
-- installation starts with: company 1 (the provider) with its settings, languages, locales, countries, time
-- zones, modules, themes, an administrator and an API user of company 1, and the database version.
-- There is no licence row and no licence key: a licence comes only from the activation server.
-- Plain T-SQL that SQL Server accepts; the SQL Server stand-in (stubs/SqlServer) loads it into SQLite.
-- Conventions: text columns are NOT NULL with an empty default (the code reads them into Strings), flags are
-- BIT, money is FLOAT, every table's key is an INT IDENTITY unless the ids are fixed lookup values.

-- ============================================================================================
-- Companies, settings, staff
-- ============================================================================================

-- A company: the provider (1) and every reseller. ParentCompanyId is the company that sells to it (0 for
-- the provider). ResellerType 1 = product-based reseller (modules follow its subscriptions), 0 = settings-based.
-- CPURL is the company's control-panel address (matched against the request host, "//host/").
-- CompanyName, FirstName and LastName: the company's legal name and its contact (the owner lists show them).
-- ExportFileAs: DBCore.ExportCallsTo (1 Excel 2003, 2 Excel 2007), 0 exports as each page writes them.
-- Billing..., Sales..., Support...: the e-mail address, phone and mail signature of each department (a reseller's
-- are set when it is created, BusinessObjects.ResellerCustomer); new-lead notices go to SalesEmail.
CREATE TABLE HB_tblCompanies (
    CompanyId INT IDENTITY(1,1) PRIMARY KEY,
    ParentCompanyId INT NOT NULL DEFAULT 0,
    CName NVARCHAR(200) NOT NULL DEFAULT N'',
    CompanyName NVARCHAR(200) NOT NULL DEFAULT N'',
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    CPURL NVARCHAR(400) NOT NULL DEFAULT N'',
    WhiteLabelURL NVARCHAR(400) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1,
    ResellerType BIT NOT NULL DEFAULT 0,
    TimeZone NVARCHAR(100) NOT NULL DEFAULT N'Pacific Standard Time',
    LocaleId INT NOT NULL DEFAULT 1,
    LanguageId INT NOT NULL DEFAULT 1,
    CPLogo NVARCHAR(400) NOT NULL DEFAULT N'',
    ShowLogoOnHeader BIT NOT NULL DEFAULT 0,
    CLoginLogo NVARCHAR(400) NOT NULL DEFAULT N'',
    CPBGImage NVARCHAR(400) NOT NULL DEFAULT N'',
    CPFaviconImage NVARCHAR(400) NOT NULL DEFAULT N'',
    CPBName NVARCHAR(200) NOT NULL DEFAULT N'',
    CWURL NVARCHAR(400) NOT NULL DEFAULT N'',
    CopyRightText NVARCHAR(400) NOT NULL DEFAULT N'',
    Show4thLevelLoginLink BIT NOT NULL DEFAULT 0,
    SendAppCrashEmailTo NVARCHAR(400) NOT NULL DEFAULT N'',
    PurchaseResourcesExternalLink NVARCHAR(400) NOT NULL DEFAULT N'',
    SendEmailOptionChecked BIT NOT NULL DEFAULT 0,
    ExportFileAs NVARCHAR(10) NOT NULL DEFAULT N'0',
    ShowCustomerNumber BIT NOT NULL DEFAULT 0,
    PermenantDeleteCustomer BIT NOT NULL DEFAULT 0,
    CustomerNumberTitle NVARCHAR(100) NOT NULL DEFAULT N'',
    CCCPortalTitle NVARCHAR(200) NOT NULL DEFAULT N'',
    PortalTitle NVARCHAR(200) NOT NULL DEFAULT N'',
    SupportEmail NVARCHAR(256) NOT NULL DEFAULT N'',
    Address1 NVARCHAR(200) NOT NULL DEFAULT N'',
    City NVARCHAR(100) NOT NULL DEFAULT N'',
    State NVARCHAR(100) NOT NULL DEFAULT N'',
    PostalCode NVARCHAR(20) NOT NULL DEFAULT N'',
    CountryId INT NOT NULL DEFAULT 0,
    Address2 NVARCHAR(200) NOT NULL DEFAULT N'',
    Province NVARCHAR(100) NOT NULL DEFAULT N'',
    Phone NVARCHAR(50) NOT NULL DEFAULT N'',
    Fax NVARCHAR(50) NOT NULL DEFAULT N'',
    BillingEmail NVARCHAR(256) NOT NULL DEFAULT N'',
    BillingPhone NVARCHAR(50) NOT NULL DEFAULT N'',
    BillingSignature NVARCHAR(1000) NOT NULL DEFAULT N'',
    SalesEmail NVARCHAR(256) NOT NULL DEFAULT N'',
    SalesPhone NVARCHAR(50) NOT NULL DEFAULT N'',
    SalesSignature NVARCHAR(1000) NOT NULL DEFAULT N'',
    SupportPhone NVARCHAR(50) NOT NULL DEFAULT N'',
    SupportSignature NVARCHAR(1000) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- One settings row per company: the feature switches and the password policy
-- ("enabled|uppercase|numeric|special|minimum length"). The hosted-service switches count only where the
-- installation's module (HB_tblModules) is on too (DBCore.ModuleInfo). AddNextCycleInProratedBill: a prorated
-- first invoice also bills the next full cycle. RowsPerPage: the rows a grid page shows until the user picks a size.
-- KC...: the KeyCloak (OpenID Connect) sign-in of the panel: KCIssuer (the realm's address), KCCId (client id) and
-- KCCS (client secret) are stored encrypted (Utility.Encrypt); KCAR, KCSOK: the sign-in's switches (KCSOK: signing
-- out of the panel also signs out of KeyCloak); SkipKeyCloakIPAddresses: client addresses that sign in without
-- KeyCloak; KCAuthUsingCPAccount: KeyCloak accounts are matched to panel accounts.
-- Menu switches (TalriRelMenu): HideCreditCardsUI hides the stored-card pages; CommisionBasedReseller and
-- SubscriptionBasedReseller: the company sells to commission-based and to subscription-based resellers;
-- ResellerSignupRequest: resellers may ask to sign up; DomainVerificationEnabled, MailChimpEnabled (mailing lists
-- of the company's customers), MailChimpAllowedForReseller, VPSBillingDataImportExport, ShowInvoicesWithoutPayment
-- (advanced billing lists unpaid invoices); SEPAEnabled: the company takes SEPA direct debits.
CREATE TABLE HB_tblCompanySettings (
    CompanyId INT NOT NULL PRIMARY KEY,
    BillingOn BIT NOT NULL DEFAULT 1,
    BillingSendInvEmail BIT NOT NULL DEFAULT 1,
    ShiftedVATEnabledForReseller BIT NOT NULL DEFAULT 0,
    AdvancedBillingEnabled BIT NOT NULL DEFAULT 0,
    WHMCSEnabled BIT NOT NULL DEFAULT 0,
    HelpDeskEnabled BIT NOT NULL DEFAULT 0,
    OnlineHelpEnabled BIT NOT NULL DEFAULT 1,
    WebHostingEnabled BIT NOT NULL DEFAULT 1,
    MiscProductEnabled BIT NOT NULL DEFAULT 1,
    DedicatedProductEnabled BIT NOT NULL DEFAULT 1,
    DataCenterEnabled BIT NOT NULL DEFAULT 0,
    DirectoryServicesEnabled BIT NOT NULL DEFAULT 1,
    DNSProvidersEnabled BIT NOT NULL DEFAULT 0,
    DomainRegistrarsEnabled BIT NOT NULL DEFAULT 0,
    SSLVendorsEnabled BIT NOT NULL DEFAULT 0,
    MigrationDirectorEnabled BIT NOT NULL DEFAULT 0,
    NetworkEyeEnabled BIT NOT NULL DEFAULT 0,
    MimeCastEnabled BIT NOT NULL DEFAULT 0,
    SectigoModule BIT NOT NULL DEFAULT 0,
    CaldavikCustomPagesEnabled BIT NOT NULL DEFAULT 0,
    SalesEnabled BIT NOT NULL DEFAULT 0,
    SDNEnabled BIT NOT NULL DEFAULT 0,
    AddNextCycleInProratedBill BIT NOT NULL DEFAULT 0,
    ExchangeEnabled BIT NOT NULL DEFAULT 1,
    WirelessEnabled BIT NOT NULL DEFAULT 1,
    SharepointEnabled BIT NOT NULL DEFAULT 1,
    CRMEnabled BIT NOT NULL DEFAULT 1,
    LyncEnabled BIT NOT NULL DEFAULT 1,
    VPSEnabled BIT NOT NULL DEFAULT 1,
    Office365Enabled BIT NOT NULL DEFAULT 1,
    RDSEnabled BIT NOT NULL DEFAULT 1,
    WorkfoldersEnabled BIT NOT NULL DEFAULT 1,
    SIPHostingEnabled BIT NOT NULL DEFAULT 1,
    HostedVoiceEnabled BIT NOT NULL DEFAULT 1,
    HideCreditCardsUI BIT NOT NULL DEFAULT 0,
    CommisionBasedReseller BIT NOT NULL DEFAULT 0,
    SubscriptionBasedReseller BIT NOT NULL DEFAULT 1,
    ResellerSignupRequest BIT NOT NULL DEFAULT 0,
    DomainVerificationEnabled BIT NOT NULL DEFAULT 0,
    MailChimpEnabled BIT NOT NULL DEFAULT 0,
    MailChimpAllowedForReseller BIT NOT NULL DEFAULT 0,
    VPSBillingDataImportExport BIT NOT NULL DEFAULT 0,
    ShowInvoicesWithoutPayment BIT NOT NULL DEFAULT 0,
    SEPAEnabled BIT NOT NULL DEFAULT 0,
    DefaultMailboxTemplateID INT NOT NULL DEFAULT 0,
    CommissionResellerLabel NVARCHAR(100) NOT NULL DEFAULT N'Commission Reseller',
    SubscriptionResellerLabel NVARCHAR(100) NOT NULL DEFAULT N'Subscription Reseller',
    PasswordPolicy NVARCHAR(100) NOT NULL DEFAULT N'',
    RowsPerPage INT NOT NULL DEFAULT 10,
    KCIssuer NVARCHAR(1000) NOT NULL DEFAULT N'',
    KCCId NVARCHAR(1000) NOT NULL DEFAULT N'',
    KCCS NVARCHAR(1000) NOT NULL DEFAULT N'',
    KCAR BIT NOT NULL DEFAULT 1,
    KCSOK BIT NOT NULL DEFAULT 1,
    SkipKeyCloakIPAddresses NVARCHAR(1000) NOT NULL DEFAULT N'',
    KCAuthUsingCPAccount BIT NOT NULL DEFAULT 0
)
GO

-- The labels of the reseller sign-up page, per language.
CREATE TABLE HB_tblResellerSignupSettings (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    LanguageId INT NOT NULL,
    SubscriptionResellerLabel NVARCHAR(100) NOT NULL DEFAULT N'',
    CommissionResellerLabel NVARCHAR(100) NOT NULL DEFAULT N''
)
GO

CREATE TABLE HB_tblRoles (
    RoleId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    RoleName NVARCHAR(100) NOT NULL DEFAULT N'',
    IsSuperAdmin BIT NOT NULL DEFAULT 0,
    IsReadOnly BIT NOT NULL DEFAULT 0,
    IsBuiltin BIT NOT NULL DEFAULT 0
)
GO

-- Staff of a company. PassportLogin and PassportPassword are stored encrypted (Utility.Encrypt), the login in
-- lower case (DBCore.SystemSettings.EncryptLogin). IsAPIUser: the account signs in to the API (the SOAP header
-- MPAuthenticationHeader), not to the pages; APIAllowedIPs: the client addresses it may call from, comma
-- separated (empty: any).
CREATE TABLE HB_tblEmployees (
    EmployeeId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    RoleId INT NOT NULL DEFAULT 0,
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    PrimaryEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    PassportLogin NVARCHAR(400) NOT NULL DEFAULT N'',
    PassportPassword NVARCHAR(400) NOT NULL DEFAULT N'',
    LinkedADUserId INT NOT NULL DEFAULT 0,
    LocaleId INT NOT NULL DEFAULT 1,
    LanguageId INT NOT NULL DEFAULT 1,
    IsStillEmployee BIT NOT NULL DEFAULT 1,
    IsDefault BIT NOT NULL DEFAULT 0,
    IsProviderAdminEmployee BIT NOT NULL DEFAULT 0,
    IsAPIUser BIT NOT NULL DEFAULT 0,
    APIAllowedIPs NVARCHAR(1000) NOT NULL DEFAULT N'',
    IsSuspend BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The permissions (powers) a staff role grants, one row each (DBCore.SystemSettings.AccessAllowedList). The ids are
-- the access-template permission ids (DBCore.AccessTemplates). A super-admin role grants every permission and
-- needs no rows.
CREATE TABLE HB_tblRolePermissions (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    RoleId INT NOT NULL,
    PermissionId INT NOT NULL
)
GO

-- The sort a user last chose for a grid of a page (DBCore.SystemSettings.GetSortPreferences). Account is the
-- user's "LoginType|Email|CustomerId" (the first three fields of the session's audit account); SortDirection
-- is "asc" or "desc".
CREATE TABLE HB_tblSortPreferences (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PageUrl NVARCHAR(400) NOT NULL,
    GridName NVARCHAR(200) NOT NULL,
    Account NVARCHAR(600) NOT NULL,
    SortExpression NVARCHAR(200) NOT NULL DEFAULT N'',
    SortDirection NVARCHAR(10) NOT NULL DEFAULT N'asc',
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The two-factor sign-in settings of a company (DBCore.MFA). SMSEnabled: codes may be sent by text message.
CREATE TABLE HB_tbl2FASettings (
    CompanyId INT NOT NULL PRIMARY KEY,
    SMSEnabled BIT NOT NULL DEFAULT 0
)
GO

-- A company's help-desk settings (DBCore.HelpDesk). HideClient: the help desk is not offered to the company's
-- customers. A company without a row shows it.
CREATE TABLE HB_tblTicketGeneralSettings (
    CompanyId INT NOT NULL PRIMARY KEY,
    HideClient BIT NOT NULL DEFAULT 0
)
GO

-- Menu entries a company adds to the panel's menus (DBCore.SystemSettings.FindUrl), under the entry whose
-- identifier (the TreeNode Text of the menu file) is ParentNodeUniqueText. IsClientMenu: the entry belongs to the
-- customer panel's menu (else to the staff menu); CustomerId 0: for every customer. Entries of the provider
-- (company 1) marked ShowOnReseller also show in the resellers' panels. NodeImageUrl and cssClass: the entry's icon.
CREATE TABLE HB_tblCustomMenuItems (
    NodeId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL DEFAULT 0,
    NodeTitle NVARCHAR(200) NOT NULL DEFAULT N'',
    NodeUniqueText NVARCHAR(400) NOT NULL,
    NodeUrl NVARCHAR(1000) NOT NULL DEFAULT N'',
    ParentNodeUniqueText NVARCHAR(400) NOT NULL DEFAULT N'',
    NodeImageUrl NVARCHAR(400) NOT NULL DEFAULT N'',
    cssClass NVARCHAR(100) NOT NULL DEFAULT N'',
    ShowOnReseller BIT NOT NULL DEFAULT 0,
    OpenInNewWindow BIT NOT NULL DEFAULT 0,
    IsClientMenu BIT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The title of a company's menu entry in a language (the entry's NodeTitle is used where there is none).
CREATE TABLE HB_tblCustomMenuItemTexts (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    NodeId INT NOT NULL,
    LanguageId INT NOT NULL,
    DisplayText NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- The tokens of an account signed in through KeyCloak (DBCore.KeyCloak), one row per account. UserName is the
-- session's audit account; KCT (access token), KCRT (refresh token) and IDT (id token) are stored encrypted.
-- AuthLevel is the sign-in's level; LogInDate when the account signed in; UpdatedDate when the tokens were
-- last saved.
CREATE TABLE HB_tblKeyCloakAuthUsers (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    UserName NVARCHAR(600) NOT NULL,
    AuthLevel INT NOT NULL DEFAULT 0,
    KCT NVARCHAR(MAX) NOT NULL DEFAULT N'',
    KCRT NVARCHAR(MAX) NOT NULL DEFAULT N'',
    IDT NVARCHAR(MAX) NOT NULL DEFAULT N'',
    LogInDate DATETIME NOT NULL,
    UpdatedDate DATETIME NOT NULL
)
GO

-- A company's login lock-down policy (BusinessObjects.AccessControlOperations, LoginLockdownPolicyHelper): an
-- account that fails to sign in MaxAllowedAttempts times within WithinDuration minutes is locked; a lock is lifted
-- UnblockAfter minutes after it was set (negative: only staff lift it). SkipLocalAddresses: sign-ins from this
-- machine or a private network are not counted. A company without a row has the lock-down switched off.
CREATE TABLE HB_tblLoginLockdownPolicies (
    CompanyId INT NOT NULL PRIMARY KEY,
    IsEnabled BIT NOT NULL DEFAULT 0,
    MaxAllowedAttempts INT NOT NULL DEFAULT 5,
    WithinDuration INT NOT NULL DEFAULT 15,
    UnblockAfter INT NOT NULL DEFAULT 30,
    SkipLocalAddresses BIT NOT NULL DEFAULT 0
)
GO

-- Failed sign-ins: the login tried, when (UTC) and why it failed.
CREATE TABLE HB_tblFailedLoginAttempts (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    Account NVARCHAR(400) NOT NULL,
    AttemptDateTimeUtc DATETIME NOT NULL,
    FailureReason NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- Locked accounts. AccountType is the login type name, AccountId the employee, customer or contact id. LockedBy
-- and UnlockedBy: the employee who set or lifted the lock, 0 for the policy.
CREATE TABLE HB_tblLoginLockedoutAccounts (
    LockId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    Account NVARCHAR(400) NOT NULL,
    AccountId INT NOT NULL DEFAULT 0,
    AccountType NVARCHAR(50) NOT NULL DEFAULT N'',
    IsUnlocked BIT NOT NULL DEFAULT 0,
    LockedAtDateTimeUtc DATETIME NOT NULL,
    LockedBy INT NOT NULL DEFAULT 0,
    ClientIP NVARCHAR(64) NOT NULL DEFAULT N'',
    BrowserInfo NVARCHAR(512) NOT NULL DEFAULT N'',
    UnlockedAtDateTimeUtc DATETIME NULL,
    UnlockedBy INT NOT NULL DEFAULT 0,
    UnlockReason NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- ============================================================================================
-- Reference data
-- ============================================================================================

CREATE TABLE HB_tblLanguages (
    LanguageId INT NOT NULL PRIMARY KEY,
    Code NVARCHAR(20) NOT NULL,
    Name NVARCHAR(100) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- Number formats of a culture: Separater is the decimal separator, GroupSeparater the thousands separator.
CREATE TABLE HB_tblLocales (
    LocaleId INT NOT NULL PRIMARY KEY,
    Culture NVARCHAR(20) NOT NULL,
    Name NVARCHAR(100) NOT NULL DEFAULT N'',
    Separater NVARCHAR(5) NOT NULL DEFAULT N'.',
    GroupSeparater NVARCHAR(5) NOT NULL DEFAULT N',',
    FormatString NVARCHAR(50) NOT NULL DEFAULT N'0,000.00',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

CREATE TABLE HB_tblCountries (
    CountryId INT NOT NULL PRIMARY KEY,
    CountryName NVARCHAR(100) NOT NULL,
    Country_ISO_2 NVARCHAR(2) NOT NULL,
    Country_ISO_3 NVARCHAR(3) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The states and provinces of a country (BusinessObjects.StateInfo); StateCode is the postal abbreviation.
CREATE TABLE HB_tblStates (
    StateId INT NOT NULL PRIMARY KEY,
    CountryId INT NOT NULL,
    StateName NVARCHAR(100) NOT NULL,
    StateCode NVARCHAR(10) NOT NULL DEFAULT N''
)
GO

-- What an address in a country must carry where the Microsoft partner services check it (a tenant's address,
-- DBCore.Common.GetCountryStatePostalCodeRulesByCountryID): a state (StateCodes: the codes allowed, comma separated,
-- empty any) and a postal code matching PostalCodeRegex (PostalCodeMask shows the pattern to people). A country
-- without a row requires neither.
CREATE TABLE HB_tblCountryAddressRules (
    Country_ISO_2 NVARCHAR(2) NOT NULL PRIMARY KEY,
    IsStateRequired BIT NOT NULL DEFAULT 0,
    StateCodes NVARCHAR(MAX) NOT NULL DEFAULT N'',
    IsPostalCodeRequired BIT NOT NULL DEFAULT 0,
    PostalCodeRegex NVARCHAR(400) NOT NULL DEFAULT N'',
    PostalCodeMask NVARCHAR(100) NOT NULL DEFAULT N''
)
GO

-- The ISO 4217 currencies a payment group may bill in (BusinessObjects.Hosting.SaaSHosting.CurrencyInfo):
-- ISOSymbol is the three-letter code, CurrencySymbol the sign shown with amounts.
CREATE TABLE HB_tblCurrencies (
    CurrencyId INT NOT NULL PRIMARY KEY,
    CurrencyName NVARCHAR(100) NOT NULL,
    CurrencySymbol NVARCHAR(10) NOT NULL DEFAULT N'',
    ISOSymbol NVARCHAR(3) NOT NULL,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The languages a company offers its customers (BusinessObjects.TalriRelLanguage). A company without rows
-- offers every active language.
CREATE TABLE HB_tblCompanyLanguages (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    LanguageId INT NOT NULL
)
GO

-- TimeZone holds the Windows time-zone id the code stores in a company's TimeZone.
CREATE TABLE HB_tblTimeZones (
    TimeZoneId INT NOT NULL PRIMARY KEY,
    TimeZone NVARCHAR(100) NOT NULL,
    DisplayName NVARCHAR(200) NOT NULL DEFAULT N'',
    UTCOffsetMinutes INT NOT NULL DEFAULT 0
)
GO

-- The panel's modules, ModuleId 1-11 as Helper.LoadModulesInfo reads them.
CREATE TABLE HB_tblModules (
    ModuleId INT NOT NULL PRIMARY KEY,
    ModuleName NVARCHAR(100) NOT NULL DEFAULT N'',
    IsEnable BIT NOT NULL DEFAULT 1
)
GO

CREATE TABLE HB_tblThemes (
    ThemeId INT IDENTITY(1,1) PRIMARY KEY,
    ThemeName NVARCHAR(100) NOT NULL DEFAULT N'',
    CssClass NVARCHAR(100) NOT NULL DEFAULT N'',
    IsDefaultTheme BIT NOT NULL DEFAULT 0,
    Status BIT NOT NULL DEFAULT 1
)
GO

-- A company's skins: the colours of a theme. PreConfigured 0 marks a custom skin whose style rules
-- DBCore.Common.CreateTheme writes into css/themes/custom-themes.css.
CREATE TABLE HB_tblSkins (
    SkinId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    SkinName NVARCHAR(100) NOT NULL DEFAULT N'',
    SkinTheme NVARCHAR(100) NOT NULL DEFAULT N'',
    SkinColor NVARCHAR(30) NOT NULL DEFAULT N'',
    FontColor NVARCHAR(30) NOT NULL DEFAULT N'',
    SidebarAndBreadcrumbBackgroundColor NVARCHAR(30) NOT NULL DEFAULT N'',
    WizardActiveLinkColor NVARCHAR(30) NOT NULL DEFAULT N'',
    ButtonBackgroundColor NVARCHAR(30) NOT NULL DEFAULT N'',
    NavPillsBackgroundColor NVARCHAR(30) NOT NULL DEFAULT N'',
    BreadCrumbCustomSpanColor NVARCHAR(30) NOT NULL DEFAULT N'',
    BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio NVARCHAR(30) NOT NULL DEFAULT N'',
    BorderRightAndBorderBottomColorOfLabelBeforeCheckbox NVARCHAR(30) NOT NULL DEFAULT N'',
    AnchorColorOfContentNotDisabled NVARCHAR(30) NOT NULL DEFAULT N'',
    BackgroundColorOfTableStripedStoreHeader NVARCHAR(30) NOT NULL DEFAULT N'',
    BorderBottomColorOfExpandableItem NVARCHAR(30) NOT NULL DEFAULT N'',
    BackgroundCodorOfLabelCount NVARCHAR(30) NOT NULL DEFAULT N'',
    PreConfigured BIT NOT NULL DEFAULT 1
)
GO

-- ============================================================================================
-- System: audit, messages, web-farm sharing, version, licence
-- ============================================================================================

-- EventGroupId, EventItemId and ResponseTypeId hold Utility.Constants.EventGroup / EventItem / ResponseType.
CREATE TABLE HB_tblAuditLog (
    AuditLogId INT IDENTITY(1,1) PRIMARY KEY,
    EventDate DATETIME NOT NULL,
    EventGroupId INT NOT NULL DEFAULT 0,
    EventItemId INT NOT NULL DEFAULT 0,
    Title NVARCHAR(MAX) NOT NULL DEFAULT N'',
    Data NVARCHAR(MAX) NOT NULL DEFAULT N'',
    ResponseTypeId INT NOT NULL DEFAULT 0,
    AuditAccount NVARCHAR(1000) NULL
)
GO

-- Error messages shown to users.
CREATE TABLE HB_tblMsg_Error (
    MsgErrorId INT IDENTITY(1,1) PRIMARY KEY,
    MessageCode NVARCHAR(50) NOT NULL DEFAULT N'',
    Message NVARCHAR(MAX) NOT NULL DEFAULT N'',
    PageURL NVARCHAR(1000) NOT NULL DEFAULT N'',
    Culture NVARCHAR(20) NOT NULL DEFAULT N'',
    Language NVARCHAR(20) NOT NULL DEFAULT N'',
    AccountType NVARCHAR(20) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Temporary data shared by the nodes of a web farm; TempDataTypeId is DBCore.Constants.TempDataType
-- (1 session values, 2 shopping cart).
CREATE TABLE HB_tblTempData (
    TempId INT IDENTITY(1,1) PRIMARY KEY,
    TempDataTypeId INT NOT NULL,
    TempKey NVARCHAR(400) NOT NULL DEFAULT N'',
    Data NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Page view state kept in the database instead of a hidden field (DBCore.ViewStateDB).
CREATE TABLE HB_tblViewState (
    ViewStateId INT IDENTITY(1,1) PRIMARY KEY,
    ViewStateKey NVARCHAR(200) NOT NULL,
    ViewStateData NVARCHAR(MAX) NOT NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The servers of a load-balanced (web farm) installation and the role each plays (DBCore.LoadBalancer). None in
-- a single-server installation.
CREATE TABLE HB_tblServerRoles (
    ServerRoleId INT IDENTITY(1,1) PRIMARY KEY,
    ServerName NVARCHAR(200) NOT NULL,
    RoleName NVARCHAR(100) NOT NULL DEFAULT N''
)
GO

-- Registry values one node set, for the other nodes to apply.
CREATE TABLE HB_tblRegistryUpdates (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    RegistryKey NVARCHAR(400) NOT NULL,
    Value NVARCHAR(1000) NOT NULL DEFAULT N'',
    SourceServer NVARCHAR(100) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The schema version: the core build without dots. The newest row counts.
CREATE TABLE HB_tblDBVersion (
    VersionId INT IDENTITY(1,1) PRIMARY KEY,
    DBVersion NVARCHAR(20) NOT NULL,
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Licences as the activation server answered them: LicenseData holds the licence fields joined by "|"
-- (DBCore.LicenseV2). The newest row with IsCurrent = 1 is the licence. Empty in a new installation.
CREATE TABLE HB_tblLicenses (
    LicenseId INT IDENTITY(1,1) PRIMARY KEY,
    LicenseKey NVARCHAR(200) NOT NULL DEFAULT N'',
    LicenseData NVARCHAR(MAX) NOT NULL,
    IsActivated BIT NOT NULL DEFAULT 1,
    IsCurrent BIT NOT NULL DEFAULT 1,
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The installation id, generated on first use (DBCore.LicenseV2.GetInstallationId).
CREATE TABLE HB_tblInstallation (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    InstallationId NVARCHAR(64) NOT NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- Customers
-- ============================================================================================

-- A customer of a company. OwnerId <> 0: the customer stands for company OwnerId (a reseller's account with
-- its parent company, or the provider's own account). The Client... columns are the customer's own
-- white-label branding. PassportLogin and PassportPassword are stored encrypted. AccessTemplateId: the customer's
-- access template (0: the company's default template, or none).
-- PassportLogin is encrypted in lower case (DBCore.SystemSettings.EncryptLogin), so logins match in any case.
-- WHMCS_UserId: the billing system's client id (0: none). TimeZone: a Windows time-zone id (empty: the
-- company's). DefaultPGID: the payment group (currency) new orders are billed in (0: the company's default).
-- StillCustomer 0: cancelled; IsSuspend with SuspendReason: suspended; StatusChangedByEmployeeId and
-- StatusChangedDate: who last cancelled, suspended or resumed the account, and when.
CREATE TABLE HB_tblCustomers (
    CustomerId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    OwnerId INT NOT NULL DEFAULT 0,
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    CompanyName NVARCHAR(200) NOT NULL DEFAULT N'',
    PrimaryEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    Address1 NVARCHAR(200) NOT NULL DEFAULT N'',
    City NVARCHAR(100) NOT NULL DEFAULT N'',
    State NVARCHAR(100) NOT NULL DEFAULT N'',
    PostalCode NVARCHAR(20) NOT NULL DEFAULT N'',
    CountryId INT NOT NULL DEFAULT 0,
    LocaleId INT NOT NULL DEFAULT 1,
    LanguageId INT NOT NULL DEFAULT 1,
    PassportLogin NVARCHAR(400) NOT NULL DEFAULT N'',
    PassportPassword NVARCHAR(400) NOT NULL DEFAULT N'',
    StillCustomer BIT NOT NULL DEFAULT 1,
    IsSuspend BIT NOT NULL DEFAULT 0,
    IsTaxExempt BIT NOT NULL DEFAULT 0,
    LinkedADUserId INT NOT NULL DEFAULT 0,
    ThemeId INT NOT NULL DEFAULT 0,
    AccessTemplateId INT NOT NULL DEFAULT 0,
    ClientWhiteLabelURL NVARCHAR(400) NOT NULL DEFAULT N'',
    ClientCPLogo NVARCHAR(400) NOT NULL DEFAULT N'',
    CLoginLogo NVARCHAR(400) NOT NULL DEFAULT N'',
    ShowLogoOnHeader BIT NOT NULL DEFAULT 0,
    ClientCPBName NVARCHAR(200) NOT NULL DEFAULT N'',
    ClientCPBackground NVARCHAR(400) NOT NULL DEFAULT N'',
    ClientCWUrl NVARCHAR(400) NOT NULL DEFAULT N'',
    ClientCopyRightText NVARCHAR(400) NOT NULL DEFAULT N'',
    Address2 NVARCHAR(200) NOT NULL DEFAULT N'',
    Province NVARCHAR(100) NOT NULL DEFAULT N'',
    Phone NVARCHAR(50) NOT NULL DEFAULT N'',
    PhoneCountryCode NVARCHAR(10) NOT NULL DEFAULT N'',
    Mobile NVARCHAR(50) NOT NULL DEFAULT N'',
    Fax NVARCHAR(50) NOT NULL DEFAULT N'',
    SecondaryEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    IsPendingForSetup BIT NOT NULL DEFAULT 0,
    SuspendReason NVARCHAR(1000) NOT NULL DEFAULT N'',
    IsFraud BIT NOT NULL DEFAULT 0,
    BillingDay INT NOT NULL DEFAULT 1,
    CustomerNumber NVARCHAR(50) NOT NULL DEFAULT N'',
    VATNumber NVARCHAR(50) NOT NULL DEFAULT N'0',
    WHMCS_UserId INT NOT NULL DEFAULT 0,
    TimeZone NVARCHAR(100) NOT NULL DEFAULT N'',
    DefaultPGID INT NOT NULL DEFAULT 0,
    StatusChangedByEmployeeId INT NOT NULL DEFAULT 0,
    StatusChangedDate DATETIME NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A customer's contacts. PrimaryEmail is stored encrypted in lower case (DBCore.SystemSettings.EncryptLogin):
-- a contact signs in with it (if IsLoginAllowed) and PassportPassword (Utility.Encrypt). WHMCSId: the billing
-- system's (WHMCS) contact id (0: none).
CREATE TABLE HB_tblCustomerContacts (
    ContactId INT IDENTITY(1,1) PRIMARY KEY,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL DEFAULT 0,
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    PrimaryEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    PassportPassword NVARCHAR(400) NOT NULL DEFAULT N'',
    IsLoginAllowed BIT NOT NULL DEFAULT 0,
    Address1 NVARCHAR(400) NOT NULL DEFAULT N'',
    Address2 NVARCHAR(400) NOT NULL DEFAULT N'',
    City NVARCHAR(100) NOT NULL DEFAULT N'',
    State NVARCHAR(100) NOT NULL DEFAULT N'',
    Province NVARCHAR(100) NOT NULL DEFAULT N'',
    Zip NVARCHAR(20) NOT NULL DEFAULT N'',
    CountryId INT NOT NULL DEFAULT 0,
    Phone NVARCHAR(50) NOT NULL DEFAULT N'',
    Mobile NVARCHAR(50) NOT NULL DEFAULT N'',
    Fax NVARCHAR(50) NOT NULL DEFAULT N'',
    WHMCSId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- An access template: a company's named set of allowed permissions for the customer accounts it is given to
-- (DBCore.AccessTemplates; the permission ids are listed there). IsDefault marks the template of customers that
-- have none of their own. A customer with no template and no company default may do everything.
CREATE TABLE HB_tblAccessTemplates (
    AccessTemplateId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    TemplateName NVARCHAR(200) NOT NULL DEFAULT N'',
    IsDefault BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- One row per permission an access template allows.
CREATE TABLE HB_tblAccessTemplatePermissions (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    AccessTemplateId INT NOT NULL,
    PermissionId INT NOT NULL
)
GO

-- ============================================================================================
-- Catalogue and subscriptions
-- ============================================================================================

-- The package types (Utility.Constants.PackageTypes). Trans_Id is the resource key of the type's display name.
CREATE TABLE HB_tblPackageTypes (
    PackageTypeId INT NOT NULL PRIMARY KEY,
    PackageTypeName NVARCHAR(100) NOT NULL DEFAULT N'',
    Trans_Id NVARCHAR(100) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- Packages (plans). PackageTypeId holds Utility.Constants.PackageTypes. IsResellerPackage: a plan sold to
-- resellers (their own hosting), not to end customers. IsSingleVM: a VPS plan of one virtual machine. ADDomainId:
-- the hosted Active Directory domain the plan's accounts live in (AD and SIP plans). CountryID, LocaleID,
-- PartnerProfileID: the market, the culture of the offers and the CSP partner profile of a Microsoft 365 plan
-- (CountryID is also the country of a SIP plan's numbers).
CREATE TABLE HB_tblPackages (
    PackageId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PackageTypeId INT NOT NULL,
    PackageName NVARCHAR(200) NOT NULL DEFAULT N'',
    Description NVARCHAR(1000) NOT NULL DEFAULT N'',
    ProviderId INT NOT NULL DEFAULT 0,
    IsResellerPackage BIT NOT NULL DEFAULT 0,
    IsSingleVM BIT NOT NULL DEFAULT 0,
    ADDomainId INT NOT NULL DEFAULT 0,
    CountryID INT NOT NULL DEFAULT 0,
    LocaleID INT NOT NULL DEFAULT 0,
    PartnerProfileID INT NOT NULL DEFAULT 0,
    WHMCS_ProdId INT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The prices of a package, one per payment group and billing cycle. CycleId is the billing cycle (4 monthly,
-- 8 yearly, 18 one-time… see Utility.ProratedBill); the cycle pickers hold PackagePriceId.
CREATE TABLE HB_tblPackagePrices (
    PackagePriceId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    PGID INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL,
    SetupPrice FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    PercentageDiscount FLOAT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The billing cycles (Utility.ProratedBill): 1 daily, 2 weekly, 3 every two weeks, 4 monthly, 5 every two months,
-- 6 quarterly, 7 half-yearly, 8 yearly, 9 every two years, 10 every three years, 18 one-time. Trans_Id is the
-- resource key of the cycle's name; Months is its length (0: shorter than a month, or one-time). IsDomainCycle:
-- a registration period a domain name can be bought for (whole years).
CREATE TABLE HB_tblBillingCycles (
    CycleId INT NOT NULL PRIMARY KEY,
    CycleName NVARCHAR(100) NOT NULL,
    Trans_Id NVARCHAR(100) NOT NULL DEFAULT N'',
    Months INT NOT NULL DEFAULT 0,
    IsDomainCycle BIT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The plans a customer may switch a package to (the product editors' upgrade and downgrade lists), as the
-- company that set them (CompanyId) sees them. IsUpgrade 0: a downgrade.
CREATE TABLE HB_tblPackageSwitches (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PackageId INT NOT NULL,
    PackageIdToSwitch INT NOT NULL,
    IsUpgrade BIT NOT NULL DEFAULT 1
)
GO

-- The add-on types offered with a package, as the company that set them (CompanyId) sells them.
CREATE TABLE HB_tblPackageAddOns (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PackageId INT NOT NULL,
    AddOnTypeId INT NOT NULL
)
GO

-- The per-resource prices of a package billed by use (mailboxes, users, storage…), per payment group.
CREATE TABLE HB_tblPackageResourcePrices (
    ResourcePriceId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    ResourceName NVARCHAR(200) NOT NULL DEFAULT N'',
    PGID INT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0
)
GO

-- The web stores (order forms) a plan is listed on.
CREATE TABLE HB_tblOrderFormPackages (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    OrderFormId INT NOT NULL,
    PackageId INT NOT NULL
)
GO

-- An add-on type. PackageTypeId: the kind of plan it is sold with. ProductAdvancedOptions: the web-hosting
-- options the add-on changes (such an add-on is not offered as a plain add-on of a web-hosting plan).
-- ServerGroupId: the server group a Skype for Business add-on is provisioned on (0: any). WHMCS_AddOnId: the
-- billing system's (WHMCS) add-on id it is sold as (0: none).
CREATE TABLE HB_tblAddOnTypes (
    AddOnTypeId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    AddOnTypeName NVARCHAR(200) NOT NULL DEFAULT N'',
    Description NVARCHAR(1000) NOT NULL DEFAULT N'',
    PackageTypeId INT NOT NULL DEFAULT 0,
    PlanAddOn BIT NOT NULL DEFAULT 0,
    ProductAdvancedOptions NVARCHAR(200) NOT NULL DEFAULT N'',
    ServerGroupId INT NOT NULL DEFAULT 0,
    WHMCS_AddOnId INT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The prices of an add-on type, one per payment group and billing cycle (as HB_tblPackagePrices for packages).
CREATE TABLE HB_tblAddOnPrices (
    AddOnPriceId INT IDENTITY(1,1) PRIMARY KEY,
    AddOnTypeId INT NOT NULL,
    PGID INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL,
    SetupPrice FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The resources (quotas) a service is measured by, numbered per service (PackageTypeId). Skype for Business
-- (18): 800 users, 801 users per unit of an add-on, 802 Enterprise Voice users, 803 SIP domains.
CREATE TABLE HB_tblResources (
    ResourceId INT NOT NULL PRIMARY KEY,
    PackageTypeId INT NOT NULL,
    ResourceName NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- What a package gives of a resource (Quantity; -1 is unlimited).
CREATE TABLE HB_tblPackageResources (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    ResourceId INT NOT NULL,
    Quantity INT NOT NULL DEFAULT 0
)
GO

-- What one unit of an add-on type gives of a resource (Quantity; -1 is unlimited).
CREATE TABLE HB_tblAddOnTypeResources (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    AddOnTypeId INT NOT NULL,
    ResourceId INT NOT NULL,
    Quantity INT NOT NULL DEFAULT 0
)
GO

-- The components of a Remote Desktop Services package (applications, desktops, user licences), each priced per
-- payment group and billing cycle.
CREATE TABLE HB_tblRDSPackagePrices (
    RDSPackagePriceId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    ComponentName NVARCHAR(200) NOT NULL DEFAULT N'',
    PGId INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    SetupPrice FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0
)
GO

-- The Microsoft 365 (CSP) offers of a Microsoft 365 package, each priced per payment group and billing cycle.
-- OfferId is Microsoft's offer id.
CREATE TABLE HB_tblO365PackageOffers (
    PackageOfferId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    OfferId NVARCHAR(100) NOT NULL DEFAULT N'',
    OfferName NVARCHAR(400) NOT NULL DEFAULT N'',
    PGId INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    SetupPrice FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1,
    MSOfferName NVARCHAR(400) NOT NULL DEFAULT N'',
    IsAddOn BIT NOT NULL DEFAULT 0
)
GO
-- (OfferName: the name the plan sells the offer as; MSOfferName: Microsoft's name of it; IsAddOn: an add-on offer,
-- bought only with another offer of the tenant.)

-- The commercial SaaS products (third-party software sold through the CSP marketplace) of a Microsoft 365
-- package, each priced per payment group and billing cycle. ProductId and SkuId are the marketplace's ids.
CREATE TABLE HB_tblO365PackageSaaSProducts (
    PackageSaaSProductId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    ProductId NVARCHAR(100) NOT NULL DEFAULT N'',
    SkuId NVARCHAR(100) NOT NULL DEFAULT N'',
    ProductName NVARCHAR(400) NOT NULL DEFAULT N'',
    PublisherName NVARCHAR(200) NOT NULL DEFAULT N'',
    PGId INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    SetupPrice FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1,
    SkuTitle NVARCHAR(400) NOT NULL DEFAULT N'',
    CommitmentTerm NVARCHAR(10) NOT NULL DEFAULT N'P1M',
    IsTrial BIT NOT NULL DEFAULT 0
)
GO
-- (One row per price: CommitmentTerm, the ISO 8601 term the price commits to, P1M or P1Y; CycleId, how it is billed
-- within it, 4 monthly, 8 yearly, 18 one-time. SkuTitle: the SKU's name; IsTrial: a free trial SKU.)

-- The prices of the commercial SaaS products a company may sell as a reseller (CompanyId) through a CSP partner
-- profile in a market: one row per price allocated to it, BillingDetails the price as JSON (CommitmentTerm,
-- BillingCycleType, SalePrice, IsSelectedInPackage) (DBCore.O365Hosting.GetResellerCSPAllocatedProductDetails).
CREATE TABLE HB_tblCSPResellerProductPrices (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PartnerProfileId INT NOT NULL,
    CountryId INT NOT NULL DEFAULT 0,
    ProductId NVARCHAR(100) NOT NULL,
    SkuId NVARCHAR(100) NOT NULL,
    BillingDetails NVARCHAR(MAX) NOT NULL
)
GO

-- The SharePoint site templates (TemplateCode as SharePoint names them, e.g. STS#0) and those a SharePoint
-- package offers.
CREATE TABLE HB_tblSharePointTemplates (
    TemplateId INT NOT NULL PRIMARY KEY,
    TemplateName NVARCHAR(200) NOT NULL,
    TemplateCode NVARCHAR(100) NOT NULL,
    Description NVARCHAR(1000) NOT NULL DEFAULT N''
)
GO

CREATE TABLE HB_tblPackageSharePointTemplates (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    TemplateId INT NOT NULL
)
GO

-- The languages a CRM or SharePoint package offers (HostPlatform: BusinessObjects.ResellerHostPlatform, the
-- platform's package type), by the name orders give (LocaleName, e.g. "English"), with the locale id (LCID) the
-- platform's servers know the language by (SPLocaleId, e.g. 1033).
CREATE TABLE HB_tblPackageLocales (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    HostPlatform INT NOT NULL,
    LocaleName NVARCHAR(100) NOT NULL,
    SPLocaleId INT NOT NULL
)
GO

-- The server groups a package's services are set up on (a CRM package: the CRM server groups of
-- HB_tblCRMServerGroupMembers).
CREATE TABLE HB_tblPackageServerGroups (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    ServerGroupId INT NOT NULL
)
GO

-- The CRM servers of a server group and the address the organisations made on each are reached at
-- (IFDSiteUrl, the internet-facing deployment's site).
CREATE TABLE HB_tblCRMServerGroupMembers (
    SGMemberId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupId INT NOT NULL,
    ServerName NVARCHAR(250) NOT NULL DEFAULT N'',
    IFDSiteUrl NVARCHAR(400) NOT NULL,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The site collection of a SharePoint subscription (SubscriptionId), by its address (DBCore.Reports).
CREATE TABLE HB_tblSharePointSites (
    SiteId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    SiteUrl NVARCHAR(400) NOT NULL
)
GO

-- The organisation a CRM (Dynamics CRM hosting) subscription (SubscriptionId) has on the CRM server: the unique
-- name the server knows it by and the name it shows its users (DBCore.Reports).
CREATE TABLE HB_tblCRMOrganizations (
    CRMOrgId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    OrganizationName NVARCHAR(200) NOT NULL,
    DisplayName NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- A domain-name extension. CategoryId: its HB_tblTLDCategories row (0: none). MinimumTerm: the shortest
-- registration in years. RegistrarId: the registrar (HB_tblDomainRegistrars) it is registered and checked at.
CREATE TABLE HB_tblDomainTLDs (
    TLDID INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL DEFAULT 1,
    TLD NVARCHAR(50) NOT NULL,
    CategoryId INT NOT NULL DEFAULT 0,
    MinimumTerm INT NOT NULL DEFAULT 1,
    RegistrarId INT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- The groups TLDs are shown in (generic, country codes, new…).
CREATE TABLE HB_tblTLDCategories (
    CategoryId INT NOT NULL PRIMARY KEY,
    CategoryName NVARCHAR(100) NOT NULL
)
GO

-- The purposes a registrant states for a TLD that asks for one (e.g. the nexus purposes of .us: P1 business
-- for profit … P5 government).
CREATE TABLE HB_tblTLDPurposes (
    PurposeId INT NOT NULL PRIMARY KEY,
    PurposeCode NVARCHAR(20) NOT NULL,
    PurposeName NVARCHAR(200) NOT NULL
)
GO

-- The legal types of registrant a TLD asks for (e.g. .ca: CCO Canadian corporation, CCT citizen…).
CREATE TABLE HB_tblTLDLegalTypes (
    LegalTypeId INT NOT NULL PRIMARY KEY,
    TLD NVARCHAR(50) NOT NULL,
    LegalTypeCode NVARCHAR(20) NOT NULL,
    LegalTypeName NVARCHAR(200) NOT NULL
)
GO

-- The add-on types offered with a TLD (e.g. privacy protection).
CREATE TABLE HB_tblDomainTLDAddOns (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    TLDID INT NOT NULL,
    AddOnTypeId INT NOT NULL
)
GO

-- A company's account at a domain registrar (DomainRegistrars.General): the registrar's API is at the
-- appSetting DomainRegistrarURL. RegistrarType 1: a registrar whose API checks availability; 0: one the panel
-- only records orders for (no check). APIPassword is stored encrypted (Utility.Encrypt).
CREATE TABLE HB_tblDomainRegistrars (
    RegistrarId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    RegistrarName NVARCHAR(100) NOT NULL DEFAULT N'',
    RegistrarType INT NOT NULL DEFAULT 1,
    APIUserName NVARCHAR(200) NOT NULL DEFAULT N'',
    APIPassword NVARCHAR(400) NOT NULL DEFAULT N'',
    IsDefault BIT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A TLD's price for a registration period (Years) in a payment group; CycleId identifies the price row.
CREATE TABLE HB_tblDomainTLDPrices (
    CycleId INT IDENTITY(1,1) PRIMARY KEY,
    TLDID INT NOT NULL,
    PGID INT NOT NULL,
    Years INT NOT NULL DEFAULT 1,
    Price FLOAT NOT NULL DEFAULT 0,
    Discount FLOAT NOT NULL DEFAULT 0,
    TransferPrice FLOAT NOT NULL DEFAULT 0,
    RenewalPrice FLOAT NOT NULL DEFAULT 0
)
GO

-- A reseller company's markup and commission on a catalogue item. ItemType: 1 package, 2 add-on type, 3 TLD.
CREATE TABLE HB_tblResellerMarkups (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    ItemType INT NOT NULL,
    ItemId INT NOT NULL,
    Markup FLOAT NOT NULL DEFAULT 0,
    ComissioninPercentage FLOAT NOT NULL DEFAULT 0
)
GO

-- Where a catalogue item is shown among its kind (DBCore.Products.UpdatePackageDisplayIndex): ItemType 1 a package,
-- 2 an add-on type; the lower DisplayIndex first.
CREATE TABLE HB_tblCatalogueDisplayIndexes (
    ItemType INT NOT NULL,
    ItemId INT NOT NULL,
    DisplayIndex INT NOT NULL DEFAULT 0,
    PRIMARY KEY (ItemType, ItemId)
)
GO

CREATE TABLE HB_tblOrderForms (
    OrderFormId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    FormName NVARCHAR(200) NOT NULL DEFAULT N'',
    ShowMCHeaderFooter BIT NOT NULL DEFAULT 0,
    ShowINETHeaderFooter BIT NOT NULL DEFAULT 0,
    ShowUnified365HeaderFooter BIT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A package sold to a customer: what is billed (quantity, cycle, price) and in which payment group (PGID).
CREATE TABLE HB_tblSoldPackages (
    SoldPackageId INT IDENTITY(1,1) PRIMARY KEY,
    PackageId INT NOT NULL,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    PGID INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    Quantity INT NOT NULL DEFAULT 1,
    Price FLOAT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A subscription: one hosted service account of a customer, of any package type, billed by a sold package.
-- The per-service tables hang off Id. Status holds BusinessObjects.Hosting.Constants.ServiceStatus.
-- VerifyQuota: the provisioning service is to compare what the subscription uses with what it now holds.
CREATE TABLE HB_tblSubscriptions (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    PackageTypeId INT NOT NULL,
    SoldPackageId INT NOT NULL DEFAULT 0,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    SubscriptionName NVARCHAR(200) NOT NULL DEFAULT N'',
    Status INT NOT NULL DEFAULT 0,
    IsPending BIT NOT NULL DEFAULT 0,
    IsSuspended BIT NOT NULL DEFAULT 0,
    IsCancelled BIT NOT NULL DEFAULT 0,
    ResellerPackage BIT NOT NULL DEFAULT 0,
    VerifyQuota BIT NOT NULL DEFAULT 0,
    CreatedByEmployeeId INT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The billing system's (WHMCS) services and the panel accounts they stand for: WHMCSHostingId the WHMCS service
-- (or add-on) id, MPHostingId the subscription (HB_tblSubscriptions.Id) or, for MPHostingTypeId 15, the sold add-on.
CREATE TABLE HB_tblWHMCSToMPHostings (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    WHMCSHostingId INT NOT NULL,
    MPHostingId INT NOT NULL,
    MPHostingTypeId INT NOT NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Work on a subscription (AccountId) queued for the provisioning service: Action (e.g. "SwitchPackage", with the
-- new PackageId and CycleId), who asked (EmployeeId) and why (Comments). Status 0 waiting, 1 done, 2 failed.
-- Priority: the order waiting entries are taken in, lower first. Parameters: what the provisioning service needs
-- besides the account (a new subscription's order as placed, XML), or empty.
CREATE TABLE HB_tblServiceQueue (
    QueueId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    AccountId INT NOT NULL,
    PackageTypeId INT NOT NULL,
    Action NVARCHAR(50) NOT NULL,
    PackageId INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    EmployeeId INT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    Parameters NVARCHAR(MAX) NOT NULL DEFAULT N'',
    Status INT NOT NULL DEFAULT 0,
    Priority INT NOT NULL DEFAULT 1,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    ProcessedDate DATETIME NULL
)
GO

CREATE TABLE HB_tblResellerHostingComments (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    AccountId INT NOT NULL,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    EmployeeId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The history of a sold add-on: who changed it and why.
CREATE TABLE HB_tblAddOnNotes (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SoldAddOnId INT NOT NULL,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    EmployeeId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- An add-on sold on a subscription (AccountId): what is billed (quantity, cycle, price) and in which payment
-- group. Status holds BusinessObjects.Hosting.Constants.ServiceStatus.
CREATE TABLE HB_tblSoldAddOns (
    SoldAddOnId INT IDENTITY(1,1) PRIMARY KEY,
    AddOnTypeId INT NOT NULL,
    AccountId INT NOT NULL,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    PGID INT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    Quantity INT NOT NULL DEFAULT 1,
    Price FLOAT NOT NULL DEFAULT 0,
    Status INT NOT NULL DEFAULT 1,
    IsCancelled BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The Power BI report views of a Microsoft CSP partner profile (CSPProfileId) the panel links to
-- (BusinessObjects.O365.CSP.CSPOperations.GetO365CSPPowerBIViews).
CREATE TABLE HB_tblCSPPowerBIViews (
    ViewId INT IDENTITY(1,1) PRIMARY KEY,
    CSPProfileId INT NOT NULL DEFAULT 0,
    ViewName NVARCHAR(200) NOT NULL,
    ViewLink NVARCHAR(1000) NOT NULL DEFAULT N''
)
GO

-- A subscription's own quantity of a resource, in place of its package's (Quantity; -1 is unlimited).
CREATE TABLE HB_tblSubscriptionResources (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    ResourceId INT NOT NULL,
    Quantity INT NOT NULL DEFAULT 0
)
GO

-- What a subscription of a service the panel keeps no records of uses (ResourceKind: Database, DatabaseUser,
-- PleskDomain, CRMUser, SharePointUser), as its server last counted it; the dashboard sums them.
CREATE TABLE HB_tblSubscriptionResourceUsage (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    ResourceKind NVARCHAR(50) NOT NULL,
    Used INT NOT NULL DEFAULT 0,
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The resources a subscription uses more of than it has, as DBCore.Queue.GetSubscriptionsOverUsed last found them:
-- Allocation its own (or its package's) quantity, NetAllocation with its add-ons (-1 unlimited), Used its use.
CREATE TABLE HB_tblSubscriptionOverUsage (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    ResourceId INT NOT NULL,
    Allocation INT NOT NULL DEFAULT 0,
    NetAllocation INT NOT NULL DEFAULT 0,
    Used INT NOT NULL DEFAULT 0,
    CheckedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A sold add-on's own quantity of a resource per unit, in place of its add-on type's.
CREATE TABLE HB_tblSoldAddOnResources (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SoldAddOnId INT NOT NULL,
    ResourceId INT NOT NULL,
    Quantity INT NOT NULL DEFAULT 0
)
GO

-- A company's Microsoft CSP partner profile, which Microsoft 365 plans are sold through (HB_tblPackages.PartnerProfileID):
-- the partner's tenant and the application the panel calls Microsoft's partner services as (ApplicationSecret encrypted).
CREATE TABLE HB_tblCSPPartnerProfiles (
    PartnerProfileId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    ProfileName NVARCHAR(200) NOT NULL DEFAULT N'',
    PartnerTenantId NVARCHAR(200) NOT NULL DEFAULT N'',
    ApplicationId NVARCHAR(200) NOT NULL DEFAULT N'',
    ApplicationSecret NVARCHAR(1000) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A Microsoft 365 subscription's tenant (SubscriptionId: the subscription): the CSP partner profile it is sold
-- through, the country and the culture (e.g. en-us) of its offers, and whether its billing is deferred.
-- MSAgreementTemplateId: the Microsoft Customer Agreement the customer accepted when ordering.
CREATE TABLE HB_tblO365Hosting (
    O365HostingId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    PartnerProfileId INT NOT NULL DEFAULT 0,
    CountryId INT NOT NULL DEFAULT 0,
    LocaleId NVARCHAR(20) NOT NULL DEFAULT N'',
    DeferBilling BIT NOT NULL DEFAULT 0,
    MSAgreementTemplateId NVARCHAR(100) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The Microsoft tenant of a Microsoft 365 subscription's tenant record (O365HostingId): its name (the tenant's
-- domain, e.g. acme.onmicrosoft.com) and Microsoft's id of it.
CREATE TABLE HB_tblO365Tenants (
    O365HostingId INT NOT NULL PRIMARY KEY,
    TenantName NVARCHAR(256) NOT NULL,
    MicrosoftTenantId NVARCHAR(100) NOT NULL DEFAULT N''
)
GO

-- The CSP subscriptions (offers) a Microsoft 365 subscription's tenant (O365HostingId) has bought through the panel,
-- one row each: the plan's offer (OfferId: HB_tblO365PackageOffers.PackageOfferId, or for a commercial SaaS product
-- its HB_tblO365PackageSaaSProducts row) with the name it is sold as, Microsoft's offer (MSOfferId, "product:sku" for
-- a SaaS product) and subscription (MSSubscriptionId, and for an add-on offer its parent's), the licences
-- (Quantity) and their price, MSStatus (RendaVik.O365.DataModels.Entities.CSP.Order.SubscriptionStatus), SubsAction
-- (BusinessObjects.Constants.O365SubscriptionActions, the action pending), BillingDetails (a SaaS product's price
-- as JSON) and ProvVars (provisioning values as JSON).
CREATE TABLE HB_tblO365HostingDetails (
    O365HostingDetailId INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    OfferId NVARCHAR(100) NOT NULL DEFAULT N'',
    OfferName NVARCHAR(400) NOT NULL DEFAULT N'',
    ParentOfferId NVARCHAR(100) NOT NULL DEFAULT N'0',
    MSOfferId NVARCHAR(200) NOT NULL DEFAULT N'',
    MSOfferName NVARCHAR(400) NOT NULL DEFAULT N'',
    MSSubscriptionId NVARCHAR(50) NOT NULL DEFAULT N'',
    O365ParentSubscriptionId NVARCHAR(50) NOT NULL DEFAULT N'',
    SubscriptionName NVARCHAR(400) NOT NULL DEFAULT N'',
    Quantity INT NOT NULL DEFAULT 0,
    UnitPrice FLOAT NOT NULL DEFAULT 0,
    DiscountInPercent FLOAT NOT NULL DEFAULT 0,
    MSStatus INT NOT NULL DEFAULT 0,
    SubsAction INT NOT NULL DEFAULT 0,
    SubscriptionSetupDate DATETIME NOT NULL DEFAULT (GETDATE()),
    IsProvisioned BIT NOT NULL DEFAULT 0,
    IsUpgraded BIT NOT NULL DEFAULT 0,
    UpgradedFrom NVARCHAR(50) NOT NULL DEFAULT N'0',
    IsCommercialSaaSProduct BIT NOT NULL DEFAULT 0,
    IsTrial BIT NOT NULL DEFAULT 0,
    BillingDetails NVARCHAR(MAX) NOT NULL DEFAULT N'',
    ProvVars NVARCHAR(MAX) NOT NULL DEFAULT N'',
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The CSP subscriptions (offers) of a tenant with the licences bought (Quantity) and assigned to users, as last
-- read from Microsoft's partner services (DBCore.Reports, CSP usage reports).
CREATE TABLE HB_tblCSPSubscriptionUsage (
    UsageId INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    OfferId NVARCHAR(100) NOT NULL DEFAULT N'',
    OfferName NVARCHAR(400) NOT NULL DEFAULT N'',
    Quantity INT NOT NULL DEFAULT 0,
    AssignedLicenses INT NOT NULL DEFAULT 0,
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A tenant's Azure consumption of one day and meter, as last read from Microsoft: the meter's category, the
-- resource, its resource group, Azure subscription and region, the quantity used and its cost.
CREATE TABLE HB_tblAzureUsage (
    UsageId INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    UsageDate DATETIME NOT NULL,
    MeterCategory NVARCHAR(200) NOT NULL DEFAULT N'',
    ResourceName NVARCHAR(400) NOT NULL DEFAULT N'',
    ResourceGroup NVARCHAR(200) NOT NULL DEFAULT N'',
    AzureSubscription NVARCHAR(200) NOT NULL DEFAULT N'',
    Region NVARCHAR(100) NOT NULL DEFAULT N'',
    Quantity FLOAT NOT NULL DEFAULT 0,
    Cost FLOAT NOT NULL DEFAULT 0
)
GO

-- A tenant's Teams Direct Routing calls of one day (their number and minutes), as last read from Microsoft.
CREATE TABLE HB_tblTeamsDirectRoutingUsage (
    UsageId INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    CallDate DATETIME NOT NULL,
    Calls INT NOT NULL DEFAULT 0,
    Minutes FLOAT NOT NULL DEFAULT 0
)
GO

-- A SIP hosting subscription (SubscriptionId: the subscription) and the country of its numbers.
CREATE TABLE HB_tblSIPHosting (
    SIPHostingId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    CountryId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The users and mailboxes of a Microsoft 365 tenant (O365HostingId) as last read from Microsoft 365, keyed by
-- their object id. MemberOf is a JSON array of the names of the user's groups; the mailbox columns hold JSON of
-- RendaVik.O365.DataModels.Constants.MailboxDelegate (an array), AutomaticReply, CalendarPermission and
-- BookingOption; an empty text means not read. Read by BusinessObjects.O365.UserOperations and MailboxOperations.
CREATE TABLE HB_tblO365SyncedUsers (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    ObjectId NVARCHAR(64) NOT NULL,
    MemberOf NVARCHAR(MAX) NOT NULL DEFAULT N'',
    SyncedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

CREATE TABLE HB_tblO365SyncedMailboxes (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    O365HostingId INT NOT NULL,
    ObjectId NVARCHAR(64) NOT NULL,
    MailboxDelegates NVARCHAR(MAX) NOT NULL DEFAULT N'',
    AutomaticReplies NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CalendarPermissions NVARCHAR(MAX) NOT NULL DEFAULT N'',
    BookingOptions NVARCHAR(MAX) NOT NULL DEFAULT N'',
    SyncedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- Billing
-- ============================================================================================

-- A payment group: a company's currency. CurrencyID: its HB_tblCurrencies row.
CREATE TABLE HB_tblPaymentGroups (
    PGID INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PGName NVARCHAR(100) NOT NULL DEFAULT N'',
    CurrencySymbol NVARCHAR(10) NOT NULL DEFAULT N'',
    CurrencyCode NVARCHAR(3) NOT NULL DEFAULT N'',
    CurrencyID INT NOT NULL DEFAULT 0,
    IsDefault BIT NOT NULL DEFAULT 0
)
GO

-- A SEPA direct-debit mandate a customer signed through the SEPA gateway (DBCore.Billing.SaveSEPAMandates), one
-- row per EMandateId: the request the panel sent (entrance code, language, sequence type, maximum amount, the
-- issuer's authentication address, purchase id), the gateway's status answer (StatusResponse, the raw JSON) and,
-- when the debtor's bank accepted it, the acceptance report (debtor, creditor, validation reference, message ids).
-- IsAccepted: an acceptance report came back; IsFailed: none did. IsB2B: a business-to-business mandate (with a
-- maximum amount); IsDefault: the customer's default way to pay.
CREATE TABLE HB_tblSEPAMandates (
    MandateId INT IDENTITY(1,1) PRIMARY KEY,
    CustomerId INT NOT NULL DEFAULT 0,
    CompanyId INT NOT NULL DEFAULT 0,
    PublicKey NVARCHAR(1000) NOT NULL DEFAULT N'',
    DebtorBankId NVARCHAR(50) NOT NULL DEFAULT N'',
    EMandateId NVARCHAR(100) NOT NULL,
    DebtorReference NVARCHAR(100) NOT NULL DEFAULT N'',
    DebtorAccountName NVARCHAR(200) NOT NULL DEFAULT N'',
    DebtorIBAN NVARCHAR(50) NOT NULL DEFAULT N'',
    DebtorSignerName NVARCHAR(200) NOT NULL DEFAULT N'',
    IsAccepted BIT NOT NULL DEFAULT 0,
    IsB2B BIT NOT NULL DEFAULT 0,
    EntranceCode NVARCHAR(100) NOT NULL DEFAULT N'',
    Language NVARCHAR(10) NOT NULL DEFAULT N'',
    SequenceType NVARCHAR(10) NOT NULL DEFAULT N'',
    StatusResponse NVARCHAR(MAX) NOT NULL DEFAULT N'',
    MaxAmount NVARCHAR(50) NOT NULL DEFAULT N'',
    Status NVARCHAR(50) NOT NULL DEFAULT N'',
    TransactionId NVARCHAR(100) NOT NULL DEFAULT N'',
    IsFailed BIT NOT NULL DEFAULT 0,
    IssuerAuthenticationUrl NVARCHAR(1000) NOT NULL DEFAULT N'',
    PurchaseId NVARCHAR(100) NOT NULL DEFAULT N'',
    AcceptedDateTime NVARCHAR(50) NOT NULL DEFAULT N'',
    CreditorId NVARCHAR(100) NOT NULL DEFAULT N'',
    CreditorName NVARCHAR(200) NOT NULL DEFAULT N'',
    CreditorCountry NVARCHAR(10) NOT NULL DEFAULT N'',
    EMandateReason NVARCHAR(200) NOT NULL DEFAULT N'',
    MandateRequestId NVARCHAR(100) NOT NULL DEFAULT N'',
    ValidationReference NVARCHAR(200) NOT NULL DEFAULT N'',
    IsDefault BIT NOT NULL DEFAULT 0,
    InvoiceId NVARCHAR(50) NOT NULL DEFAULT N'',
    Amount NVARCHAR(50) NOT NULL DEFAULT N'',
    EmployeeId NVARCHAR(50) NOT NULL DEFAULT N'',
    ReturnUrl NVARCHAR(1000) NOT NULL DEFAULT N'',
    MessageId NVARCHAR(100) NOT NULL DEFAULT N'',
    MessageNameId NVARCHAR(100) NOT NULL DEFAULT N'',
    OriginalMandateId NVARCHAR(100) NOT NULL DEFAULT N'',
    OriginalMessageId NVARCHAR(100) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Status: 0 unpaid, 1 paid, 2 partly paid, 3 cancelled. Amount includes tax.
CREATE TABLE HB_tblInvoices (
    InvoiceId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    InvoiceTypeId INT NOT NULL DEFAULT 0,
    Amount FLOAT NOT NULL DEFAULT 0,
    PaidAmount FLOAT NOT NULL DEFAULT 0,
    TaxType NVARCHAR(50) NOT NULL DEFAULT N'',
    TaxRate FLOAT NOT NULL DEFAULT 0,
    Tax2Type NVARCHAR(50) NOT NULL DEFAULT N'',
    Tax2Rate FLOAT NOT NULL DEFAULT 0,
    InvoiceDate DATETIME NOT NULL,
    ServiceDate DATETIME NULL,
    Status INT NOT NULL DEFAULT 0,
    SendEmail BIT NOT NULL DEFAULT 1,
    PGID INT NOT NULL DEFAULT 0,
    Notes NVARCHAR(MAX) NOT NULL DEFAULT N'',
    EmployeeId INT NOT NULL DEFAULT 0,
    IsSystemGenerated BIT NOT NULL DEFAULT 0,
    IsShiftedVAT BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

CREATE TABLE HB_tblInvoiceLogs (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL,
    CompanyId INT NOT NULL,
    Amount FLOAT NOT NULL DEFAULT 0,
    Status INT NOT NULL DEFAULT 0,
    EmployeeId INT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    LogDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- An invoice line. AccountId/PackageTypeId: the subscription (or sold add-on, type 15) billed; ItemId the
-- sold package or add-on. IsProrated marks a one-off part-period line; CycleId 18 is a one-off cycle.
-- Price/Amount/TotalAmount are one unit's for one cycle; Quantity units are billed for CycleQuantity cycles.
-- IsCancelled: the line no longer bills its account (Billing.CancelInvoiceItem).
CREATE TABLE HB_tblInvoiceDetails (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL,
    CompanyId INT NOT NULL,
    AccountId INT NOT NULL DEFAULT 0,
    PackageTypeId INT NOT NULL DEFAULT 0,
    ItemId INT NOT NULL DEFAULT 0,
    SetupFee FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    PercentageDiscount FLOAT NOT NULL DEFAULT 0,
    Amount FLOAT NOT NULL DEFAULT 0,
    TotalAmount FLOAT NOT NULL DEFAULT 0,
    InvoicedFromDate DATETIME NULL,
    InvoicedToDate DATETIME NULL,
    IsProrated BIT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    IsSetupFeeInvoiced BIT NOT NULL DEFAULT 0,
    ParentDetailId INT NOT NULL DEFAULT 0,
    IsRecurring BIT NOT NULL DEFAULT 1,
    OInvoicedItemPrice FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemPercentageDiscount FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemAmount FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemTotal FLOAT NOT NULL DEFAULT 0,
    Quantity INT NOT NULL DEFAULT 1,
    CycleQuantity INT NOT NULL DEFAULT 1,
    IsCancelled BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Invoice lines as archived for matching offline payments.
CREATE TABLE HB_tblInvoiceDetailsArchive (
    ArchiveId INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceDetailId INT NOT NULL,
    InvoiceId INT NOT NULL,
    CompanyId INT NOT NULL,
    AccountId INT NOT NULL DEFAULT 0,
    PackageTypeId INT NOT NULL DEFAULT 0,
    ItemId INT NOT NULL DEFAULT 0,
    SetupFee FLOAT NOT NULL DEFAULT 0,
    Price FLOAT NOT NULL DEFAULT 0,
    PercentageDiscount FLOAT NOT NULL DEFAULT 0,
    Amount FLOAT NOT NULL DEFAULT 0,
    TotalAmount FLOAT NOT NULL DEFAULT 0,
    InvoicedFromDate DATETIME NULL,
    InvoicedToDate DATETIME NULL,
    IsProrated BIT NOT NULL DEFAULT 0,
    CycleId INT NOT NULL DEFAULT 0,
    IsSetupFeeInvoiced BIT NOT NULL DEFAULT 0,
    ParentDetailId INT NOT NULL DEFAULT 0,
    IsRecurring BIT NOT NULL DEFAULT 1,
    OInvoicedItemPrice FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemPercentageDiscount FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemAmount FLOAT NOT NULL DEFAULT 0,
    OInvoicedItemTotal FLOAT NOT NULL DEFAULT 0,
    Quantity INT NOT NULL DEFAULT 1,
    ArchivedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

CREATE TABLE HB_tblInvoiceDetailLogs (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceDetailId INT NOT NULL,
    Amount FLOAT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    EmployeeId INT NOT NULL DEFAULT 0,
    IsDeleted BIT NOT NULL DEFAULT 0,
    LogDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A credit given to a customer; RemainingAmount is what is left to apply to invoices.
CREATE TABLE HB_tblCredits (
    CreditId INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL DEFAULT 0,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    ReferenceNo NVARCHAR(100) NOT NULL DEFAULT N'',
    Amount FLOAT NOT NULL DEFAULT 0,
    RemainingAmount FLOAT NOT NULL DEFAULT 0,
    CreditDate DATETIME NOT NULL,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    EmployeeId INT NOT NULL DEFAULT 0,
    IsTaxIncluded BIT NOT NULL DEFAULT 1
)
GO

-- A payment of an invoice (CreditId: the credit applied, 0 for other payments).
CREATE TABLE HB_tblInvoicePayments (
    PaymentId INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL,
    CreditId INT NOT NULL DEFAULT 0,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    Amount FLOAT NOT NULL DEFAULT 0,
    PaymentDate DATETIME NOT NULL DEFAULT (GETDATE()),
    EmployeeId INT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CardId INT NOT NULL DEFAULT 0
)
GO

-- A customer's stored payment card (CardId is what payments made with it keep). CardNumber holds the card's
-- last four digits only; GatewayToken (encrypted) is the payment gateway's reference for charging it.
-- IsEnabled 0: kept for the records of past payments but no longer offered. EncryptedCardNumber: the whole
-- number, encrypted (Utility.Encrypt); CreatedByEmployeeId/CreatedFromIP: who stored the card, from where.
-- CardType is a card type's name (HB_tblCreditCardTypes).
CREATE TABLE HB_tblCreditCards (
    CardId INT IDENTITY(1,1) PRIMARY KEY,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    CardType NVARCHAR(50) NOT NULL DEFAULT N'',
    CardHolderName NVARCHAR(200) NOT NULL DEFAULT N'',
    CardNumber NVARCHAR(4) NOT NULL DEFAULT N'',
    ExpiryMonth INT NOT NULL DEFAULT 0,
    ExpiryYear INT NOT NULL DEFAULT 0,
    GatewayToken NVARCHAR(1000) NOT NULL DEFAULT N'',
    EncryptedCardNumber NVARCHAR(400) NOT NULL DEFAULT N'',
    IsDefault BIT NOT NULL DEFAULT 0,
    IsEnabled BIT NOT NULL DEFAULT 1,
    CreatedByEmployeeId INT NOT NULL DEFAULT 0,
    CreatedFromIP NVARCHAR(50) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The card types customers may store cards of: everyone's (CompanyId 0) or one company's. NumberPattern is the
-- regular expression the card numbers of the type start with.
CREATE TABLE HB_tblCreditCardTypes (
    CardTypeId INT NOT NULL PRIMARY KEY,
    CompanyId INT NOT NULL DEFAULT 0,
    CardTypeName NVARCHAR(50) NOT NULL,
    NumberPattern NVARCHAR(100) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- StatusId: DBCore.Constants.CommissionStatus (0 pending, 1 active, 2 paid, 3 cancelled).
CREATE TABLE HB_tblResellerCommissions (
    CommissionId INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL,
    CompanyId INT NOT NULL,
    StatusId INT NOT NULL DEFAULT 0,
    Amount FLOAT NOT NULL DEFAULT 0,
    CommissionDate DATETIME NOT NULL,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    PGID INT NOT NULL DEFAULT 0
)
GO

CREATE TABLE HB_tblResellerCommissionDetails (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CommissionId INT NOT NULL,
    InvoiceDetailId INT NOT NULL,
    BaseAmount FLOAT NOT NULL DEFAULT 0,
    CommissionPercentage FLOAT NOT NULL DEFAULT 0,
    Markup FLOAT NOT NULL DEFAULT 0,
    CommissionAmount FLOAT NOT NULL DEFAULT 0,
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    Quantity INT NOT NULL DEFAULT 1
)
GO

-- A reseller company's commission ledger. TransTypeId: 0 commission earned, 1 credit issued (taken back), 2 bonus
-- granted, 3 paid out to the reseller (DBCore.ResellerHosting.GetResellerComissionSummary sums them).
CREATE TABLE HB_tblResellerCommissionTrans (
    TransId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    PGID INT NOT NULL DEFAULT 0,
    EmployeeId INT NOT NULL DEFAULT 0,
    Amount FLOAT NOT NULL DEFAULT 0,
    TransDate DATETIME NOT NULL,
    ReferenceId NVARCHAR(100) NOT NULL DEFAULT N'',
    Description NVARCHAR(1000) NOT NULL DEFAULT N'',
    TransTypeId INT NOT NULL DEFAULT 0
)
GO

-- A company's tax rates: for one country, or for all (CountryId 0). Rates in percent.
CREATE TABLE HB_tblTaxRates (
    TaxId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CountryId INT NOT NULL DEFAULT 0,
    TaxType NVARCHAR(50) NOT NULL DEFAULT N'',
    TaxRate FLOAT NOT NULL DEFAULT 0,
    Tax2Type NVARCHAR(50) NOT NULL DEFAULT N'',
    Tax2Rate FLOAT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A company's Avalara AvaTax account (ServiceURL e.g. the AvaTax REST address).
CREATE TABLE HB_tblAvalaraSettings (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    IsEnabled BIT NOT NULL DEFAULT 0,
    ServiceURL NVARCHAR(400) NOT NULL DEFAULT N'',
    AccountId NVARCHAR(100) NOT NULL DEFAULT N'',
    LicenseKey NVARCHAR(200) NOT NULL DEFAULT N'',
    CompanyCode NVARCHAR(100) NOT NULL DEFAULT N'',
    DefaultTaxCode NVARCHAR(50) NOT NULL DEFAULT N''
)
GO

CREATE TABLE HB_tblAvalaraTransactions (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    InvoiceId INT NOT NULL,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    TransactionCode NVARCHAR(100) NOT NULL DEFAULT N'',
    TotalTax FLOAT NOT NULL DEFAULT 0,
    Response NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- Hosted Exchange and virtual servers (as the panel records them)
-- ============================================================================================

-- The groups of Exchange servers new Exchange organisations are placed on. ProviderId: the kind of Exchange
-- deployment the group runs. ADDomainId: the hosted Active Directory domain (HB_tblADDomains) the group's servers
-- are members of (0: none recorded).
CREATE TABLE HB_tblExchangeServerGroups (
    ServerGroupId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupName NVARCHAR(200) NOT NULL DEFAULT N'',
    ProviderId INT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1,
    ADDomainId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- An Exchange server of a server group that runs the mailbox-signature transport agent (ExTAgent.asmx). The agent
-- is known by the address its calls come from (ServerIP) and encrypts what it sends with SecureKey (DBCore.Crypto);
-- SecureKey, ServiceLogin and ServicePassword are stored encrypted (Utility.Encrypt). ServiceLogin/ServicePassword:
-- the account the agent updates Sent Items as; empty: the service account of the group's AD domain.
CREATE TABLE HB_tblExchangeSignatureServers (
    SignatureServerId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupId INT NOT NULL,
    ServerName NVARCHAR(200) NOT NULL DEFAULT N'',
    ServerIP NVARCHAR(64) NOT NULL,
    SecureKey NVARCHAR(400) NOT NULL,
    ServiceLogin NVARCHAR(400) NOT NULL DEFAULT N'',
    ServicePassword NVARCHAR(400) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- An e-mail signature of a server group (DBCore.Exchange2007.Standalone.GetSignatureForSender): HTMLSignature for
-- HTML mail, TextSignature for plain-text and RTF mail, with the placeholders %%DisplayName%%, %%Email%% and
-- %%ServerIP%%. ExternalOnly: added only to mail with a recipient outside the sender's domain.
CREATE TABLE HB_tblMailboxSignatures (
    SignatureId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupId INT NOT NULL,
    SignatureName NVARCHAR(200) NOT NULL DEFAULT N'',
    HTMLSignature NVARCHAR(MAX) NOT NULL DEFAULT N'',
    TextSignature NVARCHAR(MAX) NOT NULL DEFAULT N'',
    ExternalOnly BIT NOT NULL DEFAULT 0,
    IsActive BIT NOT NULL DEFAULT 1,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The mailboxes (by address) a signature is given to; each distinct address with an active signature uses one
-- Mailbox Signature Licence (DBCore.LicenseV2.GetSignatureUseCount).
CREATE TABLE HB_tblMailboxSignatureUsers (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SignatureId INT NOT NULL,
    Email NVARCHAR(400) NOT NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A server of an Exchange server group: ServerAlias (its short name), ServerFQDN, the external name clients
-- reach its Client Access role by (CASExternalFQDN) and the RPC-over-HTTP proxy name Outlook profiles use
-- (RPCVirtualDirectoryFQDN). The panel commands the server through the remote agent (web.config RemoteAgentURL).
CREATE TABLE HB_tblExchangeServerGroupMembers (
    SGMemberId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupId INT NOT NULL,
    ServerAlias NVARCHAR(100) NOT NULL DEFAULT N'',
    ServerFQDN NVARCHAR(250) NOT NULL DEFAULT N'',
    CASExternalFQDN NVARCHAR(250) NOT NULL DEFAULT N'',
    RPCVirtualDirectoryFQDN NVARCHAR(250) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A Client Access array of a server group in a hosting Active Directory domain (its FQDN replaces the
-- server's name in Outlook profiles of that domain's users).
CREATE TABLE HB_tblExchangeCASArrays (
    CASArrayId INT IDENTITY(1,1) PRIMARY KEY,
    ServerGroupId INT NOT NULL,
    ADDomainId INT NOT NULL,
    CASArrayFQDN NVARCHAR(250) NOT NULL DEFAULT N''
)
GO

-- The mailbox databases of a server group's servers that new mailboxes may be placed in.
CREATE TABLE HB_tblExchangeMailboxDatabases (
    DatabaseId INT IDENTITY(1,1) PRIMARY KEY,
    SGMemberId INT NOT NULL,
    DatabaseName NVARCHAR(200) NOT NULL,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- An Exchange organisation: the tenant an Exchange subscription (ExchHostingId: the subscription, package type
-- 16) has on the servers of server group ServerGroupId (mailbox server SGMemberId), in the hosted Active
-- Directory organisation HostedOrgId. OrganizationName is the name the Exchange servers know it by.
CREATE TABLE HB_tblExchangeOrganizations (
    OrganizationId INT IDENTITY(1,1) PRIMARY KEY,
    ExchHostingId INT NOT NULL,
    HostedOrgId INT NOT NULL DEFAULT 0,
    ServerGroupId INT NOT NULL DEFAULT 0,
    SGMemberId INT NOT NULL DEFAULT 0,
    OrganizationName NVARCHAR(200) NOT NULL,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The accepted domains of an Exchange organisation. DomainType: Authoritative, InternalRelay or ExternalRelay;
-- the default domain gives new addresses their domain; RequireTLS: mail relayed for the domain needs TLS.
CREATE TABLE HB_tblExchangeDomains (
    DomainId INT IDENTITY(1,1) PRIMARY KEY,
    OrganizationId INT NOT NULL,
    DomainName NVARCHAR(250) NOT NULL,
    DomainType NVARCHAR(30) NOT NULL DEFAULT N'Authoritative',
    IsDefault BIT NOT NULL DEFAULT 0,
    RequireTLS BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The mailboxes of an Exchange organisation, as the panel created them: the directory user (ADUserId), the
-- display name, UPN, alias and primary address, the mailbox type (User Mailbox, Shared Mailbox, Room Mailbox,
-- Equipment Mailbox, Linked Mailbox), the database, whether it is disabled, and the forwarding last set (for
-- the exports). The mailbox's settings themselves live on the Exchange server.
CREATE TABLE HB_tblExchangeMailboxes (
    MailboxId INT IDENTITY(1,1) PRIMARY KEY,
    OrganizationId INT NOT NULL,
    ADUserId INT NOT NULL DEFAULT 0,
    MailboxDisplayName NVARCHAR(200) NOT NULL DEFAULT N'',
    UPN NVARCHAR(400) NOT NULL,
    Alias NVARCHAR(100) NOT NULL DEFAULT N'',
    EmailAddress NVARCHAR(400) NOT NULL DEFAULT N'',
    MailboxType NVARCHAR(50) NOT NULL DEFAULT N'User Mailbox',
    DatabaseName NVARCHAR(200) NOT NULL DEFAULT N'',
    Disabled BIT NOT NULL DEFAULT 0,
    ForwardingEnabled BIT NOT NULL DEFAULT 0,
    ForwardTo NVARCHAR(400) NOT NULL DEFAULT N'',
    DeliverAndForward BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The permissions granted on a mailbox, as last set through the panel: Permission SendAs, SendOnBehalf,
-- FullAccess or Calendar; Member the UPN of a mailbox or the address of a group (MemberType 1 user, 2 group,
-- DBCore.Constants.ExchangeGroupActionsAccountType); AccessRights: AutoMapping for full access, the calendar role.
CREATE TABLE HB_tblExchangeMailboxPermissions (
    PermissionId INT IDENTITY(1,1) PRIMARY KEY,
    MailboxId INT NOT NULL,
    Permission NVARCHAR(30) NOT NULL,
    Member NVARCHAR(400) NOT NULL,
    MemberType INT NOT NULL DEFAULT 1,
    AccessRights NVARCHAR(100) NOT NULL DEFAULT N''
)
GO

-- The distribution groups of an Exchange organisation. DistributionListType is Utility.Constants.DistributionListType
-- (1 distribution group, 2 mail-enabled security group, 3 room list); LDAPGroup the group's directory path.
CREATE TABLE HB_tblExchangeDistributionLists (
    DistListId INT IDENTITY(1,1) PRIMARY KEY,
    OrganizationId INT NOT NULL,
    DistListName NVARCHAR(200) NOT NULL DEFAULT N'',
    EmailAddress NVARCHAR(400) NOT NULL,
    DistributionListType INT NOT NULL DEFAULT 1,
    LDAPGroup NVARCHAR(1000) NOT NULL DEFAULT N'',
    ManagerUPN NVARCHAR(400) NOT NULL DEFAULT N'',
    RequireSenderAuthentication BIT NOT NULL DEFAULT 1,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The mail contacts of an Exchange organisation (in hosted organisation HostedOrgId): the external address mail
-- goes to, the address inside the organisation (PrimarySMTPEmail), the directory path, phone and country, and
-- whether the contact is disabled or hidden from the address lists; IsMailContact 0 marks a mail user.
CREATE TABLE HB_tblExchangeMailContacts (
    MailContactID INT IDENTITY(1,1) PRIMARY KEY,
    OrganizationId INT NOT NULL,
    HostedOrgId INT NOT NULL DEFAULT 0,
    ADUserId INT NOT NULL DEFAULT 0,
    MailContactDisplayName NVARCHAR(200) NOT NULL DEFAULT N'',
    ExternalEmailAddress NVARCHAR(400) NOT NULL,
    PrimarySMTPEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    ContactLDAPUrl NVARCHAR(1000) NOT NULL DEFAULT N'',
    CountryId INT NOT NULL DEFAULT 0,
    PhoneNumber NVARCHAR(50) NOT NULL DEFAULT N'',
    SIPAddress NVARCHAR(400) NOT NULL DEFAULT N'',
    Disabled BIT NOT NULL DEFAULT 0,
    HideFromOtherALs BIT NOT NULL DEFAULT 0,
    PendingAction NVARCHAR(50) NOT NULL DEFAULT N'',
    IsMailContact BIT NOT NULL DEFAULT 1,
    IsSyncWithBackend BIT NOT NULL DEFAULT 1,
    SetExternalAsPrimary BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The e-mail addresses of an organisation's recipients (RecipientType mailbox, group or contact; RecipientId the
-- row of HB_tblExchangeMailboxes, HB_tblExchangeDistributionLists or HB_tblExchangeMailContacts), one of each
-- recipient's the primary one. An address belongs to one recipient in the whole installation.
CREATE TABLE HB_tblExchangeEmailAddresses (
    AddressId INT IDENTITY(1,1) PRIMARY KEY,
    OrganizationId INT NOT NULL,
    RecipientType NVARCHAR(20) NOT NULL,
    RecipientId INT NOT NULL,
    EmailAddress NVARCHAR(400) NOT NULL,
    IsPrimary BIT NOT NULL DEFAULT 0
)
GO

-- The members of a distribution group: MemberType mailbox, contact, mailuser or distlist and the member's row
-- (MemberId) in its table, with the member's address.
CREATE TABLE HB_tblExchangeDistributionListMembers (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    DistListId INT NOT NULL,
    MemberType NVARCHAR(20) NOT NULL,
    MemberId INT NOT NULL,
    MemberEmail NVARCHAR(400) NOT NULL DEFAULT N''
)
GO

-- Exchange group jobs: work queued on a mailbox, contact or group (AccountId, of AccountType
-- DBCore.Constants.ExchangeGroupActionsAccountType) of an organisation, carried out by
-- BusinessObjects.ExchangeJobHandler. ActionType is the job's action (7/21 add/remove a mailbox to/from the group
-- in Comments, 14/58 a contact, 80/81 a mail user, 15/59 a group, 53 export a PST, 63 import one...); Comments the
-- job's argument; StatusId DBCore.Constants.GroupOperationStatus; LastLogEntry what the last run said.
CREATE TABLE HB_tblExchangeGroupJobs (
    JobId NVARCHAR(40) NOT NULL PRIMARY KEY,
    JobText NVARCHAR(1000) NOT NULL DEFAULT N'',
    CompanyId INT NOT NULL DEFAULT 0,
    CustomerId INT NOT NULL DEFAULT 0,
    ExchHostingId INT NOT NULL DEFAULT 0,
    OrganizationId INT NOT NULL DEFAULT 0,
    AccountId INT NOT NULL DEFAULT 0,
    AccountType INT NOT NULL DEFAULT 1,
    ActionType INT NOT NULL,
    ScheduledDate DATETIME NOT NULL DEFAULT (GETDATE()),
    ActionBy NVARCHAR(400) NOT NULL DEFAULT N'',
    Comments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    JobDescription NVARCHAR(1000) NOT NULL DEFAULT N'',
    ActionData NVARCHAR(400) NOT NULL DEFAULT N'',
    StatusId INT NOT NULL DEFAULT 1,
    LastLogEntry NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The PST export (JobType 53) and import (63) requests of the group jobs (JobId) on the mailbox server SGMemberId:
-- the request's name on the server, its Status (DBCore.Constants.MailboxPSTJobStatus), what the server said and
-- the audit account of whoever cancelled it.
CREATE TABLE HB_tblExchangePSTFiles (
    PSTFileId INT IDENTITY(1,1) PRIMARY KEY,
    JobId NVARCHAR(40) NOT NULL,
    MailboxId INT NOT NULL,
    SGMemberId INT NOT NULL DEFAULT 0,
    JobType INT NOT NULL,
    RequestName NVARCHAR(200) NOT NULL DEFAULT N'',
    FilePath NVARCHAR(1000) NOT NULL DEFAULT N'',
    Status INT NOT NULL DEFAULT 1,
    StatusComments NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CancelledBy NVARCHAR(400) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The PST storage a mailbox's export (UsageType 1) or import (2) takes up, in MB.
CREATE TABLE HB_tblExchangePSTQuotaUsage (
    UsageId INT IDENTITY(1,1) PRIMARY KEY,
    MailboxId INT NOT NULL,
    UsageType INT NOT NULL,
    SizeMB INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The network adapters of a VPS's virtual machine (VPSId: the subscription). NICId is the adapter's name;
-- DNSAddresses and IPAddresses are comma-separated lists; NICType is the adapter kind flag the VPS pages pass;
-- BandwidthTierId 0 means no bandwidth limit; PortId is the host's id of the adapter and VMBackupId the id it was
-- created with.
CREATE TABLE HB_tblVPSAccountsNICSettings (
    NICSettingId INT IDENTITY(1,1) PRIMARY KEY,
    VPSId INT NOT NULL,
    NICId NVARCHAR(100) NOT NULL DEFAULT N'',
    VLanId NVARCHAR(10) NOT NULL DEFAULT N'',
    SwitchName NVARCHAR(200) NOT NULL DEFAULT N'',
    NICType BIT NOT NULL DEFAULT 0,
    DNSAddresses NVARCHAR(1000) NOT NULL DEFAULT N'',
    IPAddresses NVARCHAR(1000) NOT NULL DEFAULT N'',
    SubnetMask NVARCHAR(50) NOT NULL DEFAULT N'',
    Gateway NVARCHAR(50) NOT NULL DEFAULT N'',
    MACAddress NVARCHAR(50) NOT NULL DEFAULT N'',
    BandwidthTierId INT NOT NULL DEFAULT 0,
    PortId NVARCHAR(400) NOT NULL DEFAULT N'',
    VMBackupId NVARCHAR(64) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- Hosted Active Directory (as the panel records it)
-- ============================================================================================

-- A hosted Active Directory domain: its DNS name and NetBIOS name, the service account the panel and the Exchange
-- transport agents act as (ADLogin, ADPassword: stored encrypted, Utility.Encrypt), and the address of the agent of
-- its directory (AgentURL, http://host:port/; empty: the installation's agent, appSetting RemoteAgentURL).
CREATE TABLE HB_tblADDomains (
    ADDomainId INT IDENTITY(1,1) PRIMARY KEY,
    DomainName NVARCHAR(200) NOT NULL,
    DomainNETBIOS NVARCHAR(50) NOT NULL DEFAULT N'',
    ADLogin NVARCHAR(400) NOT NULL DEFAULT N'',
    ADPassword NVARCHAR(400) NOT NULL DEFAULT N'',
    AgentURL NVARCHAR(400) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A customer's hosted organisation: an organisational unit of a hosted domain. OUInternalName is the unit's unique
-- name (its OU= part), OULDAPURL its path (LDAP://OU=…,DC=…), UPNSuffix the domain of its users' logon
-- names. OnPremisesOUName: the customer's own (on-premises) unit the AD Sync agent uploads into this one.
-- SubscriptionId, PlanId and ServiceTypeId: the subscription, package and package type the unit was made for (0:
-- none).
CREATE TABLE HB_tblHostedOrganizations (
    HostedOrgId INT IDENTITY(1,1) PRIMARY KEY,
    ADDomainId INT NOT NULL,
    CustomerId INT NOT NULL,
    CompanyId INT NOT NULL,
    OrganizationName NVARCHAR(200) NOT NULL DEFAULT N'',
    OUInternalName NVARCHAR(200) NOT NULL,
    OULDAPURL NVARCHAR(1000) NOT NULL DEFAULT N'',
    UPNSuffix NVARCHAR(200) NOT NULL DEFAULT N'',
    OnPremisesOUName NVARCHAR(400) NOT NULL DEFAULT N'',
    SubscriptionId INT NOT NULL DEFAULT 0,
    PlanId INT NOT NULL DEFAULT 0,
    ServiceTypeId INT NOT NULL DEFAULT 3,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

CREATE TABLE HB_tblADUserAccountTypes (
    AccountTypeId INT NOT NULL PRIMARY KEY,
    AccountTypeName NVARCHAR(100) NOT NULL DEFAULT N'',
    PasswordLength INT NOT NULL DEFAULT 10,
    PasswordMustMeetComplexity BIT NOT NULL DEFAULT 1
)
GO

-- A user of a hosted organisation. UserLDAPURL is its path (LDAP://CN=…,OU=…), UPName its logon name;
-- Password is stored encrypted (Utility.Encrypt); MustChangePassword: the password must be changed at next logon;
-- OnPremisesUserSID: the on-premises user the AD Sync agent uploaded it from (empty: made in the panel).
-- FirstName, LastName and AlternateEmail (where a user's notices go, e.g. PST download links); Locked: the user is
-- locked out; PasswordLastSet: when the panel last set its password.
CREATE TABLE HB_tblADUsers (
    ADUserId INT IDENTITY(1,1) PRIMARY KEY,
    ADDomainId INT NOT NULL DEFAULT 0,
    HostedOrgId INT NOT NULL DEFAULT 0,
    CustomerId INT NOT NULL DEFAULT 0,
    UserLDAPURL NVARCHAR(1000) NOT NULL DEFAULT N'',
    UPName NVARCHAR(400) NOT NULL DEFAULT N'',
    DisplayName NVARCHAR(200) NOT NULL DEFAULT N'',
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    AlternateEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    AccountTypeId INT NOT NULL DEFAULT 1,
    Enabled BIT NOT NULL DEFAULT 1,
    Locked BIT NOT NULL DEFAULT 0,
    PasswordLastSet DATETIME NULL,
    Password NVARCHAR(400) NOT NULL DEFAULT N'',
    MustChangePassword BIT NOT NULL DEFAULT 0,
    OnPremisesUserSID NVARCHAR(200) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- A group of a hosted organisation. OnPremisesGroupSID: the on-premises group the AD Sync agent uploaded it from.
-- Its members are kept by the directory.
CREATE TABLE HB_tblADGroups (
    ADGroupId INT IDENTITY(1,1) PRIMARY KEY,
    ADDomainId INT NOT NULL,
    HostedOrgId INT NOT NULL,
    CustomerId INT NOT NULL,
    GroupName NVARCHAR(200) NOT NULL,
    GroupLDAPURL NVARCHAR(1000) NOT NULL,
    OnPremisesGroupSID NVARCHAR(200) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

CREATE TABLE HB_tblADPasswordPolicies (
    PolicyId INT IDENTITY(1,1) PRIMARY KEY,
    HostedOrgId INT NOT NULL,
    MinPasswordLength INT NOT NULL DEFAULT 8,
    PasswordMustMeetComplexityRequirements BIT NOT NULL DEFAULT 1,
    MaxPasswordAgeDays INT NOT NULL DEFAULT 0,
    PasswordHistoryCount INT NOT NULL DEFAULT 0
)
GO

-- ============================================================================================
-- Skype for Business (Lync): organisations, users, policies, telephony (DBCore.OCS)
-- ============================================================================================

-- A Skype for Business subscription's organisation (SubscriptionId: the subscription): the name the Skype4B
-- server knows it by and the hosted Active Directory organisation its users belong to (0: none).
CREATE TABLE HB_tblLyncHosting (
    LyncHostingId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    OrgName NVARCHAR(200) NOT NULL DEFAULT N'',
    HostedOrgId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The SIP domains of a subscription; one is its default.
CREATE TABLE HB_tblLyncSIPDomains (
    SIPDomainId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    DomainName NVARCHAR(250) NOT NULL,
    IsDefault BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The Skype4B users of a subscription, by SIP address (user@SIP domain).
CREATE TABLE HB_tblLyncUsers (
    LyncUserId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    SIPAddress NVARCHAR(400) NOT NULL,
    FirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LastName NVARCHAR(100) NOT NULL DEFAULT N'',
    DisplayName NVARCHAR(200) NOT NULL DEFAULT N'',
    EnterpriseVoiceEnabled BIT NOT NULL DEFAULT 0,
    IsEnabled BIT NOT NULL DEFAULT 1,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The sold add-ons (of the user's subscription) a user is assigned to.
CREATE TABLE HB_tblLyncUserAddOns (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    LyncUserId INT NOT NULL,
    SoldAddOnId INT NOT NULL
)
GO

-- The Skype4B policies of a subscription (SoldAddOnId 0) or of a sold add-on, one row per kind: PolicyType is
-- the name of the BusinessObjects.Hosting.ServiceMangement.Policies property (ClientPolicy, ConferencingPolicy…).
CREATE TABLE HB_tblLyncPolicies (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    SoldAddOnId INT NOT NULL DEFAULT 0,
    PolicyType NVARCHAR(50) NOT NULL,
    PolicyName NVARCHAR(200) NOT NULL DEFAULT N''
)
GO

-- The DID (phone number) specification of a subscription (SoldAddOnId 0) or sold add-on: how many numbers of a
-- country, area and number type it includes.
CREATE TABLE HB_tblLyncDIDSets (
    DIDSetId INT IDENTITY(1,1) PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    SoldAddOnId INT NOT NULL DEFAULT 0,
    CountryId INT NOT NULL,
    Area NVARCHAR(100) NOT NULL DEFAULT N'',
    NumberType NVARCHAR(50) NOT NULL DEFAULT N'',
    Quantity INT NOT NULL DEFAULT 1
)
GO

-- A customer's phone group: the numbers the customer's Skype4B users may get (one group per customer).
CREATE TABLE HB_tblOCSPhoneGroups (
    PhoneGroupId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    GroupName NVARCHAR(200) NOT NULL DEFAULT N'',
    Description NVARCHAR(400) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Phone numbers: the provider's pool (PhoneGroupId 0) and those given to a phone group. LyncUserId is the user
-- whose line the number is (0: none). PhoneNumber is unique, as the caller wrote it without spaces and dashes.
CREATE TABLE HB_tblOCSPhoneNumbers (
    PhoneNumberId INT IDENTITY(1,1) PRIMARY KEY,
    PhoneNumber NVARCHAR(20) NOT NULL,
    CountryId INT NOT NULL DEFAULT 0,
    Area NVARCHAR(100) NOT NULL DEFAULT N'',
    NumberType NVARCHAR(50) NOT NULL DEFAULT N'',
    PhoneGroupId INT NOT NULL DEFAULT 0,
    LyncUserId INT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- Group jobs of a subscription (JobId, a GUID): ActionTypeId is a Skype4B scheduler job type
-- (BusinessObjects.Constants.SchedulerJobTypes), Parameters its values joined by "×". Status holds
-- DBCore.Constants.GroupOperationStatus; Total, Succeeded and Failed count the job's items, Errors says why items
-- failed (one line each).
CREATE TABLE HB_tblLyncJobs (
    JobId NVARCHAR(40) NOT NULL PRIMARY KEY,
    SubscriptionId INT NOT NULL,
    ActionTypeId INT NOT NULL,
    Parameters NVARCHAR(MAX) NOT NULL DEFAULT N'',
    Status INT NOT NULL DEFAULT 1,
    Total INT NOT NULL DEFAULT 0,
    Succeeded INT NOT NULL DEFAULT 0,
    Failed INT NOT NULL DEFAULT 0,
    Errors NVARCHAR(MAX) NOT NULL DEFAULT N'',
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- VPS servers and guests (RemoteServer.VPS.HyperV)
-- ============================================================================================

-- A server that hosts VPS guests (a Hyper-V host, or another platform), commanded through the agent at
-- AgentURL (http://host:port/). ProviderId is BusinessObjects.Constants.VPSProvider: 1 Hyper-V, 2 VMware,
-- 3 CloudStack, 4 DigitalOcean, 5 AtmosphereOnline, 6 Alternative.
CREATE TABLE HB_tblVPSServers (
    VPSServerId INT IDENTITY(1,1) PRIMARY KEY,
    ServerName NVARCHAR(200) NOT NULL DEFAULT N'',
    ProviderId INT NOT NULL DEFAULT 1,
    AgentURL NVARCHAR(400) NOT NULL DEFAULT N''
)
GO

-- A software-defined network (SDN) a company, or one of its customers (CustomerId; 0 for the company's own), has
-- subscribed to for its virtual machines (DBCore.SDN); SubscriptionId is the subscription that bills it.
CREATE TABLE HB_tblSDNSubscriptions (
    SDNSubscriptionId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL DEFAULT 0,
    SubscriptionId INT NOT NULL DEFAULT 0,
    NetworkName NVARCHAR(200) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A sealed (generalised) guest image VPSs are made from. SealedImageTypeId 2 = a Linux guest, 1 = Windows.
-- CopyFileType is passed to the host with every file copied into a guest made from the image.
CREATE TABLE HB_tblVPSSealedImages (
    SealedImageId INT IDENTITY(1,1) PRIMARY KEY,
    ImageName NVARCHAR(200) NOT NULL DEFAULT N'',
    SealedImageTypeId INT NOT NULL DEFAULT 1,
    CopyFileType NVARCHAR(50) NOT NULL DEFAULT N''
)
GO

-- What the WHMCS client area shows of a VPS (VPSId: the subscription): Details, the text of the machine (empty:
-- its operating system), and, when ShowVMCredsInWHMCS, its administrator's user name and password (both stored
-- encrypted, Utility.Encrypt) (DBCore.VPSHosting.GetVPSHostingDetailForWHMCS).
CREATE TABLE HB_tblVPSWHMCSDetails (
    VPSId INT NOT NULL PRIMARY KEY,
    Details NVARCHAR(1000) NOT NULL DEFAULT N'',
    ShowVMCredsInWHMCS BIT NOT NULL DEFAULT 0,
    AdministratorUserName NVARCHAR(400) NOT NULL DEFAULT N'',
    AdministratorPassword NVARCHAR(400) NOT NULL DEFAULT N''
)
GO

-- A VPS: the virtual machine VMID/VMName on server VPSServerId, its folder on that server (floppy image and
-- configuration files are written there), the image it was made from and the state the panel shows:
-- VPSState 1 = on (as last asked), 2 = error (VPSStateDescription says why); CurrentJobInstanceId is the job of
-- the last state change asked of the server, '' when none is followed.
CREATE TABLE HB_tblVPSAccounts (
    VPSId INT IDENTITY(1,1) PRIMARY KEY,
    VPSServerId INT NOT NULL DEFAULT 0,
    VMID NVARCHAR(100) NOT NULL DEFAULT N'',
    VMName NVARCHAR(200) NOT NULL DEFAULT N'',
    OnDiskVHDFolderName NVARCHAR(400) NOT NULL DEFAULT N'',
    OperatingSystem NVARCHAR(200) NOT NULL DEFAULT N'',
    SealedImageId INT NOT NULL DEFAULT 0,
    SealedImageTypeId INT NOT NULL DEFAULT 1,
    CurrentJobInstanceId NVARCHAR(100) NOT NULL DEFAULT N'',
    VPSState INT NOT NULL DEFAULT 1,
    VPSStateDescription NVARCHAR(MAX) NOT NULL DEFAULT N'',
    UpdatedDate DATETIME NULL
)
GO

-- ============================================================================================
-- Help desk
-- ============================================================================================

-- A help-desk ticket of a company's customer, handled by AssignedEmployeeId (0: nobody yet).
CREATE TABLE HB_tblTickets (
    TicketId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL,
    AssignedEmployeeId INT NOT NULL DEFAULT 0,
    Subject NVARCHAR(400) NOT NULL DEFAULT N'',
    IsClosed BIT NOT NULL DEFAULT 0,
    CreatedDate DATETIME NOT NULL DEFAULT (GETDATE()),
    ClosedDate DATETIME NULL
)
GO

-- ============================================================================================
-- Spam filters
-- ============================================================================================

-- A spam-filter server (ServerType "OSS" for the open-source filter) and the agent it is commanded through
-- (AgentURL). SecurityKey (encrypted) is the secret the server sends to ask for a re-initialisation;
-- LastReinitDate when it last did (DBCore.SPAMFilters.Common).
CREATE TABLE HB_tblSpamFilterServers (
    ServerId INT IDENTITY(1,1) PRIMARY KEY,
    ServerName NVARCHAR(200) NOT NULL,
    ServerType NVARCHAR(20) NOT NULL DEFAULT N'OSS',
    AgentURL NVARCHAR(400) NOT NULL DEFAULT N'',
    SecurityKey NVARCHAR(400) NOT NULL DEFAULT N'',
    IsActive BIT NOT NULL DEFAULT 1,
    LastReinitDate DATETIME NULL
)
GO

-- A company's MimeCast (e-mail security) API settings (DBCore.MimeCast): the API's address (empty: appSetting
-- MimeCastAPIURL), the access key and the secret key (encrypted, Utility.Encrypt).
CREATE TABLE HB_tblMimeCastAPISettings (
    CompanyId INT NOT NULL PRIMARY KEY,
    APIUrl NVARCHAR(400) NOT NULL DEFAULT N'',
    AccessKey NVARCHAR(200) NOT NULL DEFAULT N'',
    SecretKey NVARCHAR(400) NOT NULL DEFAULT N''
)
GO

-- A customer's MimeCast account (DBCore.MimeCastAccount): AccountCode its code at MimeCast (empty until created
-- there); the organisation, its primary domain, technical contact, administrator password (encrypted), number of
-- users, products (PackagesIds the ids, Packages "Name[id]"), mail platform and retention days. IsDeleted once
-- deleted at MimeCast; UpdatedBy the (encrypted) audit account of the last change.
CREATE TABLE HB_tblMimeCastAccounts (
    AccountId INT IDENTITY(1,1) PRIMARY KEY,
    AccountCode NVARCHAR(100) NOT NULL DEFAULT N'',
    CompanyId INT NOT NULL,
    CustomerId INT NOT NULL DEFAULT 0,
    UserName NVARCHAR(200) NOT NULL DEFAULT N'',
    CompanyName NVARCHAR(200) NOT NULL DEFAULT N'',
    CompanyRegistrationNumber NVARCHAR(100) NOT NULL DEFAULT N'',
    Address NVARCHAR(400) NOT NULL DEFAULT N'',
    City NVARCHAR(100) NOT NULL DEFAULT N'',
    State NVARCHAR(100) NOT NULL DEFAULT N'',
    Zip NVARCHAR(20) NOT NULL DEFAULT N'',
    Country NVARCHAR(2) NOT NULL DEFAULT N'',
    Phone NVARCHAR(50) NOT NULL DEFAULT N'',
    PrimaryDomainName NVARCHAR(255) NOT NULL DEFAULT N'',
    ContactId INT NOT NULL DEFAULT 0,
    ContactName NVARCHAR(200) NOT NULL DEFAULT N'',
    ContactEmail NVARCHAR(255) NOT NULL DEFAULT N'',
    Password NVARCHAR(400) NOT NULL DEFAULT N'',
    NumberOfUsers INT NOT NULL DEFAULT 0,
    PackagesIds NVARCHAR(400) NOT NULL DEFAULT N'',
    Packages NVARCHAR(MAX) NOT NULL DEFAULT N'',
    SelectedMailPlatform INT NOT NULL DEFAULT 0,
    UmbrellaAccounts NVARCHAR(400) NOT NULL DEFAULT N'',
    MaximumRetention INT NOT NULL DEFAULT 0,
    IsDeleted BIT NOT NULL DEFAULT 0,
    UpdatedBy NVARCHAR(400) NOT NULL DEFAULT N'',
    UpdatedDate DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- The technical contacts the provider gives MimeCast for the accounts it creates; IsDefault marks the one accounts
-- made for WHMCS orders get (DBCore.MimeCastTechnicalContacts).
CREATE TABLE HB_tblMimeCastTechnicalContacts (
    ContactId INT IDENTITY(1,1) PRIMARY KEY,
    ContactName NVARCHAR(200) NOT NULL DEFAULT N'',
    ContactEmail NVARCHAR(255) NOT NULL DEFAULT N'',
    IsDefault BIT NOT NULL DEFAULT 0
)
GO

-- ============================================================================================
-- Sales
-- ============================================================================================

-- The kinds of sales lead; a web form names its kind by LeadTypeName (BusinessObjects.Sales.LeadType).
CREATE TABLE HB_tblLeadTypes (
    LeadTypeId INT NOT NULL PRIMARY KEY,
    LeadTypeName NVARCHAR(100) NOT NULL,
    IsActive BIT NOT NULL DEFAULT 1
)
GO

-- A sales lead of a company from a public web form (BusinessObjects.Sales.Lead). IsEnterprisePaid and
-- IsCloudPBXPaid: the lead paid for the Enterprise or the Cloud PBX offer; IsBulkEmailEnabled: the address
-- receives bulk mail (0 once unsubscribed).
CREATE TABLE HB_tblLeads (
    LeadId INT IDENTITY(1,1) PRIMARY KEY,
    CompanyId INT NOT NULL,
    LeadTypeId INT NOT NULL DEFAULT 0,
    LeadSubject NVARCHAR(400) NOT NULL DEFAULT N'',
    LeadFirstName NVARCHAR(100) NOT NULL DEFAULT N'',
    LeadLastName NVARCHAR(100) NOT NULL DEFAULT N'',
    LeadEmail NVARCHAR(400) NOT NULL DEFAULT N'',
    LeadBusinessPhone NVARCHAR(50) NOT NULL DEFAULT N'',
    LeadMobilePhone NVARCHAR(50) NOT NULL DEFAULT N'',
    LeadCompanyName NVARCHAR(200) NOT NULL DEFAULT N'',
    LeadAddress1 NVARCHAR(200) NOT NULL DEFAULT N'',
    LeadAddress2 NVARCHAR(200) NOT NULL DEFAULT N'',
    LeadCity NVARCHAR(100) NOT NULL DEFAULT N'',
    LeadZIPPostalCode NVARCHAR(20) NOT NULL DEFAULT N'',
    LeadWebsite NVARCHAR(400) NOT NULL DEFAULT N'',
    LeadDescription NVARCHAR(MAX) NOT NULL DEFAULT N'',
    IsEnterprisePaid BIT NOT NULL DEFAULT 0,
    IsCloudPBXPaid BIT NOT NULL DEFAULT 0,
    IsBulkEmailEnabled BIT NOT NULL DEFAULT 1,
    LeadDateCreated DATETIME NOT NULL DEFAULT (GETDATE())
)
GO

-- ============================================================================================
-- Seed
-- ============================================================================================

INSERT INTO HB_tblDBVersion (DBVersion, UpdatedDate) VALUES (N'851520', GETDATE())
GO

INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (1, N'en-us', N'English', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (2, N'de-de', N'Deutsch', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (3, N'fr-fr', N'Français', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (4, N'es-es', N'Español', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (5, N'nl-nl', N'Nederlands', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (6, N'it-it', N'Italiano', 1)
INSERT INTO HB_tblLanguages (LanguageId, Code, Name, IsActive) VALUES (7, N'pt-br', N'Português (Brasil)', 1)
GO

INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (1, N'en-us', N'English (United States)', N'.', N',', N'0,000.00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (2, N'en-gb', N'English (United Kingdom)', N'.', N',', N'0,000.00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (3, N'de-de', N'Deutsch (Deutschland)', N',', N'.', N'0.000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (4, N'fr-fr', N'Français (France)', N',', N' ', N'0 000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (5, N'es-es', N'Español (España)', N',', N'.', N'0.000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (6, N'nl-nl', N'Nederlands (Nederland)', N',', N'.', N'0.000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (7, N'it-it', N'Italiano (Italia)', N',', N'.', N'0.000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (8, N'pt-br', N'Português (Brasil)', N',', N'.', N'0.000,00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (9, N'en-au', N'English (Australia)', N'.', N',', N'0,000.00', 1)
INSERT INTO HB_tblLocales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString, IsActive) VALUES (10, N'en-in', N'English (India)', N'.', N',', N'0,000.00', 1)
GO

INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (1, N'United States', N'US', N'USA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (2, N'Canada', N'CA', N'CAN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (3, N'Mexico', N'MX', N'MEX')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (4, N'Brazil', N'BR', N'BRA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (5, N'Argentina', N'AR', N'ARG')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (6, N'United Kingdom', N'GB', N'GBR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (7, N'Ireland', N'IE', N'IRL')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (8, N'France', N'FR', N'FRA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (9, N'Germany', N'DE', N'DEU')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (10, N'Netherlands', N'NL', N'NLD')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (11, N'Belgium', N'BE', N'BEL')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (12, N'Luxembourg', N'LU', N'LUX')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (13, N'Switzerland', N'CH', N'CHE')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (14, N'Austria', N'AT', N'AUT')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (15, N'Italy', N'IT', N'ITA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (16, N'Spain', N'ES', N'ESP')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (17, N'Portugal', N'PT', N'PRT')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (18, N'Denmark', N'DK', N'DNK')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (19, N'Sweden', N'SE', N'SWE')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (20, N'Norway', N'NO', N'NOR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (21, N'Finland', N'FI', N'FIN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (22, N'Poland', N'PL', N'POL')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (23, N'Czechia', N'CZ', N'CZE')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (24, N'Hungary', N'HU', N'HUN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (25, N'Romania', N'RO', N'ROU')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (26, N'Greece', N'GR', N'GRC')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (27, N'Türkiye', N'TR', N'TUR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (28, N'Ukraine', N'UA', N'UKR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (29, N'Israel', N'IL', N'ISR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (30, N'United Arab Emirates', N'AE', N'ARE')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (31, N'Saudi Arabia', N'SA', N'SAU')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (32, N'Egypt', N'EG', N'EGY')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (33, N'South Africa', N'ZA', N'ZAF')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (34, N'Nigeria', N'NG', N'NGA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (35, N'Kenya', N'KE', N'KEN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (36, N'India', N'IN', N'IND')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (37, N'Pakistan', N'PK', N'PAK')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (38, N'China', N'CN', N'CHN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (39, N'Hong Kong', N'HK', N'HKG')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (40, N'Japan', N'JP', N'JPN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (41, N'South Korea', N'KR', N'KOR')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (42, N'Singapore', N'SG', N'SGP')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (43, N'Malaysia', N'MY', N'MYS')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (44, N'Thailand', N'TH', N'THA')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (45, N'Indonesia', N'ID', N'IDN')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (46, N'Philippines', N'PH', N'PHL')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (47, N'Viet Nam', N'VN', N'VNM')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (48, N'Australia', N'AU', N'AUS')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (49, N'New Zealand', N'NZ', N'NZL')
INSERT INTO HB_tblCountries (CountryId, CountryName, Country_ISO_2, Country_ISO_3) VALUES (50, N'Russia', N'RU', N'RUS')
GO

INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (1, 1, N'California', N'CA')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (2, 1, N'Florida', N'FL')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (3, 1, N'New York', N'NY')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (4, 1, N'Texas', N'TX')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (5, 1, N'Washington', N'WA')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (6, 2, N'British Columbia', N'BC')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (7, 2, N'Ontario', N'ON')
INSERT INTO HB_tblStates (StateId, CountryId, StateName, StateCode) VALUES (8, 2, N'Quebec', N'QC')
GO

INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'US', 1, N'', 1, N'^\d{5}(-\d{4})?$', N'99999 or 99999-9999')
INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'CA', 1, N'AB,BC,MB,NB,NL,NS,NT,NU,ON,PE,QC,SK,YT', 1, N'^[A-Za-z]\d[A-Za-z] ?\d[A-Za-z]\d$', N'A9A 9A9')
INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'AU', 1, N'ACT,NSW,NT,QLD,SA,TAS,VIC,WA', 1, N'^\d{4}$', N'9999')
INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'NL', 0, N'', 1, N'^\d{4} ?[A-Za-z]{2}$', N'9999 AA')
INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'DE', 0, N'', 1, N'^\d{5}$', N'99999')
INSERT INTO HB_tblCountryAddressRules (Country_ISO_2, IsStateRequired, StateCodes, IsPostalCodeRequired, PostalCodeRegex, PostalCodeMask) VALUES (N'GB', 0, N'', 1, N'^[A-Za-z]{1,2}\d[A-Za-z\d]? ?\d[A-Za-z]{2}$', N'A9 9AA, A99 9AA, AA9 9AA or AA99 9AA')
GO

INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (1, N'US Dollar', N'$', N'USD')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (2, N'Euro', N'€', N'EUR')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (3, N'Pound Sterling', N'£', N'GBP')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (4, N'Canadian Dollar', N'$', N'CAD')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (5, N'Australian Dollar', N'$', N'AUD')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (6, N'Indian Rupee', N'₹', N'INR')
INSERT INTO HB_tblCurrencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) VALUES (7, N'Yen', N'¥', N'JPY')
GO

INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (1, N'Dateline Standard Time', N'(UTC-12:00) International Date Line West', -720)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (2, N'Hawaiian Standard Time', N'(UTC-10:00) Hawaii', -600)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (3, N'Alaskan Standard Time', N'(UTC-09:00) Alaska', -540)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (4, N'Pacific Standard Time', N'(UTC-08:00) Pacific Time (US & Canada)', -480)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (5, N'US Mountain Standard Time', N'(UTC-07:00) Arizona', -420)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (6, N'Mountain Standard Time', N'(UTC-07:00) Mountain Time (US & Canada)', -420)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (7, N'Central Standard Time', N'(UTC-06:00) Central Time (US & Canada)', -360)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (8, N'Eastern Standard Time', N'(UTC-05:00) Eastern Time (US & Canada)', -300)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (9, N'Atlantic Standard Time', N'(UTC-04:00) Atlantic Time (Canada)', -240)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (10, N'E. South America Standard Time', N'(UTC-03:00) Brasilia', -180)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (11, N'Argentina Standard Time', N'(UTC-03:00) City of Buenos Aires', -180)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (12, N'UTC', N'(UTC) Coordinated Universal Time', 0)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (13, N'GMT Standard Time', N'(UTC+00:00) Dublin, Edinburgh, Lisbon, London', 0)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (14, N'W. Europe Standard Time', N'(UTC+01:00) Amsterdam, Berlin, Bern, Rome, Stockholm, Vienna', 60)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (15, N'Romance Standard Time', N'(UTC+01:00) Brussels, Copenhagen, Madrid, Paris', 60)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (16, N'Central Europe Standard Time', N'(UTC+01:00) Belgrade, Bratislava, Budapest, Ljubljana, Prague', 60)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (17, N'GTB Standard Time', N'(UTC+02:00) Athens, Bucharest', 120)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (18, N'FLE Standard Time', N'(UTC+02:00) Helsinki, Kyiv, Riga, Sofia, Tallinn, Vilnius', 120)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (19, N'South Africa Standard Time', N'(UTC+02:00) Harare, Pretoria', 120)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (20, N'Egypt Standard Time', N'(UTC+02:00) Cairo', 120)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (21, N'Russian Standard Time', N'(UTC+03:00) Moscow, St. Petersburg', 180)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (22, N'Arab Standard Time', N'(UTC+03:00) Kuwait, Riyadh', 180)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (23, N'Arabian Standard Time', N'(UTC+04:00) Abu Dhabi, Muscat', 240)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (24, N'Pakistan Standard Time', N'(UTC+05:00) Islamabad, Karachi', 300)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (25, N'India Standard Time', N'(UTC+05:30) Chennai, Kolkata, Mumbai, New Delhi', 330)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (26, N'SE Asia Standard Time', N'(UTC+07:00) Bangkok, Hanoi, Jakarta', 420)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (27, N'China Standard Time', N'(UTC+08:00) Beijing, Chongqing, Hong Kong, Urumqi', 480)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (28, N'Singapore Standard Time', N'(UTC+08:00) Kuala Lumpur, Singapore', 480)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (29, N'Tokyo Standard Time', N'(UTC+09:00) Osaka, Sapporo, Tokyo', 540)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (30, N'AUS Eastern Standard Time', N'(UTC+10:00) Canberra, Melbourne, Sydney', 600)
INSERT INTO HB_tblTimeZones (TimeZoneId, TimeZone, DisplayName, UTCOffsetMinutes) VALUES (31, N'New Zealand Standard Time', N'(UTC+12:00) Auckland, Wellington', 720)
GO

INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (1, N'SharePoint', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (2, N'Exchange', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (3, N'Server Hosting', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (4, N'VPS', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (5, N'Skype for Business', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (6, N'Office 365', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (7, N'Remote Desktop Services', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (8, N'Work Folders', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (9, N'Work Folder Service Plan', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (10, N'SIP Hosting', 1)
INSERT INTO HB_tblModules (ModuleId, ModuleName, IsEnable) VALUES (11, N'Hosted Voice', 1)
GO

SET IDENTITY_INSERT HB_tblThemes ON
INSERT INTO HB_tblThemes (ThemeId, ThemeName, CssClass, IsDefaultTheme, Status) VALUES (1, N'Default', N'theme-default', 1, 1)
INSERT INTO HB_tblThemes (ThemeId, ThemeName, CssClass, IsDefaultTheme, Status) VALUES (2, N'Dark', N'theme-dark', 0, 1)
INSERT INTO HB_tblThemes (ThemeId, ThemeName, CssClass, IsDefaultTheme, Status) VALUES (3, N'Ocean', N'theme-ocean', 0, 1)
SET IDENTITY_INSERT HB_tblThemes OFF
GO

INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (1, N'Web Hosting', N'strSharedHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (2, N'Miscellaneous Products', N'strMiscProductTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (3, N'Active Directory', N'strADHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (5, N'Dedicated Servers', N'strDedicatedServersTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (8, N'SSL Certificates', N'strSSLCertificatesTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (10, N'Domain Names', N'strDomainRegistrationTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (14, N'Dynamics CRM', N'strDynamicCRMHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (16, N'Hosted Exchange', N'strExchangeHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (17, N'SharePoint', N'strSharePointdHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (18, N'Skype for Business', N'strsfbLyncHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (19, N'Virtual Servers', N'strVPSHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (20, N'Hosted Voice', N'strHostedVoice', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (21, N'Microsoft 365', N'strO365HostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (22, N'Remote Desktop Services', N'strRDSHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (23, N'Work Folders', N'strWFHostingTitle', 1)
INSERT INTO HB_tblPackageTypes (PackageTypeId, PackageTypeName, Trans_Id, IsActive) VALUES (24, N'SIP Hosting', N'strSIPHostingTitle', 1)
GO

INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (1, N'Daily', N'strDaily', 0, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (2, N'Weekly', N'strWeekly', 0, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (3, N'Every two weeks', N'strBiWeekly', 0, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (4, N'Monthly', N'strMonthly', 1, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (5, N'Every two months', N'strBiMonthly', 2, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (6, N'Quarterly', N'strQuarterly', 3, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (7, N'Half-yearly', N'strSemiAnnually', 6, 0)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (8, N'Yearly', N'strAnnually', 12, 1)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (9, N'Every two years', N'strBiennially', 24, 1)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (10, N'Every three years', N'strTriennially', 36, 1)
INSERT INTO HB_tblBillingCycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle) VALUES (18, N'One time', N'strOneTime', 0, 0)
GO

INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (282, 16, N'Resource mailboxes')
INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (285, 16, N'User mailboxes')
INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (326, 16, N'Shared mailboxes')
GO

INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (800, 18, N'Skype for Business users')
INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (801, 18, N'Skype for Business users per add-on unit')
INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (802, 18, N'Enterprise Voice users')
INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (803, 18, N'SIP domains')
GO

INSERT INTO HB_tblResources (ResourceId, PackageTypeId, ResourceName) VALUES (2100, 21, N'Hosted server organisation linked with the tenant')
GO

INSERT INTO HB_tblADUserAccountTypes (AccountTypeId, AccountTypeName, PasswordLength, PasswordMustMeetComplexity) VALUES (1, N'Standard user', 10, 0)
INSERT INTO HB_tblADUserAccountTypes (AccountTypeId, AccountTypeName, PasswordLength, PasswordMustMeetComplexity) VALUES (2, N'Privileged user', 14, 1)
INSERT INTO HB_tblADUserAccountTypes (AccountTypeId, AccountTypeName, PasswordLength, PasswordMustMeetComplexity) VALUES (3, N'Service account', 26, 1)
GO

INSERT INTO HB_tblResellerSignupSettings (LanguageId, SubscriptionResellerLabel, CommissionResellerLabel) VALUES (1, N'Subscription Reseller', N'Commission Reseller')
GO

INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (1, N'Contact Us', 1)
INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (2, N'Free Trial', 1)
INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (3, N'Quote Request', 1)
INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (26, N'Enterprise', 1)
INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (27, N'Cloud PBX', 1)
INSERT INTO HB_tblLeadTypes (LeadTypeId, LeadTypeName, IsActive) VALUES (28, N'Teams Signup', 1)
GO

-- Company 1: the provider.
SET IDENTITY_INSERT HB_tblCompanies ON
INSERT INTO HB_tblCompanies (CompanyId, ParentCompanyId, CName, CompanyName, FirstName, LastName, CPURL, WhiteLabelURL, IsActive, ResellerType, TimeZone, LocaleId, LanguageId,
    CPLogo, ShowLogoOnHeader, CLoginLogo, CPBGImage, CPFaviconImage, CPBName, CWURL, CopyRightText, Show4thLevelLoginLink,
    SendAppCrashEmailTo, PurchaseResourcesExternalLink, SendEmailOptionChecked, ExportFileAs, ShowCustomerNumber, PermenantDeleteCustomer,
    CustomerNumberTitle, CCCPortalTitle, PortalTitle, SupportEmail, CountryId, CreatedDate)
VALUES (1, 0, N'RendaVik, Inc.', N'RendaVik, Inc.', N'Panel', N'Administrator', N'', N'', 1, 0, N'Pacific Standard Time', 1, 1,
    N'/App_Themes/Default/Images/icons/logo.png', 0, N'/App_Themes/Default/Images/icons/logo.png', N'', N'/images/Icons/favicon.ico', N'TalriRel', N'http://www.rendavik.example', N'&copy;&nbsp;RendaVik, Inc.', 0,
    N'', N'', 0, N'0', 0, 0,
    N'Customer Number', N'', N'', N'', 1, GETDATE())
SET IDENTITY_INSERT HB_tblCompanies OFF
GO

INSERT INTO HB_tblCompanySettings (CompanyId, BillingOn, BillingSendInvEmail, ShiftedVATEnabledForReseller, AdvancedBillingEnabled, WHMCSEnabled,
    HelpDeskEnabled, OnlineHelpEnabled, WebHostingEnabled, MiscProductEnabled, DedicatedProductEnabled, DataCenterEnabled, DirectoryServicesEnabled,
    DNSProvidersEnabled, DomainRegistrarsEnabled, SSLVendorsEnabled, MigrationDirectorEnabled, NetworkEyeEnabled, MimeCastEnabled, SectigoModule,
    CaldavikCustomPagesEnabled, ExchangeEnabled, WirelessEnabled, SharepointEnabled, CRMEnabled, LyncEnabled, VPSEnabled, Office365Enabled, RDSEnabled,
    WorkfoldersEnabled, SIPHostingEnabled, HostedVoiceEnabled, DefaultMailboxTemplateID, CommissionResellerLabel, SubscriptionResellerLabel, PasswordPolicy)
VALUES (1, 1, 1, 0, 0, 0,
    0, 1, 1, 1, 1, 0, 1,
    0, 0, 0, 0, 0, 0, 0,
    0, 1, 1, 1, 1, 1, 1, 1, 1,
    1, 1, 1, 0, N'Commission Reseller', N'Subscription Reseller', N'True|True|True|True|12')
GO

SET IDENTITY_INSERT HB_tblPaymentGroups ON
INSERT INTO HB_tblPaymentGroups (PGID, CompanyId, PGName, CurrencySymbol, CurrencyCode, CurrencyID, IsDefault) VALUES (1, 1, N'US Dollar', N'$', N'USD', 1, 1)
INSERT INTO HB_tblPaymentGroups (PGID, CompanyId, PGName, CurrencySymbol, CurrencyCode, CurrencyID, IsDefault) VALUES (2, 1, N'Euro', N'€', N'EUR', 2, 0)
SET IDENTITY_INSERT HB_tblPaymentGroups OFF
GO

-- The card types of the payment cards customers store.
INSERT INTO HB_tblCreditCardTypes (CardTypeId, CompanyId, CardTypeName, NumberPattern) VALUES (1, 0, N'Visa', N'^4')
INSERT INTO HB_tblCreditCardTypes (CardTypeId, CompanyId, CardTypeName, NumberPattern) VALUES (2, 0, N'MasterCard', N'^(5[1-5]|2[2-7])')
INSERT INTO HB_tblCreditCardTypes (CardTypeId, CompanyId, CardTypeName, NumberPattern) VALUES (3, 0, N'American Express', N'^3[47]')
INSERT INTO HB_tblCreditCardTypes (CardTypeId, CompanyId, CardTypeName, NumberPattern) VALUES (4, 0, N'Discover', N'^6(011|5)')
GO

SET IDENTITY_INSERT HB_tblRoles ON
INSERT INTO HB_tblRoles (RoleId, CompanyId, RoleName, IsSuperAdmin, IsReadOnly) VALUES (1, 1, N'Super Admin', 1, 0)
INSERT INTO HB_tblRoles (RoleId, CompanyId, RoleName, IsSuperAdmin, IsReadOnly) VALUES (2, 1, N'Read Only', 0, 1)
SET IDENTITY_INSERT HB_tblRoles OFF
GO

-- The administrator and the API user of company 1.
-- The administrator signs in as "admin@talrirel.example" with the password "TalriRel-Admin1": login and password
-- are stored encrypted with the EncryptionKey that Web.config ships (an installation that changes the key sets them
-- again). Change the password after installing.
-- The API user signs in as "apiuser" with the password "ApiUser-Pass1", from 127.0.0.1 only, stored the same way.
SET IDENTITY_INSERT HB_tblEmployees ON
INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName, LastName, PrimaryEmail, PassportLogin, PassportPassword, LinkedADUserId,
    LocaleId, LanguageId, IsStillEmployee, IsDefault, IsProviderAdminEmployee, IsAPIUser, APIAllowedIPs, CreatedDate)
VALUES (1, 1, 1, N'Panel', N'Administrator', N'admin@talrirel.example', N'dUrpwNgaLSeoVQrABgWxNNXYuwYotmquvObBDDU4qCg=', N'ZhPWD08Q++PeTNDKscQkog==', 0, 1, 1, 1, 1, 1, 0, N'', GETDATE())
INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName, LastName, PrimaryEmail, PassportLogin, PassportPassword, LinkedADUserId,
    LocaleId, LanguageId, IsStillEmployee, IsDefault, IsProviderAdminEmployee, IsAPIUser, APIAllowedIPs, CreatedDate)
VALUES (2, 1, 1, N'API', N'User', N'', N'+Kdzwqvy6YU7cZyHwGMUaA==', N'jb0BrCe2Mfct/DkD8fwnjg==', 0, 1, 1, 1, 0, 0, 1, N'127.0.0.1', GETDATE())
SET IDENTITY_INSERT HB_tblEmployees OFF
GO

-- The provider's own customer account (OwnerId 1): the account staff of company 1 act as.
-- PassportLogin and PassportPassword: encrypted value set at first start (left empty here).
SET IDENTITY_INSERT HB_tblCustomers ON
INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CompanyName, PrimaryEmail, CountryId, LocaleId, LanguageId,
    PassportLogin, PassportPassword, StillCustomer, CreatedDate)
VALUES (1, 1, 1, N'RendaVik', N'Provider', N'RendaVik, Inc.', N'', 1, 1, 1, N'', N'', 1, GETDATE())
SET IDENTITY_INSERT HB_tblCustomers OFF
GO

SET IDENTITY_INSERT HB_tblSkins ON
INSERT INTO HB_tblSkins (SkinId, CompanyId, SkinName, SkinTheme, SkinColor, FontColor, SidebarAndBreadcrumbBackgroundColor, WizardActiveLinkColor,
    ButtonBackgroundColor, NavPillsBackgroundColor, BreadCrumbCustomSpanColor, BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio,
    BorderRightAndBorderBottomColorOfLabelBeforeCheckbox, AnchorColorOfContentNotDisabled, BackgroundColorOfTableStripedStoreHeader,
    BorderBottomColorOfExpandableItem, BackgroundCodorOfLabelCount, PreConfigured)
VALUES (1, 1, N'Default', N'theme-default', N'#1f5c99', N'#ffffff', N'#f2f5f8', N'#1f5c99', N'#1f5c99', N'#1f5c99', N'#1f5c99', N'#1f5c99',
    N'#1f5c99', N'#1f5c99', N'#e8eef5', N'#d0d8e0', N'#1f5c99', 1)
INSERT INTO HB_tblSkins (SkinId, CompanyId, SkinName, SkinTheme, SkinColor, FontColor, SidebarAndBreadcrumbBackgroundColor, WizardActiveLinkColor,
    ButtonBackgroundColor, NavPillsBackgroundColor, BreadCrumbCustomSpanColor, BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio,
    BorderRightAndBorderBottomColorOfLabelBeforeCheckbox, AnchorColorOfContentNotDisabled, BackgroundColorOfTableStripedStoreHeader,
    BorderBottomColorOfExpandableItem, BackgroundCodorOfLabelCount, PreConfigured)
VALUES (2, 1, N'Dark', N'theme-dark', N'#22262b', N'#e6e6e6', N'#2d3238', N'#4fa3e0', N'#4fa3e0', N'#4fa3e0', N'#4fa3e0', N'#4fa3e0',
    N'#4fa3e0', N'#4fa3e0', N'#33383e', N'#444a51', N'#4fa3e0', 1)
INSERT INTO HB_tblSkins (SkinId, CompanyId, SkinName, SkinTheme, SkinColor, FontColor, SidebarAndBreadcrumbBackgroundColor, WizardActiveLinkColor,
    ButtonBackgroundColor, NavPillsBackgroundColor, BreadCrumbCustomSpanColor, BorderColorOfLabelAfterCheckboxAndBeforeAfterRadio,
    BorderRightAndBorderBottomColorOfLabelBeforeCheckbox, AnchorColorOfContentNotDisabled, BackgroundColorOfTableStripedStoreHeader,
    BorderBottomColorOfExpandableItem, BackgroundCodorOfLabelCount, PreConfigured)
VALUES (3, 1, N'Ocean', N'theme-ocean', N'#006d77', N'#ffffff', N'#edf6f9', N'#006d77', N'#83c5be', N'#006d77', N'#006d77', N'#006d77',
    N'#006d77', N'#006d77', N'#e0f0f1', N'#c5dfe1', N'#e29578', 1)
SET IDENTITY_INSERT HB_tblSkins OFF
GO

-- The catalogue of company 1: plans with their prices, add-ons, TLDs and their prices, the domain registrars.
SET IDENTITY_INSERT HB_tblPackages ON
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description) VALUES (1, 1, 1, N'Web Basic', N'One web site, 5 GB')
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description) VALUES (2, 1, 1, N'Web Pro', N'Ten web sites, 50 GB')
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description) VALUES (3, 1, 16, N'Exchange Standard', N'50 GB mailboxes')
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description, IsResellerPackage) VALUES (4, 1, 16, N'Exchange for Resellers', N'Mailboxes resold by a reseller', 1)
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description, CountryID, LocaleID, PartnerProfileID) VALUES (5, 1, 21, N'Microsoft 365 Business', N'Microsoft 365 through CSP', 1, 1, 1)
INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName, Description) VALUES (6, 1, 17, N'SharePoint Team', N'Team sites')
SET IDENTITY_INSERT HB_tblPackages OFF
GO

INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (1, 1, 4, 0, 5)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (1, 1, 8, 0, 50)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (1, 2, 4, 0, 4.5)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (2, 1, 4, 10, 12)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price, PercentageDiscount) VALUES (2, 1, 8, 10, 120, 10)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (3, 1, 4, 0, 4)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (4, 1, 4, 0, 3)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (5, 1, 4, 0, 0)
INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, SetupPrice, Price) VALUES (6, 1, 4, 0, 8)
GO

INSERT INTO HB_tblPackageSwitches (CompanyId, PackageId, PackageIdToSwitch, IsUpgrade) VALUES (1, 1, 2, 1)
INSERT INTO HB_tblPackageSwitches (CompanyId, PackageId, PackageIdToSwitch, IsUpgrade) VALUES (1, 2, 1, 0)
INSERT INTO HB_tblPackageResourcePrices (PackageId, ResourceName, PGID, Price) VALUES (3, N'Mailbox', 1, 2)
GO

SET IDENTITY_INSERT HB_tblAddOnTypes ON
INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId) VALUES (1, 1, N'Extra storage 10 GB', 1)
INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId, ProductAdvancedOptions) VALUES (2, 1, N'PHP version choice', 1, N'PHPVersion')
INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId) VALUES (3, 1, N'Archive mailbox', 16)
INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId) VALUES (4, 1, N'Privacy protection', 10)
INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId, ServerGroupId) VALUES (5, 1, N'Dial-in conferencing', 18, 1)
SET IDENTITY_INSERT HB_tblAddOnTypes OFF
GO

INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (1, 1, 4, 0, 2)
INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (1, 1, 8, 0, 20)
INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (2, 1, 4, 0, 1)
INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (3, 1, 4, 0, 1.5)
INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (4, 1, 8, 0, 5)
INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, SetupPrice, Price) VALUES (5, 1, 4, 0, 3)
INSERT INTO HB_tblPackageAddOns (CompanyId, PackageId, AddOnTypeId) VALUES (1, 1, 1)
INSERT INTO HB_tblPackageAddOns (CompanyId, PackageId, AddOnTypeId) VALUES (1, 1, 2)
INSERT INTO HB_tblPackageAddOns (CompanyId, PackageId, AddOnTypeId) VALUES (1, 3, 3)
GO

INSERT INTO HB_tblO365PackageOffers (PackageId, OfferId, OfferName, PGId, CycleId, Price) VALUES (5, N'6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E01', N'Business Basic', 1, 4, 6)
INSERT INTO HB_tblO365PackageOffers (PackageId, OfferId, OfferName, PGId, CycleId, Price) VALUES (5, N'6D1F6C4B-7D8E-4B6A-9E0A-1A2B3C4D5E02', N'Business Standard', 1, 4, 12.5)
INSERT INTO HB_tblO365PackageSaaSProducts (PackageId, ProductId, SkuId, ProductName, PublisherName, PGId, CycleId, Price) VALUES (5, N'SAAS-0001', N'0001', N'Backup for Microsoft 365', N'Example Software', 1, 4, 3)
INSERT INTO HB_tblOrderForms (CompanyId, FormName) VALUES (1, N'Web store')
INSERT INTO HB_tblOrderFormPackages (OrderFormId, PackageId) VALUES (1, 5)
GO

INSERT INTO HB_tblSharePointTemplates (TemplateId, TemplateName, TemplateCode, Description) VALUES (1, N'Team Site', N'STS#0', N'A site for a team to share documents and lists')
INSERT INTO HB_tblSharePointTemplates (TemplateId, TemplateName, TemplateCode, Description) VALUES (2, N'Blank Site', N'STS#1', N'A site with no lists or libraries')
INSERT INTO HB_tblSharePointTemplates (TemplateId, TemplateName, TemplateCode, Description) VALUES (3, N'Document Center', N'BDR#0', N'A site to manage documents')
INSERT INTO HB_tblSharePointTemplates (TemplateId, TemplateName, TemplateCode, Description) VALUES (4, N'Community Site', N'COMMUNITY#0', N'A discussion site')
INSERT INTO HB_tblPackageSharePointTemplates (PackageId, TemplateId) VALUES (6, 1)
INSERT INTO HB_tblPackageSharePointTemplates (PackageId, TemplateId) VALUES (6, 3)
GO

INSERT INTO HB_tblTLDCategories (CategoryId, CategoryName) VALUES (1, N'Generic')
INSERT INTO HB_tblTLDCategories (CategoryId, CategoryName) VALUES (2, N'Country code')
INSERT INTO HB_tblTLDPurposes (PurposeId, PurposeCode, PurposeName) VALUES (1, N'P1', N'Business use for profit')
INSERT INTO HB_tblTLDPurposes (PurposeId, PurposeCode, PurposeName) VALUES (2, N'P2', N'Non-profit business, club, association, religious organisation')
INSERT INTO HB_tblTLDPurposes (PurposeId, PurposeCode, PurposeName) VALUES (3, N'P3', N'Personal use')
INSERT INTO HB_tblTLDPurposes (PurposeId, PurposeCode, PurposeName) VALUES (4, N'P4', N'Educational purposes')
INSERT INTO HB_tblTLDPurposes (PurposeId, PurposeCode, PurposeName) VALUES (5, N'P5', N'Government purposes')
INSERT INTO HB_tblTLDLegalTypes (LegalTypeId, TLD, LegalTypeCode, LegalTypeName) VALUES (1, N'ca', N'CCO', N'Corporation (Canada or Canadian province or territory)')
INSERT INTO HB_tblTLDLegalTypes (LegalTypeId, TLD, LegalTypeCode, LegalTypeName) VALUES (2, N'ca', N'CCT', N'Canadian citizen')
INSERT INTO HB_tblTLDLegalTypes (LegalTypeId, TLD, LegalTypeCode, LegalTypeName) VALUES (3, N'ca', N'RES', N'Permanent resident of Canada')
INSERT INTO HB_tblTLDLegalTypes (LegalTypeId, TLD, LegalTypeCode, LegalTypeName) VALUES (4, N'ca', N'ABO', N'Aboriginal peoples (individuals or groups) indigenous to Canada')
GO

-- Registrar 1 checks availability through its API (its API login and password are set when installing);
-- registrar 2 is one the panel only records orders for.
SET IDENTITY_INSERT HB_tblDomainRegistrars ON
INSERT INTO HB_tblDomainRegistrars (RegistrarId, CompanyId, RegistrarName, RegistrarType, APIUserName, IsDefault) VALUES (1, 1, N'Registrar API', 1, N'', 1)
INSERT INTO HB_tblDomainRegistrars (RegistrarId, CompanyId, RegistrarName, RegistrarType, APIUserName, IsDefault) VALUES (2, 1, N'Manual registrations', 0, N'', 0)
SET IDENTITY_INSERT HB_tblDomainRegistrars OFF
GO

SET IDENTITY_INSERT HB_tblDomainTLDs ON
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (1, 1, N'com', 1, 1, 1)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (2, 1, N'net', 1, 1, 1)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (3, 1, N'org', 1, 1, 1)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (4, 1, N'us', 2, 1, 1)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (5, 1, N'ca', 2, 1, 1)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (6, 1, N'de', 2, 1, 2)
INSERT INTO HB_tblDomainTLDs (TLDID, CompanyId, TLD, CategoryId, MinimumTerm, RegistrarId) VALUES (7, 1, N'io', 1, 2, 1)
SET IDENTITY_INSERT HB_tblDomainTLDs OFF
GO

INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (1, 1, 1, 12, 0, 10, 13)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (1, 1, 2, 24, 5, 10, 26)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (1, 2, 1, 11, 0, 9, 12)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (2, 1, 1, 14, 0, 12, 15)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (3, 1, 1, 13, 0, 11, 14)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (4, 1, 1, 9, 0, 9, 10)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (5, 1, 1, 15, 0, 15, 16)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (6, 2, 1, 8, 0, 0, 9)
INSERT INTO HB_tblDomainTLDPrices (TLDID, PGID, Years, Price, Discount, TransferPrice, RenewalPrice) VALUES (7, 1, 2, 90, 0, 45, 46)
INSERT INTO HB_tblDomainTLDAddOns (TLDID, AddOnTypeId) VALUES (1, 4)
GO

-- ============================================================================================
-- BusinessObjects (RendaVik.TalriRel.BusinessObjects.CommonEF): session log and the bandwidth tiers
-- of virtual network adapters. Added by the business-layer branch; no seed rows.
-- ============================================================================================

-- The session-log settings. Sign-ins are logged only while a row exists (none by default).
CREATE TABLE Hb_tblSessionSettings (
    Id INT IDENTITY(1,1) PRIMARY KEY
)
GO

-- One sign-in: the account and its kind, where from, when the session started, was last used and ended.
-- LoginId is the value of the "Login" cookie; signing out or switching accounts ends the latest entry with it.
CREATE TABLE Hb_tblSessionDetails (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    Account NVARCHAR(256) NOT NULL DEFAULT N'',
    AccountType NVARCHAR(50) NOT NULL DEFAULT N'',
    LoggedInViaADAccount BIT NOT NULL DEFAULT 0,
    CompanyId INT NOT NULL DEFAULT 0,
    CustomerId INT NOT NULL DEFAULT 0,
    StartDateTimeUtc DATETIME NOT NULL,
    EndDateTimeUtc DATETIME NOT NULL,
    LastInteractionDateTimeUtc DATETIME NOT NULL,
    SessionId NVARCHAR(100) NOT NULL DEFAULT N'',
    IP NVARCHAR(64) NOT NULL DEFAULT N'',
    Activity NVARCHAR(MAX) NOT NULL DEFAULT N'',
    LoginId NVARCHAR(100) NOT NULL DEFAULT N'',
    BrowserInfo NVARCHAR(512) NOT NULL DEFAULT N''
)
GO

-- A bandwidth tier for a virtual machine's network adapter: reserved (MinMbps) and maximum (MaxMbps)
-- bandwidth in megabits per second. A NIC added with TierId 0 has no limit.
CREATE TABLE Hb_tblVPSVNICBandWidthTiers (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    MinMbps INT NOT NULL DEFAULT 0,
    MaxMbps INT NOT NULL DEFAULT 0
)
GO
