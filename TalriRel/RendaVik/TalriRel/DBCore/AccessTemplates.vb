Imports System.Data.SqlClient
Imports System.Reflection

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' What an account may do in the panel: one Boolean property per permission, read once from the
    ''' access template that applies to the account. An access template (HB_tblAccessTemplates) is a
    ''' company's named set of allowed permission ids (HB_tblAccessTemplatePermissions); a customer
    ''' has one (HB_tblCustomers.AccessTemplateId), or else the company's default template. A
    ''' reseller's staff work under the template of the reseller's client account with its parent
    ''' company. An account with no template at all, and the provider's own staff (no customer), may
    ''' do everything. The permission ids are the ones staff permissions use too: Helper narrows a
    ''' template to an employee's own permissions by setting the properties.
    ''' </summary>
    <Serializable>
    Public Class AccessTemplates

#Region "Permissions"

        ' Each property is True when the template allows the permission id given in the constructor.
        Public Property AddonsPurchaseAllowedinCCC As Boolean
        Public Property AddOWAPolicyAllowed As Boolean
        Public Property ADManage As Boolean
        ''' <summary>
        ''' ADOrganizationRemove and OrgRemoveAllowed are both filled from permission id 361, so
        ''' right after construction they always hold the same value. Only a later assignment
        ''' through one of the setters can make them differ, and a template has no way to grant one
        ''' of them without the other.
        ''' </summary>
        Public Property ADOrganizationRemove As Boolean
        Public Property ADSecurityGroupAdd As Boolean
        Public Property ADSecurityGroupManage As Boolean
        Public Property ADSecurityGroupRemove As Boolean
        Public Property ADUserAdd As Boolean
        Public Property ADUserAutoDelete As Boolean
        Public Property ADUserEdit As Boolean
        Public Property ADUserRemove As Boolean
        Public Property AllowAuditing As Boolean
        Public Property AllowChangingMailboxType As Boolean
        Public Property AllowComplianceManagement As Boolean
        ''' <summary>
        ''' AllowContactToChangePassword and AllowCustomerToChangePassword both read id 94, so a
        ''' template grants or denies them together. They can part only if a caller assigns one of
        ''' them after the object is built.
        ''' </summary>
        Public Property AllowContactToChangePassword As Boolean
        ''' <summary>
        ''' Names do not imply a hierarchy. AllowCRMBUAdd reads 392 and AllowCRMBUManage reads 391,
        ''' and nothing here makes the add permission depend on the manage permission. A template
        ''' holding only 392 gives AllowCRMBUAdd True and AllowCRMBUManage False, and any dependency
        ''' has to be enforced by whoever reads these values.
        ''' </summary>
        Public Property AllowCRMBUAdd As Boolean
        Public Property AllowCRMBUEdit As Boolean
        Public Property AllowCRMBUManage As Boolean
        Public Property AllowCRMBURemove As Boolean
        Public Property AllowCRMDomainsAdd As Boolean
        Public Property AllowCRMDomainsEdit As Boolean
        Public Property AllowCRMDomainsManage As Boolean
        Public Property AllowCRMDomainsRemove As Boolean
        Public Property AllowCRMManagement As Boolean
        Public Property AllowCRMSync As Boolean
        Public Property AllowCRMUsersAdd As Boolean
        Public Property AllowCRMUsersEdit As Boolean
        Public Property AllowCRMUsersGroupAction As Boolean
        Public Property AllowCRMUsersManage As Boolean
        Public Property AllowCRMUsersRemove As Boolean
        Public Property AllowCustomerToChangePassword As Boolean
        ''' <summary>
        ''' AllowCustomMBTemplate shares id 137 with MailboxTemplateCreationAllowed. Both start out
        ''' equal for every account, and changing the id for only one of them in the constructor
        ''' would split two properties that now always agree.
        ''' </summary>
        Public Property AllowCustomMBTemplate As Boolean
        Public Property AllowCustomSettings As Boolean
        Public Property AllowEmailAddress As Boolean
        Public Property AllowExportDLToExcel As Boolean
        Public Property AllowExportDynamicDistributionLists As Boolean
        Public Property AllowExportMailboxForwarding As Boolean
        Public Property AllowExportMailboxPermissions As Boolean
        Public Property AllowExportMembersReport As Boolean
        Public Property AllowGeneralSection As Boolean
        Public Property AllowInPlaceHold As Boolean
        Public Property AllowLyncManage As Boolean
        Public Property AllowManageDedicatedProds As Boolean
        Public Property AllowManageDomainNameProds As Boolean
        Public Property AllowManageMiscProds As Boolean
        Public Property AllowManageWebConsoleVM As Boolean
        Public Property AllowMoveVM As Boolean
        Public Property AllowNumberPorting As Boolean
        Public Property AllowO365Management As Boolean
        Public Property AllowPSTDownload As Boolean
        Public Property AllowPSTExport As Boolean
        Public Property AllowPSTImport As Boolean
        Public Property AllowResellerToProcessSQ As Boolean
        Public Property AllowResetHardVM As Boolean
        Public Property AllowResetHNVSettingsVM As Boolean
        Public Property AllowShieldUnShieldVM As Boolean
        Public Property AllowShutDownVM As Boolean
        Public Property AllowSPDomainAdd As Boolean
        Public Property AllowSPDomainEdit As Boolean
        Public Property AllowSPDomainManage As Boolean
        Public Property AllowSPDomainRemove As Boolean
        Public Property AllowSPFrontEndBbindings As Boolean
        Public Property AllowSPGroupsAdd As Boolean
        Public Property AllowSPGroupsEdit As Boolean
        Public Property AllowSPGroupsManage As Boolean
        Public Property AllowSPGroupsRemove As Boolean
        Public Property AllowSPManagement As Boolean
        Public Property AllowSPPermLevelAdd As Boolean
        Public Property AllowSPPermLevelEdit As Boolean
        Public Property AllowSPPermLevelManage As Boolean
        Public Property AllowSPPermLevelRemove As Boolean
        Public Property AllowSPPortalEdit As Boolean
        Public Property AllowSPUsersAdd As Boolean
        Public Property AllowSPUsersEdit As Boolean
        Public Property AllowSPUsersGroupAction As Boolean
        Public Property AllowSPUsersManage As Boolean
        Public Property AllowSPUsersRemove As Boolean
        Public Property AllowSuspendResumeVM As Boolean
        Public Property Allowtoadddisk As Boolean
        Public Property AllowToAddNewO365Contacts As Boolean
        Public Property AllowToAddNewO365Groups As Boolean
        Public Property AllowToAddNewO365ResourceMbx As Boolean
        Public Property AllowToAddNewO365SharedMbx As Boolean
        Public Property AllowToAddNewO365Users As Boolean
        Public Property AllowToAddNewTenants As Boolean
        Public Property AllowtoaddNIC As Boolean
        Public Property AllowToAddPhoneNumbers As Boolean
        Public Property AllowToAddUserMailbox As Boolean
        Public Property AllowtoAddVM As Boolean
        Public Property AllowToCancelO365GroupJob As Boolean
        Public Property Allowtochangehostname As Boolean
        Public Property Allowtochangememorysettings As Boolean
        Public Property AllowToChangePasswordVM As Boolean
        Public Property Allowtochangesnapshotlimit As Boolean
        Public Property Allowtochangevirtualprocessors As Boolean
        Public Property AllowToConfigureLinkedADSettings As Boolean
        Public Property AllowtoDistributionListMembership As Boolean
        Public Property AllowtoEditCustomAttributes As Boolean
        Public Property AllowToEditExistingO365Contacts As Boolean
        Public Property AllowToEditExistingO365Groups As Boolean
        Public Property AllowToEditExistingO365ResourceMbx As Boolean
        Public Property AllowToEditExistingO365SharedMbx As Boolean
        Public Property AllowToEditExistingO365Users As Boolean
        Public Property AllowToEditExistingTenants As Boolean
        Public Property AllowToEnableDisable2FA As Boolean
        Public Property Allowtoexpanddisk As Boolean
        Public Property AllowToExportADGroups As Boolean
        Public Property AllowToExportADUsers As Boolean
        Public Property AllowToExportMailboxes As Boolean
        Public Property AllowToManageADGroupAction As Boolean
        Public Property AllowToManageBandwidthDetail As Boolean
        Public Property AllowToManageBootOrder As Boolean
        Public Property AllowToManageGroupMembership As Boolean
        Public Property AllowToManageInPlaceHold As Boolean
        Public Property Allowtomanagemachineoperations As Boolean
        Public Property AllowtomanageNIC As Boolean
        Public Property AllowToManageNICMACAddress As Boolean
        Public Property AllowToManageO365Contacts As Boolean
        Public Property AllowToManageO365Domains As Boolean
        Public Property AllowToManageO365GroupJobs As Boolean
        Public Property AllowToManageO365Groups As Boolean
        Public Property AllowToManageO365SharedMbx As Boolean
        Public Property AllowtoManageO365Users As Boolean
        Public Property AllowToManagePasswordLessAuthentication As Boolean
        Public Property AllowToManageResourceMbx As Boolean
        Public Property Allowtomanagesnapshots As Boolean
        Public Property AllowToManageTenants As Boolean
        Public Property AllowToManageVLAN As Boolean
        Public Property Allowtoremovedisk As Boolean
        Public Property AllowtoremoveNIC As Boolean
        Public Property AllowToRemoveO365Contact As Boolean
        Public Property AllowToRemoveO365Domain As Boolean
        Public Property AllowToRemoveO365Group As Boolean
        Public Property AllowToRemoveO365ResourceMbx As Boolean
        Public Property AllowToRemoveO365SharedMbx As Boolean
        Public Property AllowToRemoveO365User As Boolean
        Public Property AllowToRemoveTenant As Boolean
        Public Property AllowtoRemoveVM As Boolean
        Public Property AllowToRunO365GroupJob As Boolean
        Public Property AllowToSetO365DomainDefaultState As Boolean
        Public Property AllowToSetPassword As Boolean
        Public Property AllowToSyncVM As Boolean
        Public Property AllowToUpdatePasswordSettings As Boolean
        Public Property AllowTrunOnOffVM As Boolean
        Public Property AllowUpdateReceiptSetting As Boolean
        Public Property AllowVirtualMachinesUpTimeReport As Boolean
        Public Property AllowVirtualMachinesUsageReportView As Boolean
        ''' <summary>
        ''' AllowVoiceManagement and SIPManageAllowed are both read from id 415. A template that
        ''' grants one therefore grants the other until a setter changes one of them.
        ''' </summary>
        Public Property AllowVoiceManagement As Boolean
        Public Property AllowVPSManagement As Boolean
        Public Property AllowWebHostingManage As Boolean
        Public Property ASPNetScripting As Boolean
        Public Property ASPScripting As Boolean
        Public Property ChangeBandwidthAllowed As Boolean
        Public Property ClientCanBuyServicesinCCC As Boolean
        Public Property ClientCanEditProfile As Boolean
        Public Property ColdFusionScripting As Boolean
        Public Property ContactAddAllowed As Boolean
        Public Property ContactEditAllowed As Boolean
        Public Property ContactManageAllowed As Boolean
        Public Property ContactRemoveAllowed As Boolean
        Public Property CustomError As Boolean
        Public Property CustomNameServerManageAllowed As Boolean
        Public Property Databases As Boolean
        Public Property DBOnlyHostingAccounts As Boolean
        Public Property DedicatedIPManageAllowed As Boolean
        Public Property DefaultDoc As Boolean
        ''' <summary>
        ''' DigiCertSSLManageAllowed and SSLCert both test id 468. They are equal after construction
        ''' whether or not a template applies.
        ''' </summary>
        Public Property DigiCertSSLManageAllowed As Boolean
        Public Property DNSOnlyHostingAccounts As Boolean
        Public Property DNSZone As Boolean
        Public Property DomainAddAllowed As Boolean
        Public Property DomainAlias As Boolean
        Public Property DomainDeletion As Boolean
        Public Property DomainDNSManageAllowed As Boolean
        Public Property DomainEditAllowed As Boolean
        Public Property DomainLimits As Boolean
        Public Property DomainNameManageAllowed As Boolean
        Public Property DomainNameServerManageAllowed As Boolean
        Public Property DomainTurnOff As Boolean
        Public Property DownloadOutlookProfile As Boolean
        Public Property EditADProfileAllowed As Boolean
        Public Property EmailAccounts As Boolean
        Public Property EmailGroups As Boolean
        Public Property EmailLists As Boolean
        Public Property EnableADSyncAllowed As Boolean
        Public Property EnableResellerAPIAccess As Boolean
        Public Property EnableResellerBillingModule As Boolean
        Public Property EnableResellerHelpDeskModule As Boolean
        Public Property ExchaForwardingManage As Boolean
        Public Property ExchangeAllowOtherReportsView As Boolean
        Public Property ExchangeAllowSubscriptionsReportView As Boolean
        Public Property ExchangeAllowUsageReportsView As Boolean
        Public Property ExchangeRBACManageAllowed As Boolean
        Public Property ExchApplicationImpersonation As Boolean
        Public Property ExchAutoReplyManage As Boolean
        Public Property ExchDeleteItemRetention As Boolean
        Public Property ExchDisclaimerManage As Boolean
        ''' <summary>
        ''' ExchDLAdd reads 146 and ExchDLManagement reads 145. These are separate ids, so a
        ''' template can allow adding distribution lists while denying their management section, or
        ''' the reverse.
        ''' </summary>
        Public Property ExchDLAdd As Boolean
        Public Property ExchDLAddEmailAddress As Boolean
        Public Property ExchDLAdvanceManage As Boolean
        Public Property ExchDLEdit As Boolean
        Public Property ExchDLEditEmailAddress As Boolean
        Public Property ExchDLEmailManagement As Boolean
        Public Property ExchDLManagement As Boolean
        Public Property ExchDLMsgApprovalEdit As Boolean
        Public Property ExchDLRemove As Boolean
        Public Property ExchDLRemoveEmailAddress As Boolean
        Public Property ExchDLRemoveListMembers As Boolean
        Public Property ExchDLSendAsManage As Boolean
        Public Property ExchEnableDisableADUsersResourceMailbox As Boolean
        Public Property ExchEnableDisableADUsersSharedMailbox As Boolean
        Public Property ExchEquipmentMBManage As Boolean
        Public Property ExchJournaling As Boolean
        Public Property ExchLimitsManage As Boolean
        Public Property ExchLinkedMBManage As Boolean
        Public Property ExchLitigationHold As Boolean
        Public Property ExchMailBoxMobileDevices As Boolean
        ''' <summary>
        ''' ExchMailboxPermissions shares id 129 with ExchMBPermissionManage.
        ''' AllowExportMailboxPermissions is separate (id 193), so a template can allow the export
        ''' without allowing mailbox permission changes.
        ''' </summary>
        Public Property ExchMailboxPermissions As Boolean
        Public Property ExchMailboxRemove As Boolean
        Public Property ExchMailContactAdd As Boolean
        Public Property ExchMailContactEdit As Boolean
        Public Property ExchMailContactManagement As Boolean
        Public Property ExchMailContactRemove As Boolean
        ''' <summary>
        ''' ExchMailFlowSettings and MailFlowMoniteringAllowed both read id 122, so they start out
        ''' identical for every account.
        ''' </summary>
        Public Property ExchMailFlowSettings As Boolean
        Public Property ExchManagement As Boolean
        Public Property ExchMBAdvanceManage As Boolean
        Public Property ExchMBCalanderManage As Boolean
        Public Property ExchMBEnableDisable As Boolean
        Public Property ExchMBFeaturesManage As Boolean
        Public Property ExchMBPermissionManage As Boolean
        Public Property ExchMBPersonalArchive As Boolean
        Public Property ExchMobileDevicePolicy As Boolean
        Public Property ExchPublicFolderAdd As Boolean
        Public Property ExchPublicFolderEdit As Boolean
        Public Property ExchPublicFolderManage As Boolean
        Public Property ExchPublicFolderRemove As Boolean
        Public Property ExchRestrictionsManage As Boolean
        Public Property ExchRetentionManage As Boolean
        Public Property ExchRoomMBManage As Boolean
        Public Property ExchSharedMBManage As Boolean
        Public Property ExchSignatureManage As Boolean
        Public Property ExchSPAMFilterManage As Boolean
        Public Property ExchStorageQuotaManage As Boolean
        Public Property ExchTransportRulesManage As Boolean
        Public Property ExchUMManage As Boolean
        Public Property ExchWirelessManage As Boolean
        Public Property FileManager As Boolean
        Public Property FTPUsers As Boolean
        Public Property LiveMigrationAllowed As Boolean
        Public Property LockUnLockManageAllowed As Boolean
        Public Property LyncDomainAdd As Boolean
        Public Property LyncDomainManage As Boolean
        Public Property LyncDomainRemove As Boolean
        Public Property LyncDomainSetDefault As Boolean
        Public Property LyncFederationAdd As Boolean
        Public Property LyncFederationEdit As Boolean
        Public Property LyncFederationManage As Boolean
        Public Property LyncFederationRemove As Boolean
        Public Property LyncFederationSync As Boolean
        Public Property LyncPersistentChatManage As Boolean
        Public Property LyncPhoneNumberManage As Boolean
        Public Property LyncResponseGroupManage As Boolean
        Public Property LyncShowCallBilling As Boolean
        Public Property LyncShowCallReport As Boolean
        Public Property LyncShowConfCallReport As Boolean
        Public Property LyncUserAdd As Boolean
        Public Property LyncUserAddBulk As Boolean
        Public Property LyncUserAllowUM As Boolean
        Public Property LyncUserEdit As Boolean
        Public Property LyncUserEnableDisable As Boolean
        Public Property LyncUserGroupActions As Boolean
        Public Property LyncUserManage As Boolean
        Public Property LyncUserRemove As Boolean
        Public Property MailboxAuditLogManagementAllowed As Boolean
        Public Property MailboxTemplateCreationAllowed As Boolean
        Public Property MailDomainAliasesAllowed As Boolean
        Public Property MailDomains As Boolean
        Public Property MailDomainTurnOnOffAllowed As Boolean
        Public Property MailFlowMoniteringAllowed As Boolean
        Public Property MailOnlyHostingAccounts As Boolean
        Public Property MailUserManagementAllowed As Boolean
        ''' <summary>
        ''' ManageExchMailboxDevices reads id 617, not the 127 that ExchMailBoxMobileDevices reads.
        ''' Despite the similar names, granting one in a template does not grant the other.
        ''' </summary>
        Public Property ManageExchMailboxDevices As Boolean
        ''' <summary>
        ''' ManagePendingVerificationDomain and ManageVerifiedDomain are both filled from id 203. A
        ''' template cannot separate pending from verified domains, and the two differ only if a
        ''' setter is used afterwards.
        ''' </summary>
        Public Property ManagePendingVerificationDomain As Boolean
        Public Property ManageRecycleBin As Boolean
        Public Property ManageTeamNumbers As Boolean
        Public Property ManageVerifiedDomain As Boolean
        Public Property MIMEType As Boolean
        Public Property O365SPManagementAllowed As Boolean
        Public Property ODBCDSN As Boolean
        Public Property OrgRemoveAllowed As Boolean
        Public Property OWAPolicyManagementAllowed As Boolean
        Public Property PerlScripting As Boolean
        Public Property PHPScripting As Boolean
        Public Property QuickMigrationAllowed As Boolean
        Public Property RDSManageAllowed As Boolean
        Public Property RDSPolicyAddAllowed As Boolean
        Public Property RDSPolicyEditAllowed As Boolean
        Public Property RDSPolicyManageAllowed As Boolean
        Public Property RDSPolicyRemoveAllowed As Boolean
        Public Property RDSUserAddAllowed As Boolean
        Public Property RDSUserEditAllowed As Boolean
        Public Property RDSUserManageAllowed As Boolean
        Public Property RDSUserRemoveAllowed As Boolean
        Public Property RecoveryManagementAllowed As Boolean
        Public Property RenameDomain As Boolean
        Public Property SDNManagementAllowed As Boolean
        Public Property SharedSSL As Boolean
        Public Property ShowAccounts As Boolean
        Public Property ShowAddons As Boolean
        Public Property ShowADProfileTab As Boolean
        Public Property ShowADReports As Boolean
        Public Property ShowAuditLogs As Boolean
        Public Property ShowBillingToCustomer As Boolean
        Public Property ShowCallRecords As Boolean
        Public Property ShowCloudPBX As Boolean
        Public Property ShowCRMReports As Boolean
        Public Property ShowCSPReports As Boolean
        Public Property ShowDestinations As Boolean
        Public Property ShowDirectRouting As Boolean
        Public Property ShowDiskManagement As Boolean
        Public Property ShowDomains As Boolean
        Public Property ShowDomainUserName As Boolean
        Public Property ShowExchReports As Boolean
        Public Property ShowFilterLists As Boolean
        Public Property ShowForwarding As Boolean
        Public Property ShowHelpdeskToCustomer As Boolean
        Public Property ShowISOImageManagement As Boolean
        Public Property ShowNICManagement As Boolean
        Public Property ShowPhoneNumber As Boolean
        Public Property ShowRDSReports As Boolean
        Public Property ShowSharePointReports As Boolean
        Public Property ShowSkype4BReports As Boolean
        Public Property ShowTrunks As Boolean
        Public Property ShowVoiceBilling As Boolean
        Public Property ShowVoiceReports As Boolean
        Public Property ShowVPSReports As Boolean
        Public Property ShowWebHostingReports As Boolean
        Public Property ShowWFReports As Boolean
        Public Property SIPManageAllowed As Boolean
        Public Property SSLCert As Boolean
        Public Property SubDomain As Boolean
        Public Property SyncAllContactsWithMicrosoftCSP As Boolean
        Public Property SyncAllGroupsWithMicrosoftCSP As Boolean
        Public Property SyncAllSharePointSitesWithMicrosoft365 As Boolean
        Public Property SyncAllUsersWithMicrosoftCSP As Boolean
        Public Property SyncAllwithMicrosoftCSP As Boolean
        Public Property SyncDomains As Boolean
        Public Property SyncDomainsLicensesPoliciesAndRoles As Boolean
        Public Property SyncFromBackendAllowed As Boolean
        Public Property TempURLManageAllowed As Boolean
        Public Property TransferCodeManageAllowed As Boolean
        Public Property URLRedirection As Boolean
        Public Property VirtualFolders As Boolean
        Public Property WebAccountsManageAllowed As Boolean
        Public Property WebsiteStats As Boolean
        Public Property WorkfolderHostingManageAllowed As Boolean
        Public Property WorkfolderOrgManageAllowed As Boolean
        Public Property WorkfoldersAddAllowed As Boolean
        Public Property WorkfoldersEditAllowed As Boolean
        Public Property WorkfoldersManageAllowed As Boolean
        Public Property WorkfoldersRemoveAllowed As Boolean
        ''' <summary>
        ''' Each new permission needs both a property here and an Allows line in the constructor. A
        ''' property without that line keeps the Boolean default False, even for accounts that have
        ''' no template and are otherwise allowed everything. Because the class is Serializable, the
        ''' auto-property backing fields are what get serialized, so a stored copy keeps the values
        ''' it was built with.
        ''' </summary>
        Public Property WorkfoldersSyncAllowed As Boolean

