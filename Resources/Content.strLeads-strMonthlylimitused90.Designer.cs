namespace Resources {
    public partial class Content {
        
        public static string strLeads {
            get {
                return ResourceManager.GetString("strLeads", resourceCulture);
            }
        }
        
        public static string StrLegacy {
            get {
                return ResourceManager.GetString("StrLegacy", resourceCulture);
            }
        }
        
        public static string strLegacyCopyVMFile {
            get {
                return ResourceManager.GetString("strLegacyCopyVMFile", resourceCulture);
            }
        }
        
        public static string strLegacyCSPOffers {
            get {
                return ResourceManager.GetString("strLegacyCSPOffers", resourceCulture);
            }
        }
        
        public static string StrLegacyOffers {
            get {
                return ResourceManager.GetString("StrLegacyOffers", resourceCulture);
            }
        }
        
        public static string strLegalForm {
            get {
                return ResourceManager.GetString("strLegalForm", resourceCulture);
            }
        }
        
        public static string StrLegalFormRegNo {
            get {
                return ResourceManager.GetString("StrLegalFormRegNo", resourceCulture);
            }
        }
        
        public static string strLengthIsGreaterThanChar {
            get {
                return ResourceManager.GetString("strLengthIsGreaterThanChar", resourceCulture);
            }
        }
        
        public static string strLicensedServicesEstimate {
            get {
                return ResourceManager.GetString("strLicensedServicesEstimate", resourceCulture);
            }
        }
        
        public static string strLicenseKey {
            get {
                return ResourceManager.GetString("strLicenseKey", resourceCulture);
            }
        }
        
        public static string strLicenseKeyApplied {
            get {
                return ResourceManager.GetString("strLicenseKeyApplied", resourceCulture);
            }
        }
        
        public static string strLicenseKeyNotAvailable {
            get {
                return ResourceManager.GetString("strLicenseKeyNotAvailable", resourceCulture);
            }
        }
        
        public static string strLicenseORId {
            get {
                return ResourceManager.GetString("strLicenseORId", resourceCulture);
            }
        }
        
        public static string strLicenseServiceLoggingEnabled {
            get {
                return ResourceManager.GetString("strLicenseServiceLoggingEnabled", resourceCulture);
            }
        }
        
        public static string strLicenseServiceNotRunning {
            get {
                return ResourceManager.GetString("strLicenseServiceNotRunning", resourceCulture);
            }
        }
        
        public static string strLicNotAvailableMsg {
            get {
                return ResourceManager.GetString("strLicNotAvailableMsg", resourceCulture);
            }
        }
        
        public static string strLimitActiveSessionsPerAccount {
            get {
                return ResourceManager.GetString("strLimitActiveSessionsPerAccount", resourceCulture);
            }
        }
        
        public static string strLimitAmount {
            get {
                return ResourceManager.GetString("strLimitAmount", resourceCulture);
            }
        }
        
        public static string strLimitUsed {
            get {
                return ResourceManager.GetString("strLimitUsed", resourceCulture);
            }
        }
        
        public static string strLineItemDescription {
            get {
                return ResourceManager.GetString("strLineItemDescription", resourceCulture);
            }
        }
        
        public static string strlink {
            get {
                return ResourceManager.GetString("strlink", resourceCulture);
            }
        }
        
        public static string strLinkedInAccount {
            get {
                return ResourceManager.GetString("strLinkedInAccount", resourceCulture);
            }
        }
        
        public static string strLinkedWithLocalOrg {
            get {
                return ResourceManager.GetString("strLinkedWithLocalOrg", resourceCulture);
            }
        }
        
        public static string strLinkedwithlocalOrganization {
            get {
                return ResourceManager.GetString("strLinkedwithlocalOrganization", resourceCulture);
            }
        }
        
        public static string strLinkExistingTenant {
            get {
                return ResourceManager.GetString("strLinkExistingTenant", resourceCulture);
            }
        }
        
        public static string strLinux {
            get {
                return ResourceManager.GetString("strLinux", resourceCulture);
            }
        }
        
        public static string strListingPereferences {
            get {
                return ResourceManager.GetString("strListingPereferences", resourceCulture);
            }
        }
        
        public static string strLiveMigrationAllowed {
            get {
                return ResourceManager.GetString("strLiveMigrationAllowed", resourceCulture);
            }
        }
        
        public static string strLoadAutoMappings {
            get {
                return ResourceManager.GetString("strLoadAutoMappings", resourceCulture);
            }
        }
        
        public static string strLoadTemplatesBasedOnAddons {
            get {
                return ResourceManager.GetString("strLoadTemplatesBasedOnAddons", resourceCulture);
            }
        }
        
        public static string strLocaleorcountryofTenantandpackagemismatch {
            get {
                return ResourceManager.GetString("strLocaleorcountryofTenantandpackagemismatch", resourceCulture);
            }
        }
        
        public static string strLock {
            get {
                return ResourceManager.GetString("strLock", resourceCulture);
            }
        }
        
        public static string strLocked {
            get {
                return ResourceManager.GetString("strLocked", resourceCulture);
            }
        }
        
        public static string strLogging {
            get {
                return ResourceManager.GetString("strLogging", resourceCulture);
            }
        }
        
        public static string strLoggingSettingSavedSuccessfully {
            get {
                return ResourceManager.GetString("strLoggingSettingSavedSuccessfully", resourceCulture);
            }
        }
        
        public static string strLoginAs {
            get {
                return ResourceManager.GetString("strLoginAs", resourceCulture);
            }
        }
        
        public static string strLoginAsAdminMsg {
            get {
                return ResourceManager.GetString("strLoginAsAdminMsg", resourceCulture);
            }
        }
        
        public static string strLoginAtYourMSTenant {
            get {
                return ResourceManager.GetString("strLoginAtYourMSTenant", resourceCulture);
            }
        }
        
        public static string StrLoginLogo {
            get {
                return ResourceManager.GetString("StrLoginLogo", resourceCulture);
            }
        }
        
        public static string strLoginNameEmailFormat {
            get {
                return ResourceManager.GetString("strLoginNameEmailFormat", resourceCulture);
            }
        }
        
        public static string StrLoginPagesSettings {
            get {
                return ResourceManager.GetString("StrLoginPagesSettings", resourceCulture);
            }
        }
        
        public static string StrLoginToTenant {
            get {
                return ResourceManager.GetString("StrLoginToTenant", resourceCulture);
            }
        }
        
        public static string strLoginUsingADFS {
            get {
                return ResourceManager.GetString("strLoginUsingADFS", resourceCulture);
            }
        }
        
        public static string strLoginUsingMicrosoftAccount {
            get {
                return ResourceManager.GetString("strLoginUsingMicrosoftAccount", resourceCulture);
            }
        }
        
        public static string StrLoginWithADFS {
            get {
                return ResourceManager.GetString("StrLoginWithADFS", resourceCulture);
            }
        }
        
        public static string strLogonHours {
            get {
                return ResourceManager.GetString("strLogonHours", resourceCulture);
            }
        }
        
        public static string strLogonHoursTemplate {
            get {
                return ResourceManager.GetString("strLogonHoursTemplate", resourceCulture);
            }
        }
        
        public static string strLowestnumberishighestpriority {
            get {
                return ResourceManager.GetString("strLowestnumberishighestpriority", resourceCulture);
            }
        }
        
        public static string strLPsOnHost {
            get {
                return ResourceManager.GetString("strLPsOnHost", resourceCulture);
            }
        }
        
        public static string strLync {
            get {
                return ResourceManager.GetString("strLync", resourceCulture);
            }
        }
        
        public static string strMAC {
            get {
                return ResourceManager.GetString("strMAC", resourceCulture);
            }
        }
        
        public static string strMacAddNotValid {
            get {
                return ResourceManager.GetString("strMacAddNotValid", resourceCulture);
            }
        }
        
        public static string strMacAddressChanges {
            get {
                return ResourceManager.GetString("strMacAddressChanges", resourceCulture);
            }
        }
        
        public static string strMacAddVMOff {
            get {
                return ResourceManager.GetString("strMacAddVMOff", resourceCulture);
            }
        }
        
        public static string strTalriRelBackupConfig {
            get {
                return ResourceManager.GetString("strTalriRelBackupConfig", resourceCulture);
            }
        }
        
        public static string strTalriRelLicensed {
            get {
                return ResourceManager.GetString("strTalriRelLicensed", resourceCulture);
            }
        }
        
        public static string StrRendavikLicenseTermsText {
            get {
                return ResourceManager.GetString("StrRendavikLicenseTermsText", resourceCulture);
            }
        }
        
        public static string strMailbox {
            get {
                return ResourceManager.GetString("strMailbox", resourceCulture);
            }
        }
        
        public static string strMailboxAdditionalDetailsInsertionInDatabaseCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxAdditionalDetailsInsertionInDatabaseCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxAlreadyExistswithSameAddress {
            get {
                return ResourceManager.GetString("strMailboxAlreadyExistswithSameAddress", resourceCulture);
            }
        }
        
        public static string strMailboxDatabaseCouldNotBBeAssociated {
            get {
                return ResourceManager.GetString("strMailboxDatabaseCouldNotBBeAssociated", resourceCulture);
            }
        }
        
        public static string strMailboxDatabaseSelectionCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxDatabaseSelectionCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxDataValidationChecksCompletedat {
            get {
                return ResourceManager.GetString("strMailboxDataValidationChecksCompletedat", resourceCulture);
            }
        }
        
        public static string strMailBoxDBNotBeAssociated {
            get {
                return ResourceManager.GetString("strMailBoxDBNotBeAssociated", resourceCulture);
            }
        }
        
        public static string strMailboxDetail {
            get {
                return ResourceManager.GetString("strMailboxDetail", resourceCulture);
            }
        }
        
        public static string strMailBoxDisableAudit {
            get {
                return ResourceManager.GetString("strMailBoxDisableAudit", resourceCulture);
            }
        }
        
        public static string strMailBoxEnableAudit {
            get {
                return ResourceManager.GetString("strMailBoxEnableAudit", resourceCulture);
            }
        }
        
        public static string strMailboxesAllocationOnDatabases {
            get {
                return ResourceManager.GetString("strMailboxesAllocationOnDatabases", resourceCulture);
            }
        }
        
        public static string strMailboxeslicensevalidationcompletedAt {
            get {
                return ResourceManager.GetString("strMailboxeslicensevalidationcompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxesWithLimit {
            get {
                return ResourceManager.GetString("strMailboxesWithLimit", resourceCulture);
            }
        }
        
        public static string strMailboxesWithRequestedLimitAlreadyExist {
            get {
                return ResourceManager.GetString("strMailboxesWithRequestedLimitAlreadyExist", resourceCulture);
            }
        }
        
        public static string strMailboxInsertionInDatabaseCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxInsertionInDatabaseCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxNotFoundForTheUPN {
            get {
                return ResourceManager.GetString("strMailboxNotFoundForTheUPN", resourceCulture);
            }
        }
        
        public static string strMailboxProcessingAuditLogEntryCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxProcessingAuditLogEntryCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxProcessingCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxProcessingCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxProvisioningJobInsertionInDatabaseCompletedAt {
            get {
                return ResourceManager.GetString("strMailboxProvisioningJobInsertionInDatabaseCompletedAt", resourceCulture);
            }
        }
        
        public static string strMailboxRequireddatavalidationcompletedat {
            get {
                return ResourceManager.GetString("strMailboxRequireddatavalidationcompletedat", resourceCulture);
            }
        }
        
        public static string strMailboxSelectionIsMandatory {
            get {
                return ResourceManager.GetString("strMailboxSelectionIsMandatory", resourceCulture);
            }
        }
        
        public static string strMailBoxWillMoveToRecovery {
            get {
                return ResourceManager.GetString("strMailBoxWillMoveToRecovery", resourceCulture);
            }
        }
        
        public static string strMailBoxWillPermanentlyDeleted {
            get {
                return ResourceManager.GetString("strMailBoxWillPermanentlyDeleted", resourceCulture);
            }
        }
        
        public static string StrMailContactImportSettings {
            get {
                return ResourceManager.GetString("StrMailContactImportSettings", resourceCulture);
            }
        }
        
        public static string strMailContactManagement {
            get {
                return ResourceManager.GetString("strMailContactManagement", resourceCulture);
            }
        }
        
        public static string StrMailContactUpdate {
            get {
                return ResourceManager.GetString("StrMailContactUpdate", resourceCulture);
            }
        }
        
        public static string strMailPlatform {
            get {
                return ResourceManager.GetString("strMailPlatform", resourceCulture);
            }
        }
        
        public static string strMainServiceLoggingEnabled {
            get {
                return ResourceManager.GetString("strMainServiceLoggingEnabled", resourceCulture);
            }
        }
        
        public static string strMaintainSessionHistory {
            get {
                return ResourceManager.GetString("strMaintainSessionHistory", resourceCulture);
            }
        }
        
        public static string strMaintainSessionHistoryFor {
            get {
                return ResourceManager.GetString("strMaintainSessionHistoryFor", resourceCulture);
            }
        }
        
        public static string strMakeSureToResourceFollow {
            get {
                return ResourceManager.GetString("strMakeSureToResourceFollow", resourceCulture);
            }
        }
        
        public static string strManageCSPDistributors {
            get {
                return ResourceManager.GetString("strManageCSPDistributors", resourceCulture);
            }
        }
        
        public static string strManagedBySubReseller {
            get {
                return ResourceManager.GetString("strManagedBySubReseller", resourceCulture);
            }
        }
        
        public static string strManagement {
            get {
                return ResourceManager.GetString("strManagement", resourceCulture);
            }
        }
        
        public static string StrManagementAppCertThumbprint {
            get {
                return ResourceManager.GetString("StrManagementAppCertThumbprint", resourceCulture);
            }
        }
        
        public static string StrManagementAppId {
            get {
                return ResourceManager.GetString("StrManagementAppId", resourceCulture);
            }
        }
        
        public static string StrManagementAppSecret {
            get {
                return ResourceManager.GetString("StrManagementAppSecret", resourceCulture);
            }
        }
        
        public static string strManagePendingVerificationDomain {
            get {
                return ResourceManager.GetString("strManagePendingVerificationDomain", resourceCulture);
            }
        }
        
        public static string strManageProfile {
            get {
                return ResourceManager.GetString("strManageProfile", resourceCulture);
            }
        }
        
        public static string strManageRDSAccounts {
            get {
                return ResourceManager.GetString("strManageRDSAccounts", resourceCulture);
            }
        }
        
        public static string strManageRDSProduct {
            get {
                return ResourceManager.GetString("strManageRDSProduct", resourceCulture);
            }
        }
        
        public static string strManageRDSServers {
            get {
                return ResourceManager.GetString("strManageRDSServers", resourceCulture);
            }
        }
        
        public static string strManageRenewalSettings {
            get {
                return ResourceManager.GetString("strManageRenewalSettings", resourceCulture);
            }
        }
        
        public static string StrManageSharepointOnline {
            get {
                return ResourceManager.GetString("StrManageSharepointOnline", resourceCulture);
            }
        }
        
        public static string strManageTeamNumbers {
            get {
                return ResourceManager.GetString("strManageTeamNumbers", resourceCulture);
            }
        }
        
        public static string strManageVerifiedDomain {
            get {
                return ResourceManager.GetString("strManageVerifiedDomain", resourceCulture);
            }
        }
        
        public static string strManageWFHAccounts {
            get {
                return ResourceManager.GetString("strManageWFHAccounts", resourceCulture);
            }
        }
        
        public static string strManageWFHProduct {
            get {
                return ResourceManager.GetString("strManageWFHProduct", resourceCulture);
            }
        }
        
        public static string strManageWFHServers {
            get {
                return ResourceManager.GetString("strManageWFHServers", resourceCulture);
            }
        }
        
        public static string strManageWorkFoldersReports {
            get {
                return ResourceManager.GetString("strManageWorkFoldersReports", resourceCulture);
            }
        }
        
        public static string strMAPIOverHTTPsAllowed {
            get {
                return ResourceManager.GetString("strMAPIOverHTTPsAllowed", resourceCulture);
            }
        }
        
        public static string strMappingIsUsedBySubscription {
            get {
                return ResourceManager.GetString("strMappingIsUsedBySubscription", resourceCulture);
            }
        }
        
        public static string strMargin {
            get {
                return ResourceManager.GetString("strMargin", resourceCulture);
            }
        }
        
        public static string strMax {
            get {
                return ResourceManager.GetString("strMax", resourceCulture);
            }
        }
        
        public static string strMaxdailyResourceusageQuotaLessThenOrEqualToOneMillion {
            get {
                return ResourceManager.GetString("strMaxdailyResourceusageQuotaLessThenOrEqualToOneMillion", resourceCulture);
            }
        }
        
        public static string strMaxFileSizeMBs {
            get {
                return ResourceManager.GetString("strMaxFileSizeMBs", resourceCulture);
            }
        }
        
        public static string strMaximum {
            get {
                return ResourceManager.GetString("strMaximum", resourceCulture);
            }
        }
        
        public static string strMaximumConflictInstances {
            get {
                return ResourceManager.GetString("strMaximumConflictInstances", resourceCulture);
            }
        }
        
        public static string strMaximumIOPS {
            get {
                return ResourceManager.GetString("strMaximumIOPS", resourceCulture);
            }
        }
        
        public static string strMaximumLicenses {
            get {
                return ResourceManager.GetString("strMaximumLicenses", resourceCulture);
            }
        }
        
        public static string strMaximumMailDomains {
            get {
                return ResourceManager.GetString("strMaximumMailDomains", resourceCulture);
            }
        }
        
        public static string strMaximumReceivingSizeLimitMB {
            get {
                return ResourceManager.GetString("strMaximumReceivingSizeLimitMB", resourceCulture);
            }
        }
        
        public static string strMaximumRecipientsLimit {
            get {
                return ResourceManager.GetString("strMaximumRecipientsLimit", resourceCulture);
            }
        }
        
        public static string strMaximumRetention {
            get {
                return ResourceManager.GetString("strMaximumRetention", resourceCulture);
            }
        }
        
        public static string strMaximumSendingSizelimitMB {
            get {
                return ResourceManager.GetString("strMaximumSendingSizelimitMB", resourceCulture);
            }
        }
        
        public static string strMaximumVirtualProcessorAllowedAre {
            get {
                return ResourceManager.GetString("strMaximumVirtualProcessorAllowedAre", resourceCulture);
            }
        }
        
        public static string strMaxIOPS {
            get {
                return ResourceManager.GetString("strMaxIOPS", resourceCulture);
            }
        }
        
        public static string strMaxIOPSMustBeGreateThanMinIOPS {
            get {
                return ResourceManager.GetString("strMaxIOPSMustBeGreateThanMinIOPS", resourceCulture);
            }
        }
        
        public static string strMaxMbps {
            get {
                return ResourceManager.GetString("strMaxMbps", resourceCulture);
            }
        }
        
        public static string strMaxMbpsgrtThanMinMbpsValue {
            get {
                return ResourceManager.GetString("strMaxMbpsgrtThanMinMbpsValue", resourceCulture);
            }
        }
        
        public static string strMaxMessageRecievingSize {
            get {
                return ResourceManager.GetString("strMaxMessageRecievingSize", resourceCulture);
            }
        }
        
        public static string strMaxMessageSendingSize {
            get {
                return ResourceManager.GetString("strMaxMessageSendingSize", resourceCulture);
            }
        }
        
        public static string strMaxMessageSize {
            get {
                return ResourceManager.GetString("strMaxMessageSize", resourceCulture);
            }
        }
        
        public static string StrMaxQty {
            get {
                return ResourceManager.GetString("StrMaxQty", resourceCulture);
            }
        }
        
        public static string strMaxRecepientMessageSize {
            get {
                return ResourceManager.GetString("strMaxRecepientMessageSize", resourceCulture);
            }
        }
        
        public static string strMaxSizeGBs {
            get {
                return ResourceManager.GetString("strMaxSizeGBs", resourceCulture);
            }
        }
        
        public static string strMaxStorageQuotaGB {
            get {
                return ResourceManager.GetString("strMaxStorageQuotaGB", resourceCulture);
            }
        }
        
        public static string strMaxTenantProvisioning {
            get {
                return ResourceManager.GetString("strMaxTenantProvisioning", resourceCulture);
            }
        }
        
        public static string strMaxVirtualMachine {
            get {
                return ResourceManager.GetString("strMaxVirtualMachine", resourceCulture);
            }
        }
        
        public static string strMaxVirtualProcessorareAllowedinHyperV2008 {
            get {
                return ResourceManager.GetString("strMaxVirtualProcessorareAllowedinHyperV2008", resourceCulture);
            }
        }
        
        public static string strMaxVirtualProcessorareAllowedinHyperV2012AndHigher {
            get {
                return ResourceManager.GetString("strMaxVirtualProcessorareAllowedinHyperV2012AndHigher", resourceCulture);
            }
        }
        
        public static string strMaxVMs {
            get {
                return ResourceManager.GetString("strMaxVMs", resourceCulture);
            }
        }
        
        public static string strMBHour {
            get {
                return ResourceManager.GetString("strMBHour", resourceCulture);
            }
        }
        
        public static string StrMbxImportSettings {
            get {
                return ResourceManager.GetString("StrMbxImportSettings", resourceCulture);
            }
        }
        
        public static string strMCOEVNotProv {
            get {
                return ResourceManager.GetString("strMCOEVNotProv", resourceCulture);
            }
        }
        
        public static string strMember {
            get {
                return ResourceManager.GetString("strMember", resourceCulture);
            }
        }
        
        public static string strMemberName {
            get {
                return ResourceManager.GetString("strMemberName", resourceCulture);
            }
        }
        
        public static string strMembers {
            get {
                return ResourceManager.GetString("strMembers", resourceCulture);
            }
        }
        
        public static string strMembersNoteOnBulkDistList {
            get {
                return ResourceManager.GetString("strMembersNoteOnBulkDistList", resourceCulture);
            }
        }
        
        public static string strMemoryAllocatedToVMs {
            get {
                return ResourceManager.GetString("strMemoryAllocatedToVMs", resourceCulture);
            }
        }
        
        public static string strMemoryBufferRGVErrorMsg {
            get {
                return ResourceManager.GetString("strMemoryBufferRGVErrorMsg", resourceCulture);
            }
        }
        
        public static string strMemoryOnHost {
            get {
                return ResourceManager.GetString("strMemoryOnHost", resourceCulture);
            }
        }
        
        public static string strMemoryRAMMB {
            get {
                return ResourceManager.GetString("strMemoryRAMMB", resourceCulture);
            }
        }
        
        public static string strMemoryType {
            get {
                return ResourceManager.GetString("strMemoryType", resourceCulture);
            }
        }
        
        public static string strMemoryWeightCannotGreater {
            get {
                return ResourceManager.GetString("strMemoryWeightCannotGreater", resourceCulture);
            }
        }
        
        public static string strMemoryWeightRGVErrorMsg {
            get {
                return ResourceManager.GetString("strMemoryWeightRGVErrorMsg", resourceCulture);
            }
        }
        
        public static string strMessage {
            get {
                return ResourceManager.GetString("strMessage", resourceCulture);
            }
        }
        
        public static string strMessageCopySettingsOnMailbox {
            get {
                return ResourceManager.GetString("strMessageCopySettingsOnMailbox", resourceCulture);
            }
        }
        
        public static string strMeter {
            get {
                return ResourceManager.GetString("strMeter", resourceCulture);
            }
        }
        
        public static string strMeteredBilling {
            get {
                return ResourceManager.GetString("strMeteredBilling", resourceCulture);
            }
        }
        
        public static string strMeterId {
            get {
                return ResourceManager.GetString("strMeterId", resourceCulture);
            }
        }
        
        public static string strMetrics {
            get {
                return ResourceManager.GetString("strMetrics", resourceCulture);
            }
        }
        
        public static string strMFAConfiguration {
            get {
                return ResourceManager.GetString("strMFAConfiguration", resourceCulture);
            }
        }
        
        public static string strMFAIsEnabledForUser {
            get {
                return ResourceManager.GetString("strMFAIsEnabledForUser", resourceCulture);
            }
        }
        
        public static string strMHzHour {
            get {
                return ResourceManager.GetString("strMHzHour", resourceCulture);
            }
        }
        
        public static string StrMicrosoft {
            get {
                return ResourceManager.GetString("StrMicrosoft", resourceCulture);
            }
        }
        
        public static string strMicrosoft365 {
            get {
                return ResourceManager.GetString("strMicrosoft365", resourceCulture);
            }
        }
        
        public static string strMicrosoftCharges {
            get {
                return ResourceManager.GetString("strMicrosoftCharges", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgreementEuropeMiddleEastAfrica {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgreementEuropeMiddleEastAfrica", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgreementJapan {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgreementJapan", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgreementKorea {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgreementKorea", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgreementTaiwan {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgreementTaiwan", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgrreementAmerica {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgrreementAmerica", resourceCulture);
            }
        }
        
        public static string strMicrosoftCloudResellerAgrreementAsiaAustraliaAndPacific {
            get {
                return ResourceManager.GetString("strMicrosoftCloudResellerAgrreementAsiaAustraliaAndPacific", resourceCulture);
            }
        }
        
        public static string strMicroSoftCSPOffers {
            get {
                return ResourceManager.GetString("strMicroSoftCSPOffers", resourceCulture);
            }
        }
        
        public static string strMicroSoftCSPProfiles {
            get {
                return ResourceManager.GetString("strMicroSoftCSPProfiles", resourceCulture);
            }
        }
        
        public static string strMicrosoftPrice {
            get {
                return ResourceManager.GetString("strMicrosoftPrice", resourceCulture);
            }
        }
        
        public static string strMicrosoftRate {
            get {
                return ResourceManager.GetString("strMicrosoftRate", resourceCulture);
            }
        }
        
        public static string strMicrsoftPortalLink {
            get {
                return ResourceManager.GetString("strMicrsoftPortalLink", resourceCulture);
            }
        }
        
        public static string StrMigrateTo {
            get {
                return ResourceManager.GetString("StrMigrateTo", resourceCulture);
            }
        }
        
        public static string StrMigrateToNCE {
            get {
                return ResourceManager.GetString("StrMigrateToNCE", resourceCulture);
            }
        }
        
        public static string StrMigrationDetails {
            get {
                return ResourceManager.GetString("StrMigrationDetails", resourceCulture);
            }
        }
        
        public static string StrMigrationMailboxes {
            get {
                return ResourceManager.GetString("StrMigrationMailboxes", resourceCulture);
            }
        }
        
        public static string strMigrations {
            get {
                return ResourceManager.GetString("strMigrations", resourceCulture);
            }
        }
        
        public static string strMimeCast {
            get {
                return ResourceManager.GetString("strMimeCast", resourceCulture);
            }
        }
        
        public static string strMimeCastAccounts {
            get {
                return ResourceManager.GetString("strMimeCastAccounts", resourceCulture);
            }
        }
        
        public static string strMimeCastAPISettings {
            get {
                return ResourceManager.GetString("strMimeCastAPISettings", resourceCulture);
            }
        }
        
        public static string strMimeCastContactCode {
            get {
                return ResourceManager.GetString("strMimeCastContactCode", resourceCulture);
            }
        }
        
        public static string strMinimum {
            get {
                return ResourceManager.GetString("strMinimum", resourceCulture);
            }
        }
        
        public static string strMinimumIOPS {
            get {
                return ResourceManager.GetString("strMinimumIOPS", resourceCulture);
            }
        }
        
        public static string strMinimumRAM {
            get {
                return ResourceManager.GetString("strMinimumRAM", resourceCulture);
            }
        }
        
        public static string strMinimumRAMRGVErrorMsg {
            get {
                return ResourceManager.GetString("strMinimumRAMRGVErrorMsg", resourceCulture);
            }
        }
        
        public static string StrMinimumUserNamePBX {
            get {
                return ResourceManager.GetString("StrMinimumUserNamePBX", resourceCulture);
            }
        }
        
        public static string strMinIOPS {
            get {
                return ResourceManager.GetString("strMinIOPS", resourceCulture);
            }
        }
        
        public static string strMinMbps {
            get {
                return ResourceManager.GetString("strMinMbps", resourceCulture);
            }
        }
        
        public static string strMinPrivAdminRole {
            get {
                return ResourceManager.GetString("strMinPrivAdminRole", resourceCulture);
            }
        }
        
        public static string StrMinQty {
            get {
                return ResourceManager.GetString("StrMinQty", resourceCulture);
            }
        }
        
        public static string strMinSuperAdminRole {
            get {
                return ResourceManager.GetString("strMinSuperAdminRole", resourceCulture);
            }
        }
        
        public static string strMinutes {
            get {
                return ResourceManager.GetString("strMinutes", resourceCulture);
            }
        }
        
        public static string strMinutesPerSubscriber {
            get {
                return ResourceManager.GetString("strMinutesPerSubscriber", resourceCulture);
            }
        }
        
        public static string strMiscProductDescription {
            get {
                return ResourceManager.GetString("strMiscProductDescription", resourceCulture);
            }
        }
        
        public static string strMiscProductMenu {
            get {
                return ResourceManager.GetString("strMiscProductMenu", resourceCulture);
            }
        }
        
        public static string strMiscProductTitle {
            get {
                return ResourceManager.GetString("strMiscProductTitle", resourceCulture);
            }
        }
        
        public static string StrMissingCompanyVatMsg {
            get {
                return ResourceManager.GetString("StrMissingCompanyVatMsg", resourceCulture);
            }
        }
        
        public static string strMobileDeviceDetail {
            get {
                return ResourceManager.GetString("strMobileDeviceDetail", resourceCulture);
            }
        }
        
        public static string strMobileDeviceName {
            get {
                return ResourceManager.GetString("strMobileDeviceName", resourceCulture);
            }
        }
        
        public static string strMobileDevicesEnabled {
            get {
                return ResourceManager.GetString("strMobileDevicesEnabled", resourceCulture);
            }
        }
        
        public static string strMobileNoIsRequiredAndMissing {
            get {
                return ResourceManager.GetString("strMobileNoIsRequiredAndMissing", resourceCulture);
            }
        }
        
        public static string strModerate {
            get {
                return ResourceManager.GetString("strModerate", resourceCulture);
            }
        }
        
        public static string strMonthly {
            get {
                return ResourceManager.GetString("strMonthly", resourceCulture);
            }
        }
        
        public static string strMonthlycreditlimit {
            get {
                return ResourceManager.GetString("strMonthlycreditlimit", resourceCulture);
            }
        }
        
        public static string strMonthlyCreditLimitUsed {
            get {
                return ResourceManager.GetString("strMonthlyCreditLimitUsed", resourceCulture);
            }
        }
        
        public static string strMonthlyLimit {
            get {
                return ResourceManager.GetString("strMonthlyLimit", resourceCulture);
            }
        }
        
        public static string strMonthlyLimitAlert {
            get {
                return ResourceManager.GetString("strMonthlyLimitAlert", resourceCulture);
            }
        }
        
        public static string strMonthlyLimitUsed {
            get {
                return ResourceManager.GetString("strMonthlyLimitUsed", resourceCulture);
            }
        }
        
        public static string strMonthlylimitused70 {
            get {
                return ResourceManager.GetString("strMonthlylimitused70", resourceCulture);
            }
        }
        
        public static string strMonthlylimitused80 {
            get {
                return ResourceManager.GetString("strMonthlylimitused80", resourceCulture);
            }
        }
        
        public static string strMonthlylimitused90 {
            get {
                return ResourceManager.GetString("strMonthlylimitused90", resourceCulture);
            }
        }
    }
}