#End Region

#Region "Loading"

        ''' <summary>
        ''' Reads the permissions of an account.
        ''' </summary>
        ''' <param name="CompanyId">The company whose panel the account uses.</param>
        ''' <param name="CustomerId">The customer account whose template applies: the customer itself, or
        ''' for a reseller's staff the reseller's client account. Empty or 0: no template (everything
        ''' allowed), as for the provider's staff.</param>
        ''' <param name="IsReseller">True for a reseller's (or the provider's) staff: CustomerId must then be
        ''' the company's client account (its OwnerId is the company); otherwise a customer of the company.</param>
        ''' <param name="IsContactOfCustomer">1 when a contact of the customer is signed in; contacts work
        ''' under their customer's template.</param>
        Public Sub New(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal IsReseller As Boolean, ByVal IsContactOfCustomer As Object)
            ' Every property below is decided by this one set, read once. Nothing means no
            ' template applies, and Allows then yields True for each property. An empty set means
            ' a template applies but lists no ids, so each property is False. Example: CustomerId
            ' 0 gives Nothing, so every property is True. A template whose only rows are 99 and
            ' 145 gives ExchManagement and ExchDLManagement True and all others False. If the read
            ' throws, construction stops and no object is returned.
            Dim allowed As HashSet(Of Integer) = ReadAllowedPermissions(CompanyId, CustomerId, IsReseller)
            ' Each number here must match a PermissionId stored in
            ' HB_tblAccessTemplatePermissions. An id that no template row carries makes its
            ' property False for every account that has a template, yet True for accounts without
            ' one. The assignments only read the set, so their order has no effect. The
            ' constructor runs no more than three queries however many properties are filled, and
            ' none at all when CustomerId is 0 or less.
            AddonsPurchaseAllowedinCCC = Allows(allowed, 601)
            AddOWAPolicyAllowed = Allows(allowed, 583)
            ADManage = Allows(allowed, 360)
            ADOrganizationRemove = Allows(allowed, 361)
            ADSecurityGroupAdd = Allows(allowed, 365)
            ADSecurityGroupManage = Allows(allowed, 364)
            ADSecurityGroupRemove = Allows(allowed, 366)
            ADUserAdd = Allows(allowed, 367)
            ADUserAutoDelete = Allows(allowed, 370)
            ADUserEdit = Allows(allowed, 369)
            ADUserRemove = Allows(allowed, 368)
            AllowAuditing = Allows(allowed, 548)
            AllowChangingMailboxType = Allows(allowed, 560)
            AllowComplianceManagement = Allows(allowed, 546)
            AllowContactToChangePassword = Allows(allowed, 94)
            AllowCRMBUAdd = Allows(allowed, 392)
            AllowCRMBUEdit = Allows(allowed, 394)
            AllowCRMBUManage = Allows(allowed, 391)
            AllowCRMBURemove = Allows(allowed, 393)
            AllowCRMDomainsAdd = Allows(allowed, 388)
            AllowCRMDomainsEdit = Allows(allowed, 390)
            AllowCRMDomainsManage = Allows(allowed, 387)
            AllowCRMDomainsRemove = Allows(allowed, 389)
            AllowCRMManagement = Allows(allowed, 385)
            AllowCRMSync = Allows(allowed, 386)
            AllowCRMUsersAdd = Allows(allowed, 397)
            AllowCRMUsersEdit = Allows(allowed, 398)
            AllowCRMUsersGroupAction = Allows(allowed, 400)
            AllowCRMUsersManage = Allows(allowed, 395)
            AllowCRMUsersRemove = Allows(allowed, 399)
            AllowCustomerToChangePassword = Allows(allowed, 94)
            AllowCustomMBTemplate = Allows(allowed, 137)
            AllowCustomSettings = Allows(allowed, 373)
            AllowEmailAddress = Allows(allowed, 138)
            AllowExportDLToExcel = Allows(allowed, 543)
            AllowExportDynamicDistributionLists = Allows(allowed, 542)
            AllowExportMailboxForwarding = Allows(allowed, 541)
            AllowExportMailboxPermissions = Allows(allowed, 193)
            AllowExportMembersReport = Allows(allowed, 544)
            AllowGeneralSection = Allows(allowed, 602)
            AllowInPlaceHold = Allows(allowed, 547)
            AllowLyncManage = Allows(allowed, 213)
            AllowManageDedicatedProds = Allows(allowed, 603)
            AllowManageDomainNameProds = Allows(allowed, 604)
            AllowManageMiscProds = Allows(allowed, 605)
            AllowManageWebConsoleVM = Allows(allowed, 589)
            AllowMoveVM = Allows(allowed, 549)
            AllowNumberPorting = Allows(allowed, 424)
            AllowO365Management = Allows(allowed, 240)
            AllowPSTDownload = Allows(allowed, 140)
            AllowPSTExport = Allows(allowed, 197)
            AllowPSTImport = Allows(allowed, 198)
            AllowResellerToProcessSQ = Allows(allowed, 31)
            AllowResetHardVM = Allows(allowed, 587)
            AllowResetHNVSettingsVM = Allows(allowed, 590)
            AllowShieldUnShieldVM = Allows(allowed, 591)
            AllowShutDownVM = Allows(allowed, 586)
            AllowSPDomainAdd = Allows(allowed, 334)
            AllowSPDomainEdit = Allows(allowed, 336)
            AllowSPDomainManage = Allows(allowed, 333)
            AllowSPDomainRemove = Allows(allowed, 335)
            AllowSPFrontEndBbindings = Allows(allowed, 331)
            AllowSPGroupsAdd = Allows(allowed, 342)
            AllowSPGroupsEdit = Allows(allowed, 343)
            AllowSPGroupsManage = Allows(allowed, 341)
            AllowSPGroupsRemove = Allows(allowed, 344)
            AllowSPManagement = Allows(allowed, 330)
            AllowSPPermLevelAdd = Allows(allowed, 338)
            AllowSPPermLevelEdit = Allows(allowed, 339)
            AllowSPPermLevelManage = Allows(allowed, 337)
            AllowSPPermLevelRemove = Allows(allowed, 340)
            AllowSPPortalEdit = Allows(allowed, 332)
            AllowSPUsersAdd = Allows(allowed, 346)
            AllowSPUsersEdit = Allows(allowed, 347)
            AllowSPUsersGroupAction = Allows(allowed, 349)
            AllowSPUsersManage = Allows(allowed, 345)
            AllowSPUsersRemove = Allows(allowed, 348)
            AllowSuspendResumeVM = Allows(allowed, 588)
            Allowtoadddisk = Allows(allowed, 300)
            AllowToAddNewO365Contacts = Allows(allowed, 261)
            AllowToAddNewO365Groups = Allows(allowed, 265)
            AllowToAddNewO365ResourceMbx = Allows(allowed, 257)
            AllowToAddNewO365SharedMbx = Allows(allowed, 253)
            AllowToAddNewO365Users = Allows(allowed, 249)
            AllowToAddNewTenants = Allows(allowed, 242)
            AllowtoaddNIC = Allows(allowed, 304)
            AllowToAddPhoneNumbers = Allows(allowed, 423)
            AllowToAddUserMailbox = Allows(allowed, 564)
            AllowtoAddVM = Allows(allowed, 291)
            AllowToCancelO365GroupJob = Allows(allowed, 270)
            Allowtochangehostname = Allows(allowed, 294)
            Allowtochangememorysettings = Allows(allowed, 295)
            AllowToChangePasswordVM = Allows(allowed, 316)
            Allowtochangesnapshotlimit = Allows(allowed, 298)
            Allowtochangevirtualprocessors = Allows(allowed, 296)
            AllowToConfigureLinkedADSettings = Allows(allowed, 563)
            AllowtoDistributionListMembership = Allows(allowed, 152)
            AllowtoEditCustomAttributes = Allows(allowed, 200)
            AllowToEditExistingO365Contacts = Allows(allowed, 262)
            AllowToEditExistingO365Groups = Allows(allowed, 266)
            AllowToEditExistingO365ResourceMbx = Allows(allowed, 258)
            AllowToEditExistingO365SharedMbx = Allows(allowed, 254)
            AllowToEditExistingO365Users = Allows(allowed, 250)
            AllowToEditExistingTenants = Allows(allowed, 243)
            AllowToEnableDisable2FA = Allows(allowed, 190)
            Allowtoexpanddisk = Allows(allowed, 302)
            AllowToExportADGroups = Allows(allowed, 594)
            AllowToExportADUsers = Allows(allowed, 593)
            AllowToExportMailboxes = Allows(allowed, 592)
            AllowToManageADGroupAction = Allows(allowed, 606)
            AllowToManageBandwidthDetail = Allows(allowed, 315)
            AllowToManageBootOrder = Allows(allowed, 318)
            AllowToManageGroupMembership = Allows(allowed, 374)
            AllowToManageInPlaceHold = Allows(allowed, 561)
            Allowtomanagemachineoperations = Allows(allowed, 293)
            AllowtomanageNIC = Allows(allowed, 305)
            AllowToManageNICMACAddress = Allows(allowed, 314)
            AllowToManageO365Contacts = Allows(allowed, 260)
            AllowToManageO365Domains = Allows(allowed, 245)
            AllowToManageO365GroupJobs = Allows(allowed, 268)
            AllowToManageO365Groups = Allows(allowed, 264)
            AllowToManageO365SharedMbx = Allows(allowed, 252)
            AllowtoManageO365Users = Allows(allowed, 248)
            AllowToManagePasswordLessAuthentication = Allows(allowed, 578)
            AllowToManageResourceMbx = Allows(allowed, 256)
            Allowtomanagesnapshots = Allows(allowed, 297)
            AllowToManageTenants = Allows(allowed, 241)
            AllowToManageVLAN = Allows(allowed, 307)
            Allowtoremovedisk = Allows(allowed, 301)
            AllowtoremoveNIC = Allows(allowed, 306)
            AllowToRemoveO365Contact = Allows(allowed, 263)
            AllowToRemoveO365Domain = Allows(allowed, 247)
            AllowToRemoveO365Group = Allows(allowed, 267)
            AllowToRemoveO365ResourceMbx = Allows(allowed, 259)
            AllowToRemoveO365SharedMbx = Allows(allowed, 255)
            AllowToRemoveO365User = Allows(allowed, 251)
            AllowToRemoveTenant = Allows(allowed, 244)
            AllowtoRemoveVM = Allows(allowed, 292)
            AllowToRunO365GroupJob = Allows(allowed, 269)
            AllowToSetO365DomainDefaultState = Allows(allowed, 246)
            AllowToSetPassword = Allows(allowed, 139)
            AllowToSyncVM = Allows(allowed, 317)
            AllowToUpdatePasswordSettings = Allows(allowed, 581)
            AllowTrunOnOffVM = Allows(allowed, 585)
            AllowUpdateReceiptSetting = Allows(allowed, 545)
            AllowVirtualMachinesUpTimeReport = Allows(allowed, 607)
            AllowVirtualMachinesUsageReportView = Allows(allowed, 608)
            AllowVoiceManagement = Allows(allowed, 415)
            AllowVPSManagement = Allows(allowed, 290)
            AllowWebHostingManage = Allows(allowed, 440)
            ASPNetScripting = Allows(allowed, 461)
            ASPScripting = Allows(allowed, 460)
            ChangeBandwidthAllowed = Allows(allowed, 311)
            ClientCanBuyServicesinCCC = Allows(allowed, 609)
            ClientCanEditProfile = Allows(allowed, 610)
            ColdFusionScripting = Allows(allowed, 464)
            ContactAddAllowed = Allows(allowed, 567)
            ContactEditAllowed = Allows(allowed, 568)
            ContactManageAllowed = Allows(allowed, 566)
            ContactRemoveAllowed = Allows(allowed, 569)
            CustomError = Allows(allowed, 457)
            CustomNameServerManageAllowed = Allows(allowed, 572)
            Databases = Allows(allowed, 465)
            DBOnlyHostingAccounts = Allows(allowed, 443)
            DedicatedIPManageAllowed = Allows(allowed, 479)
            DefaultDoc = Allows(allowed, 456)
            DigiCertSSLManageAllowed = Allows(allowed, 468)
            DNSOnlyHostingAccounts = Allows(allowed, 442)
            DNSZone = Allows(allowed, 471)
            DomainAddAllowed = Allows(allowed, 451)
            DomainAlias = Allows(allowed, 446)
            DomainDeletion = Allows(allowed, 453)
            DomainDNSManageAllowed = Allows(allowed, 574)
            DomainEditAllowed = Allows(allowed, 452)
            DomainLimits = Allows(allowed, 447)
            DomainNameManageAllowed = Allows(allowed, 565)
            DomainNameServerManageAllowed = Allows(allowed, 571)
            DomainTurnOff = Allows(allowed, 454)
            DownloadOutlookProfile = Allows(allowed, 116)
            EditADProfileAllowed = Allows(allowed, 372)
            EmailAccounts = Allows(allowed, 476)
            EmailGroups = Allows(allowed, 478)
            EmailLists = Allows(allowed, 477)
            EnableADSyncAllowed = Allows(allowed, 363)
            EnableResellerAPIAccess = Allows(allowed, 611)
            EnableResellerBillingModule = Allows(allowed, 612)
            EnableResellerHelpDeskModule = Allows(allowed, 613)
            ExchaForwardingManage = Allows(allowed, 123)
            ExchangeAllowOtherReportsView = Allows(allowed, 614)
            ExchangeAllowSubscriptionsReportView = Allows(allowed, 615)
            ExchangeAllowUsageReportsView = Allows(allowed, 616)
            ExchangeRBACManageAllowed = Allows(allowed, 183)
            ExchApplicationImpersonation = Allows(allowed, 113)
            ExchAutoReplyManage = Allows(allowed, 135)
            ExchDeleteItemRetention = Allows(allowed, 126)
            ExchDisclaimerManage = Allows(allowed, 109)
            ExchDLAdd = Allows(allowed, 146)
            ExchDLAddEmailAddress = Allows(allowed, 155)
            ExchDLAdvanceManage = Allows(allowed, 149)
            ExchDLEdit = Allows(allowed, 148)
            ExchDLEditEmailAddress = Allows(allowed, 156)
            ExchDLEmailManagement = Allows(allowed, 154)
            ExchDLManagement = Allows(allowed, 145)
            ExchDLMsgApprovalEdit = Allows(allowed, 151)
            ExchDLRemove = Allows(allowed, 147)
            ExchDLRemoveEmailAddress = Allows(allowed, 157)
            ExchDLRemoveListMembers = Allows(allowed, 153)
            ExchDLSendAsManage = Allows(allowed, 150)
            ExchEnableDisableADUsersResourceMailbox = Allows(allowed, 597)
            ExchEnableDisableADUsersSharedMailbox = Allows(allowed, 595)
            ExchEquipmentMBManage = Allows(allowed, 121)
            ExchJournaling = Allows(allowed, 136)
            ExchLimitsManage = Allows(allowed, 124)
            ExchLinkedMBManage = Allows(allowed, 118)
            ExchLitigationHold = Allows(allowed, 117)
            ExchMailBoxMobileDevices = Allows(allowed, 127)
            ExchMailboxPermissions = Allows(allowed, 129)
            ExchMailboxRemove = Allows(allowed, 114)
            ExchMailContactAdd = Allows(allowed, 142)
            ExchMailContactEdit = Allows(allowed, 144)
            ExchMailContactManagement = Allows(allowed, 141)
            ExchMailContactRemove = Allows(allowed, 143)
            ExchMailFlowSettings = Allows(allowed, 122)
            ExchManagement = Allows(allowed, 99)
            ExchMBAdvanceManage = Allows(allowed, 130)
            ExchMBCalanderManage = Allows(allowed, 128)
            ExchMBEnableDisable = Allows(allowed, 158)
            ExchMBFeaturesManage = Allows(allowed, 132)
            ' ExchMBPermissionManage tests the same id as ExchMailboxPermissions. Giving one of
            ' these lines a new number moves only that property to the new id, and templates must
            ' then carry the new id for it to be granted.
            ExchMBPermissionManage = Allows(allowed, 129)
            ExchMBPersonalArchive = Allows(allowed, 133)
            ExchMobileDevicePolicy = Allows(allowed, 111)
            ExchPublicFolderAdd = Allows(allowed, 105)
            ExchPublicFolderEdit = Allows(allowed, 107)
            ExchPublicFolderManage = Allows(allowed, 104)
            ExchPublicFolderRemove = Allows(allowed, 106)
            ExchRestrictionsManage = Allows(allowed, 125)
            ExchRetentionManage = Allows(allowed, 110)
            ExchRoomMBManage = Allows(allowed, 120)
            ExchSharedMBManage = Allows(allowed, 119)
            ExchSignatureManage = Allows(allowed, 579)
            ExchSPAMFilterManage = Allows(allowed, 112)
            ExchStorageQuotaManage = Allows(allowed, 131)
            ExchTransportRulesManage = Allows(allowed, 580)
            ExchUMManage = Allows(allowed, 134)
            ExchWirelessManage = Allows(allowed, 108)
            FileManager = Allows(allowed, 467)
            FTPUsers = Allows(allowed, 449)
            LiveMigrationAllowed = Allows(allowed, 310)
            LockUnLockManageAllowed = Allows(allowed, 570)
            LyncDomainAdd = Allows(allowed, 215)
            LyncDomainManage = Allows(allowed, 214)
            LyncDomainRemove = Allows(allowed, 216)
            LyncDomainSetDefault = Allows(allowed, 217)
            LyncFederationAdd = Allows(allowed, 227)
            LyncFederationEdit = Allows(allowed, 229)
            LyncFederationManage = Allows(allowed, 226)
            LyncFederationRemove = Allows(allowed, 228)
            LyncFederationSync = Allows(allowed, 230)
            LyncPersistentChatManage = Allows(allowed, 233)
            LyncPhoneNumberManage = Allows(allowed, 231)
            LyncResponseGroupManage = Allows(allowed, 232)
            LyncShowCallBilling = Allows(allowed, 236)
            LyncShowCallReport = Allows(allowed, 234)
            LyncShowConfCallReport = Allows(allowed, 235)
            LyncUserAdd = Allows(allowed, 219)
            LyncUserAddBulk = Allows(allowed, 220)
            LyncUserAllowUM = Allows(allowed, 225)
            LyncUserEdit = Allows(allowed, 222)
            LyncUserEnableDisable = Allows(allowed, 223)
            LyncUserGroupActions = Allows(allowed, 224)
            LyncUserManage = Allows(allowed, 218)
            LyncUserRemove = Allows(allowed, 221)
            MailboxAuditLogManagementAllowed = Allows(allowed, 184)
            MailboxTemplateCreationAllowed = Allows(allowed, 137)
            MailDomainAliasesAllowed = Allows(allowed, 475)
            MailDomains = Allows(allowed, 473)
            MailDomainTurnOnOffAllowed = Allows(allowed, 474)
            MailFlowMoniteringAllowed = Allows(allowed, 122)
            MailOnlyHostingAccounts = Allows(allowed, 444)
            MailUserManagementAllowed = Allows(allowed, 577)
            ManageExchMailboxDevices = Allows(allowed, 617)
            ManagePendingVerificationDomain = Allows(allowed, 203)
            ManageRecycleBin = Allows(allowed, 520)
            ManageTeamNumbers = Allows(allowed, 273)
            ManageVerifiedDomain = Allows(allowed, 203)
            MIMEType = Allows(allowed, 458)
            O365SPManagementAllowed = Allows(allowed, 271)
            ODBCDSN = Allows(allowed, 466)
            ' OrgRemoveAllowed repeats the id used for ADOrganizationRemove near the top, so both
            ' properties track the same template row.
            OrgRemoveAllowed = Allows(allowed, 361)
            OWAPolicyManagementAllowed = Allows(allowed, 582)
            PerlScripting = Allows(allowed, 463)
            PHPScripting = Allows(allowed, 462)
            QuickMigrationAllowed = Allows(allowed, 309)
            RDSManageAllowed = Allows(allowed, 172)
            RDSPolicyAddAllowed = Allows(allowed, 174)
            RDSPolicyEditAllowed = Allows(allowed, 175)
            RDSPolicyManageAllowed = Allows(allowed, 173)
            RDSPolicyRemoveAllowed = Allows(allowed, 176)
            RDSUserAddAllowed = Allows(allowed, 178)
            RDSUserEditAllowed = Allows(allowed, 179)
            RDSUserManageAllowed = Allows(allowed, 177)
            RDSUserRemoveAllowed = Allows(allowed, 180)
            RecoveryManagementAllowed = Allows(allowed, 521)
            RenameDomain = Allows(allowed, 450)
            SDNManagementAllowed = Allows(allowed, 618)
            SharedSSL = Allows(allowed, 469)
            ShowAccounts = Allows(allowed, 419)
            ShowAddons = Allows(allowed, 417)
            ShowADProfileTab = Allows(allowed, 371)
            ShowADReports = Allows(allowed, 375)
            ShowAuditLogs = Allows(allowed, 73)
            ShowBillingToCustomer = Allows(allowed, 619)
            ShowCallRecords = Allows(allowed, 428)
            ShowCloudPBX = Allows(allowed, 421)
            ShowCRMReports = Allows(allowed, 401)
            ShowCSPReports = Allows(allowed, 272)
            ShowDestinations = Allows(allowed, 429)
            ShowDirectRouting = Allows(allowed, 427)
            ShowDiskManagement = Allows(allowed, 299)
            ShowDomains = Allows(allowed, 418)
            ShowDomainUserName = Allows(allowed, 115)
            ShowExchReports = Allows(allowed, 620)
            ShowFilterLists = Allows(allowed, 426)
            ShowForwarding = Allows(allowed, 425)
            ShowHelpdeskToCustomer = Allows(allowed, 621)
            ShowISOImageManagement = Allows(allowed, 312)
            ShowNICManagement = Allows(allowed, 303)
            ShowPhoneNumber = Allows(allowed, 422)
            ShowRDSReports = Allows(allowed, 622)
            ShowSharePointReports = Allows(allowed, 350)
            ShowSkype4BReports = Allows(allowed, 237)
            ShowTrunks = Allows(allowed, 420)
            ShowVoiceBilling = Allows(allowed, 416)
            ShowVoiceReports = Allows(allowed, 430)
            ShowVPSReports = Allows(allowed, 308)
            ShowWebHostingReports = Allows(allowed, 481)
            ShowWFReports = Allows(allowed, 540)
            SIPManageAllowed = Allows(allowed, 415)
            SSLCert = Allows(allowed, 468)
            SubDomain = Allows(allowed, 445)
            SyncAllContactsWithMicrosoftCSP = Allows(allowed, 555)
            SyncAllGroupsWithMicrosoftCSP = Allows(allowed, 556)
            SyncAllSharePointSitesWithMicrosoft365 = Allows(allowed, 557)
            SyncAllUsersWithMicrosoftCSP = Allows(allowed, 554)
            SyncAllwithMicrosoftCSP = Allows(allowed, 551)
            SyncDomains = Allows(allowed, 553)
            SyncDomainsLicensesPoliciesAndRoles = Allows(allowed, 552)
            SyncFromBackendAllowed = Allows(allowed, 550)
            TempURLManageAllowed = Allows(allowed, 472)
            TransferCodeManageAllowed = Allows(allowed, 573)
            URLRedirection = Allows(allowed, 455)
            VirtualFolders = Allows(allowed, 459)
            WebAccountsManageAllowed = Allows(allowed, 25)
            WebsiteStats = Allows(allowed, 470)
            WorkfolderHostingManageAllowed = Allows(allowed, 162)
            WorkfolderOrgManageAllowed = Allows(allowed, 163)
            WorkfoldersAddAllowed = Allows(allowed, 165)
            WorkfoldersEditAllowed = Allows(allowed, 166)
            WorkfoldersManageAllowed = Allows(allowed, 164)
            WorkfoldersRemoveAllowed = Allows(allowed, 167)
            ' After the last assignment the object holds plain Boolean values with no link back to
            ' the template or the database. A template edited later is not seen until a new
            ' AccessTemplates is built. The public setters can change any value without a check,
            ' and IsAllowed reports whatever is set at that moment.
            WorkfoldersSyncAllowed = Allows(allowed, 168)
        End Sub

        ''' <summary>
        ''' The permission ids of the template that applies to the account, or Nothing when none applies
        ''' (everything allowed). Throws "No record found" when the account is not the company's.
        ''' </summary>
        Private Shared Function ReadAllowedPermissions(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal IsReseller As Boolean) As HashSet(Of Integer)
            ' General.ToInt turns CustomerId into a number. Any result of 0 or less returns
            ' Nothing before a query runs, which is the everything-allowed case for the provider's
            ' own staff. IsReseller is not looked at in that case, and CompanyId is only converted
            ' after this return.
            Dim customer As Integer = General.ToInt(CustomerId)
            If customer <= 0 Then Return Nothing
            ' The company number is used only in the ownership checks below. The default-template
            ' lookup further down uses the customer row's own CompanyId instead.
            Dim company As Integer = General.ToInt(CompanyId)

            ' These three values are copied out of a single HB_tblCustomers row. A template id of
            ' 0 or less afterwards means the customer has no template of its own.
            Dim customerCompanyId As Integer
            Dim ownerId As Integer
            Dim templateId As Integer
            ' The label "customer N" goes to ExecuteRequiredReader together with the query. The
            ' row is selected by CustomerId alone, so whether it belongs to the company is decided
            ' only after the reader is closed.
            Using dr As SqlDataReader = General.ExecuteRequiredReader(Nothing, "customer " & customer,
                "SELECT CompanyId, OwnerId, AccessTemplateId FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                General.Param("@CustomerId", customer))
                ' CustomerId selects one customer, so a single Read is made. The columns are
                ' copied into locals so the reader can be disposed before the checks and the next
                ' queries open new readers.
                dr.Read()
                customerCompanyId = General.ToInt(dr("CompanyId"))
                ownerId = General.ToInt(dr("OwnerId"))
                templateId = General.ToInt(dr("AccessTemplateId"))
            End Using
            ' Which column must match depends on IsReseller. For a reseller's staff, the row's
            ' OwnerId must equal the company: with CompanyId 5 and CustomerId 42, row 42 passes
            ' with OwnerId 5 and throws with OwnerId 7, whatever its own CompanyId is. For anyone
            ' else, the row's CompanyId must equal 5 and OwnerId is ignored. Either throw happens
            ' before any template is read, so a mismatched account gets an exception, not a
            ' permission set.
            If IsReseller AndAlso ownerId <> company Then
                Throw New DataException("No record found: client account " & customer & " of company " & company & ".")
            ElseIf Not IsReseller AndAlso customerCompanyId <> company Then
                Throw New DataException("No record found: customer " & customer & " of company " & company & ".")
            End If

            ' With no template of its own, the customer falls back to its company's default
            ' template, looked up under the row's CompanyId rather than the CompanyId argument.
            ' For a customer these are equal once the check above passes. For a reseller's client
            ' account they can differ, so the default comes from the company the client account
            ' itself belongs to. If several templates are flagged IsDefault, TOP 1 with ORDER BY
            ' AccessTemplateId picks the lowest id, for example 12 over 30.
            If templateId <= 0 Then
                templateId = General.ToInt(General.ExecuteScalar(Nothing,
                    "SELECT TOP 1 AccessTemplateId FROM HB_tblAccessTemplates WHERE CompanyId = @CompanyId AND IsDefault = @IsDefault ORDER BY AccessTemplateId",
                    General.Param("@CompanyId", customerCompanyId),
                    General.Param("@IsDefault", True)))
            End If
            ' A value of 0 or less here means the customer has no template and its company has no
            ' default. The account then has every permission, the same outcome as CustomerId 0.
            If templateId <= 0 Then Return Nothing

            ' From here on a template applies, so the result is never Nothing. A template with no
            ' permission rows returns an empty set, which denies every property rather than
            ' allowing them.
            Dim allowed As New HashSet(Of Integer)
            Using dr As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT PermissionId FROM HB_tblAccessTemplatePermissions WHERE AccessTemplateId = @AccessTemplateId",
                General.Param("@AccessTemplateId", templateId))
                ' Each row adds its id to the set. Duplicate PermissionId rows for one template
                ' collapse in the HashSet, so a repeated id grants exactly what a single row
                ' would. Ids that match no property in the constructor are kept but never read.
                While dr.Read()
                    allowed.Add(General.ToInt(dr("PermissionId")))
                End While
            End Using
            Return allowed
        End Function

        ''' <summary>
        ''' Nothing stands for "no template" and allows every id; otherwise membership decides. With
        ''' Allowed = {99}, id 99 gives True and id 145 gives False. With Allowed Nothing, both give
        ''' True. OrElse stops before Contains, so Contains is never called on Nothing.
        ''' </summary>
        Private Shared Function Allows(ByVal Allowed As HashSet(Of Integer), ByVal PermissionId As Integer) As Boolean
            Return Allowed Is Nothing OrElse Allowed.Contains(PermissionId)
        End Function

        ''' <summary>
        ''' The value of the permission property of that name (case ignored). An unknown name throws.
        ''' </summary>
        Friend Function IsAllowed(ByVal PermissionName As String) As Boolean
            ' The name is trimmed, and a Nothing name becomes an empty string, so GetProperty is
            ' never handed Nothing. IgnoreCase lets " exchmanagement " find ExchManagement. Only
            ' public instance properties are searched, so shared or non-public members of this
            ' class cannot be reached by name.
            Dim prop As PropertyInfo = GetType(AccessTemplates).GetProperty(If(PermissionName, String.Empty).Trim(),
                BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            ' Every property this class declares is Boolean, so the type test matters only if a
            ' public property of another type is added later. The message quotes the name as the
            ' caller passed it, before trimming.
            If prop Is Nothing OrElse prop.PropertyType IsNot GetType(Boolean) Then
                Throw New ArgumentException("There is no permission named """ & PermissionName & """.", NameOf(PermissionName))
            End If
            ' This returns the property's current value, not a new template read, so a value
            ' assigned through a setter after construction is what callers see. GetValue returns
            ' the Boolean boxed as an object, and CBool unboxes it.
            Return CBool(prop.GetValue(Me, Nothing))
        End Function

#End Region

    End Class

End Namespace
