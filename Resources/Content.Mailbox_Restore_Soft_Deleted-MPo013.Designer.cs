namespace Resources {
    public partial class Content {
        
        public static string Mailbox_Restore_Soft_Deleted {
            get {
                return ResourceManager.GetString("Mailbox_Restore_Soft_Deleted", resourceCulture);
            }
        }
        
        public static string MailBox_Set_OWAMailboxPolicy {
            get {
                return ResourceManager.GetString("MailBox_Set_OWAMailboxPolicy", resourceCulture);
            }
        }
        
        public static string Mailbox_Soft_Delete {
            get {
                return ResourceManager.GetString("Mailbox_Soft_Delete", resourceCulture);
            }
        }
        
        public static string MailboxAddonsUsageReport {
            get {
                return ResourceManager.GetString("MailboxAddonsUsageReport", resourceCulture);
            }
        }
        
        public static string MailboxArchiveGuid {
            get {
                return ResourceManager.GetString("MailboxArchiveGuid", resourceCulture);
            }
        }
        
        public static string MailboxArchiveName {
            get {
                return ResourceManager.GetString("MailboxArchiveName", resourceCulture);
            }
        }
        
        public static string MailboxArchiveUsage {
            get {
                return ResourceManager.GetString("MailboxArchiveUsage", resourceCulture);
            }
        }
        
        public static string MailboxAuditLogManagementAllowed {
            get {
                return ResourceManager.GetString("MailboxAuditLogManagementAllowed", resourceCulture);
            }
        }
        
        public static string MailboxCulture {
            get {
                return ResourceManager.GetString("MailboxCulture", resourceCulture);
            }
        }
        
        public static string MailboxDatabaseSize {
            get {
                return ResourceManager.GetString("MailboxDatabaseSize", resourceCulture);
            }
        }
        
        public static string MailBoxDbName {
            get {
                return ResourceManager.GetString("MailBoxDbName", resourceCulture);
            }
        }
        
        public static string MailboxDevices {
            get {
                return ResourceManager.GetString("MailboxDevices", resourceCulture);
            }
        }
        
        public static string MailboxesMigration {
            get {
                return ResourceManager.GetString("MailboxesMigration", resourceCulture);
            }
        }
        
        public static string MailboxGeneralSettings {
            get {
                return ResourceManager.GetString("MailboxGeneralSettings", resourceCulture);
            }
        }
        
        public static string MailBoxGUID {
            get {
                return ResourceManager.GetString("MailBoxGUID", resourceCulture);
            }
        }
        
        public static string MailboxGuidForMigration {
            get {
                return ResourceManager.GetString("MailboxGuidForMigration", resourceCulture);
            }
        }
        
        public static string MailboxLogReport {
            get {
                return ResourceManager.GetString("MailboxLogReport", resourceCulture);
            }
        }
        
        public static string MailboxMailContact {
            get {
                return ResourceManager.GetString("MailboxMailContact", resourceCulture);
            }
        }
        
        public static string MailboxMailContactSuccessful {
            get {
                return ResourceManager.GetString("MailboxMailContactSuccessful", resourceCulture);
            }
        }
        
        public static string MailboxManager {
            get {
                return ResourceManager.GetString("MailboxManager", resourceCulture);
            }
        }
        
        public static string MailboxMigration {
            get {
                return ResourceManager.GetString("MailboxMigration", resourceCulture);
            }
        }
        
        public static string MailboxOrDL {
            get {
                return ResourceManager.GetString("MailboxOrDL", resourceCulture);
            }
        }
        
        public static string MailboxRecipientTypeDetails {
            get {
                return ResourceManager.GetString("MailboxRecipientTypeDetails", resourceCulture);
            }
        }
        
        public static string MailboxSigLic {
            get {
                return ResourceManager.GetString("MailboxSigLic", resourceCulture);
            }
        }
        
        public static string MailboxSize {
            get {
                return ResourceManager.GetString("MailboxSize", resourceCulture);
            }
        }
        
        public static string MailboxTemplateCreationAllowed {
            get {
                return ResourceManager.GetString("MailboxTemplateCreationAllowed", resourceCulture);
            }
        }
        
        public static string MailboxTemplateDetail {
            get {
                return ResourceManager.GetString("MailboxTemplateDetail", resourceCulture);
            }
        }
        
        public static string Mailboxtemplaterequired {
            get {
                return ResourceManager.GetString("Mailboxtemplaterequired", resourceCulture);
            }
        }
        
        public static string MailboxUsageHistory {
            get {
                return ResourceManager.GetString("MailboxUsageHistory", resourceCulture);
            }
        }
        
        public static string MailChimp {
            get {
                return ResourceManager.GetString("MailChimp", resourceCulture);
            }
        }
        
        public static string MailChimpAPIKeyHint {
            get {
                return ResourceManager.GetString("MailChimpAPIKeyHint", resourceCulture);
            }
        }
        
        public static string MailChimpListing {
            get {
                return ResourceManager.GetString("MailChimpListing", resourceCulture);
            }
        }
        
        public static string MailChimpSetting {
            get {
                return ResourceManager.GetString("MailChimpSetting", resourceCulture);
            }
        }
        
        public static string MailDomainAliasesAllowed {
            get {
                return ResourceManager.GetString("MailDomainAliasesAllowed", resourceCulture);
            }
        }
        
        public static string MailDomainTurnOnOffAllowed {
            get {
                return ResourceManager.GetString("MailDomainTurnOnOffAllowed", resourceCulture);
            }
        }
        
        public static string MailEnabledSecurityGroups {
            get {
                return ResourceManager.GetString("MailEnabledSecurityGroups", resourceCulture);
            }
        }
        
        public static string MailFlow {
            get {
                return ResourceManager.GetString("MailFlow", resourceCulture);
            }
        }
        
        public static string MailFlowMoniteringAllowed {
            get {
                return ResourceManager.GetString("MailFlowMoniteringAllowed", resourceCulture);
            }
        }
        
        public static string MailingList {
            get {
                return ResourceManager.GetString("MailingList", resourceCulture);
            }
        }
        
        public static string MailingLists {
            get {
                return ResourceManager.GetString("MailingLists", resourceCulture);
            }
        }
        
        public static string MailOnly {
            get {
                return ResourceManager.GetString("MailOnly", resourceCulture);
            }
        }
        
        public static string MailOnlyHostingAccounts {
            get {
                return ResourceManager.GetString("MailOnlyHostingAccounts", resourceCulture);
            }
        }
        
        public static string MailOnlySubscription {
            get {
                return ResourceManager.GetString("MailOnlySubscription", resourceCulture);
            }
        }
        
        public static string MailReceived {
            get {
                return ResourceManager.GetString("MailReceived", resourceCulture);
            }
        }
        
        public static string MailReceivedBy {
            get {
                return ResourceManager.GetString("MailReceivedBy", resourceCulture);
            }
        }
        
        public static string MailReceivedFrom {
            get {
                return ResourceManager.GetString("MailReceivedFrom", resourceCulture);
            }
        }
        
        public static string MailSent {
            get {
                return ResourceManager.GetString("MailSent", resourceCulture);
            }
        }
        
        public static string MailSentBy {
            get {
                return ResourceManager.GetString("MailSentBy", resourceCulture);
            }
        }
        
        public static string MailSentTo {
            get {
                return ResourceManager.GetString("MailSentTo", resourceCulture);
            }
        }
        
        public static string Mailtip {
            get {
                return ResourceManager.GetString("Mailtip", resourceCulture);
            }
        }
        
        public static string MailUser {
            get {
                return ResourceManager.GetString("MailUser", resourceCulture);
            }
        }
        
        public static string MailUserManagementAllowed {
            get {
                return ResourceManager.GetString("MailUserManagementAllowed", resourceCulture);
            }
        }
        
        public static string MailUsers {
            get {
                return ResourceManager.GetString("MailUsers", resourceCulture);
            }
        }
        
        public static string Male {
            get {
                return ResourceManager.GetString("Male", resourceCulture);
            }
        }
        
        public static string Manage {
            get {
                return ResourceManager.GetString("Manage", resourceCulture);
            }
        }
        
        public static string ManageADDashboard {
            get {
                return ResourceManager.GetString("ManageADDashboard", resourceCulture);
            }
        }
        
        public static string ManageADGroupReports {
            get {
                return ResourceManager.GetString("ManageADGroupReports", resourceCulture);
            }
        }
        
        public static string ManageADProduct {
            get {
                return ResourceManager.GetString("ManageADProduct", resourceCulture);
            }
        }
        
        public static string ManageADUserReports {
            get {
                return ResourceManager.GetString("ManageADUserReports", resourceCulture);
            }
        }
        
        public static string ManageAliases {
            get {
                return ResourceManager.GetString("ManageAliases", resourceCulture);
            }
        }
        
        public static string ManageAudioConferencing {
            get {
                return ResourceManager.GetString("ManageAudioConferencing", resourceCulture);
            }
        }
        
        public static string ManageAuth {
            get {
                return ResourceManager.GetString("ManageAuth", resourceCulture);
            }
        }
        
        public static string ManageBilling {
            get {
                return ResourceManager.GetString("ManageBilling", resourceCulture);
            }
        }
        
        public static string ManageBillingImportExport {
            get {
                return ResourceManager.GetString("ManageBillingImportExport", resourceCulture);
            }
        }
        
        public static string ManageCSP {
            get {
                return ResourceManager.GetString("ManageCSP", resourceCulture);
            }
        }
        
        public static string ManageCSPPhoneNumbers {
            get {
                return ResourceManager.GetString("ManageCSPPhoneNumbers", resourceCulture);
            }
        }
        
        public static string manageDatabases {
            get {
                return ResourceManager.GetString("manageDatabases", resourceCulture);
            }
        }
        
        public static string ManageExchMailboxDevices {
            get {
                return ResourceManager.GetString("ManageExchMailboxDevices", resourceCulture);
            }
        }
        
        public static string ManageFirewallRule {
            get {
                return ResourceManager.GetString("ManageFirewallRule", resourceCulture);
            }
        }
        
        public static string ManageInterfaces {
            get {
                return ResourceManager.GetString("ManageInterfaces", resourceCulture);
            }
        }
        
        public static string ManageInterfacesFor {
            get {
                return ResourceManager.GetString("ManageInterfacesFor", resourceCulture);
            }
        }
        
        public static string ManageMimeCast {
            get {
                return ResourceManager.GetString("ManageMimeCast", resourceCulture);
            }
        }
        
        public static string ManageMimeCastAccounts {
            get {
                return ResourceManager.GetString("ManageMimeCastAccounts", resourceCulture);
            }
        }
        
        public static string ManageMimeCastAPISettings {
            get {
                return ResourceManager.GetString("ManageMimeCastAPISettings", resourceCulture);
            }
        }
        
        public static string ManageNAT {
            get {
                return ResourceManager.GetString("ManageNAT", resourceCulture);
            }
        }
        
        public static string manageODBCDSN {
            get {
                return ResourceManager.GetString("manageODBCDSN", resourceCulture);
            }
        }
        
        public static string ManagePBI {
            get {
                return ResourceManager.GetString("ManagePBI", resourceCulture);
            }
        }
        
        public static string ManagePublicIP {
            get {
                return ResourceManager.GetString("ManagePublicIP", resourceCulture);
            }
        }
        
        public static string ManageRecovery {
            get {
                return ResourceManager.GetString("ManageRecovery", resourceCulture);
            }
        }
        
        public static string ManageRecycleBin {
            get {
                return ResourceManager.GetString("ManageRecycleBin", resourceCulture);
            }
        }
        
        public static string ManageReports {
            get {
                return ResourceManager.GetString("ManageReports", resourceCulture);
            }
        }
        
        public static string ManageSaferPayAliases {
            get {
                return ResourceManager.GetString("ManageSaferPayAliases", resourceCulture);
            }
        }
        
        public static string ManageSDNServer {
            get {
                return ResourceManager.GetString("ManageSDNServer", resourceCulture);
            }
        }
        
        public static string ManageServerMappings {
            get {
                return ResourceManager.GetString("ManageServerMappings", resourceCulture);
            }
        }
        
        public static string ManageSMSSettings {
            get {
                return ResourceManager.GetString("ManageSMSSettings", resourceCulture);
            }
        }
        
        public static string ManageSSL {
            get {
                return ResourceManager.GetString("ManageSSL", resourceCulture);
            }
        }
        
        public static string ManageTenantViaPanel {
            get {
                return ResourceManager.GetString("ManageTenantViaPanel", resourceCulture);
            }
        }
        
        public static string ManageTenantViaPanelNote {
            get {
                return ResourceManager.GetString("ManageTenantViaPanelNote", resourceCulture);
            }
        }
        
        public static string ManageVNet {
            get {
                return ResourceManager.GetString("ManageVNet", resourceCulture);
            }
        }
        
        public static string ManageVoiceAccount {
            get {
                return ResourceManager.GetString("ManageVoiceAccount", resourceCulture);
            }
        }
        
        public static string ManageVoiceProduct {
            get {
                return ResourceManager.GetString("ManageVoiceProduct", resourceCulture);
            }
        }
        
        public static string ManageWorkflow {
            get {
                return ResourceManager.GetString("ManageWorkflow", resourceCulture);
            }
        }
        
        public static string mandateCantBeDisabled {
            get {
                return ResourceManager.GetString("mandateCantBeDisabled", resourceCulture);
            }
        }
        
        public static string MandateDate {
            get {
                return ResourceManager.GetString("MandateDate", resourceCulture);
            }
        }
        
        public static string MandateRequestId {
            get {
                return ResourceManager.GetString("MandateRequestId", resourceCulture);
            }
        }
        
        public static string Mandates {
            get {
                return ResourceManager.GetString("Mandates", resourceCulture);
            }
        }
        
        public static string ManualResume {
            get {
                return ResourceManager.GetString("ManualResume", resourceCulture);
            }
        }
        
        public static string MarkAsPaid {
            get {
                return ResourceManager.GetString("MarkAsPaid", resourceCulture);
            }
        }
        
        public static string MarkAsPending {
            get {
                return ResourceManager.GetString("MarkAsPending", resourceCulture);
            }
        }
        
        public static string Marketingmaterialenabled {
            get {
                return ResourceManager.GetString("Marketingmaterialenabled", resourceCulture);
            }
        }
        
        public static string MarketplaceCode {
            get {
                return ResourceManager.GetString("MarketplaceCode", resourceCulture);
            }
        }
        
        public static string MarkSelectedLocale {
            get {
                return ResourceManager.GetString("MarkSelectedLocale", resourceCulture);
            }
        }
        
        public static string MatchSenderAaddressInMessage {
            get {
                return ResourceManager.GetString("MatchSenderAaddressInMessage", resourceCulture);
            }
        }
        
        public static string maxAmountLimitError {
            get {
                return ResourceManager.GetString("maxAmountLimitError", resourceCulture);
            }
        }
        
        public static string MaxChar64 {
            get {
                return ResourceManager.GetString("MaxChar64", resourceCulture);
            }
        }
        
        public static string MaxConcurrentIncrementalSync {
            get {
                return ResourceManager.GetString("MaxConcurrentIncrementalSync", resourceCulture);
            }
        }
        
        public static string MaxConcurrentMigrations {
            get {
                return ResourceManager.GetString("MaxConcurrentMigrations", resourceCulture);
            }
        }
        
        public static string maxEmailAlias {
            get {
                return ResourceManager.GetString("maxEmailAlias", resourceCulture);
            }
        }
        
        public static string maxEmailAliasesReached {
            get {
                return ResourceManager.GetString("maxEmailAliasesReached", resourceCulture);
            }
        }
        
        public static string maxFileUploadSize {
            get {
                return ResourceManager.GetString("maxFileUploadSize", resourceCulture);
            }
        }
        
        public static string MaximumAmount {
            get {
                return ResourceManager.GetString("MaximumAmount", resourceCulture);
            }
        }
        
        public static string MaximumConflictInstances {
            get {
                return ResourceManager.GetString("MaximumConflictInstances", resourceCulture);
            }
        }
        
        public static string MaximumExportJobstobecreatedinparallelonaserver {
            get {
                return ResourceManager.GetString("MaximumExportJobstobecreatedinparallelonaserver", resourceCulture);
            }
        }
        
        public static string MaximumFileUploadSize {
            get {
                return ResourceManager.GetString("MaximumFileUploadSize", resourceCulture);
            }
        }
        
        public static string MaximumSeedsInParallel {
            get {
                return ResourceManager.GetString("MaximumSeedsInParallel", resourceCulture);
            }
        }
        
        public static string MaximumSize {
            get {
                return ResourceManager.GetString("MaximumSize", resourceCulture);
            }
        }
        
        public static string maxMailDomainAlias {
            get {
                return ResourceManager.GetString("maxMailDomainAlias", resourceCulture);
            }
        }
        
        public static string maxMailDomainAliasesReached {
            get {
                return ResourceManager.GetString("maxMailDomainAliasesReached", resourceCulture);
            }
        }
        
        public static string MaxPassAgeValidation {
            get {
                return ResourceManager.GetString("MaxPassAgeValidation", resourceCulture);
            }
        }
        
        public static string MaxPasswordAge {
            get {
                return ResourceManager.GetString("MaxPasswordAge", resourceCulture);
            }
        }
        
        public static string MBTemplateNotFound {
            get {
                return ResourceManager.GetString("MBTemplateNotFound", resourceCulture);
            }
        }
        
        public static string MD200 {
            get {
                return ResourceManager.GetString("MD200", resourceCulture);
            }
        }
        
        public static string MD201 {
            get {
                return ResourceManager.GetString("MD201", resourceCulture);
            }
        }
        
        public static string MD203 {
            get {
                return ResourceManager.GetString("MD203", resourceCulture);
            }
        }
        
        public static string ME909 {
            get {
                return ResourceManager.GetString("ME909", resourceCulture);
            }
        }
        
        public static string MeetingRooms {
            get {
                return ResourceManager.GetString("MeetingRooms", resourceCulture);
            }
        }
        
        public static string MemberEmailNotExistsErrorMessage {
            get {
                return ResourceManager.GetString("MemberEmailNotExistsErrorMessage", resourceCulture);
            }
        }
        
        public static string MemberEmails {
            get {
                return ResourceManager.GetString("MemberEmails", resourceCulture);
            }
        }
        
        public static string MemberInAcceptAndRejectMessageFromError {
            get {
                return ResourceManager.GetString("MemberInAcceptAndRejectMessageFromError", resourceCulture);
            }
        }
        
        public static string MemberJoinRestriction {
            get {
                return ResourceManager.GetString("MemberJoinRestriction", resourceCulture);
            }
        }
        
        public static string MemberLeaveRestriction {
            get {
                return ResourceManager.GetString("MemberLeaveRestriction", resourceCulture);
            }
        }
        
        public static string MemberscannotbemodifiedforDynamicDL {
            get {
                return ResourceManager.GetString("MemberscannotbemodifiedforDynamicDL", resourceCulture);
            }
        }
        
        public static string Membership {
            get {
                return ResourceManager.GetString("Membership", resourceCulture);
            }
        }
        
        public static string MembershipApproval {
            get {
                return ResourceManager.GetString("MembershipApproval", resourceCulture);
            }
        }
        
        public static string MembersReport {
            get {
                return ResourceManager.GetString("MembersReport", resourceCulture);
            }
        }
        
        public static string memOfSG {
            get {
                return ResourceManager.GetString("memOfSG", resourceCulture);
            }
        }
        
        public static string memOfSGError {
            get {
                return ResourceManager.GetString("memOfSGError", resourceCulture);
            }
        }
        
        public static string MemoryAllocated {
            get {
                return ResourceManager.GetString("MemoryAllocated", resourceCulture);
            }
        }
        
        public static string MemoryConsumed {
            get {
                return ResourceManager.GetString("MemoryConsumed", resourceCulture);
            }
        }
        
        public static string MemoryGB {
            get {
                return ResourceManager.GetString("MemoryGB", resourceCulture);
            }
        }
        
        public static string MemoryPercentage {
            get {
                return ResourceManager.GetString("MemoryPercentage", resourceCulture);
            }
        }
        
        public static string MemoryUsage {
            get {
                return ResourceManager.GetString("MemoryUsage", resourceCulture);
            }
        }
        
        public static string MemoryUsageInMB {
            get {
                return ResourceManager.GetString("MemoryUsageInMB", resourceCulture);
            }
        }
        
        public static string MemoryUsageInPercentage {
            get {
                return ResourceManager.GetString("MemoryUsageInPercentage", resourceCulture);
            }
        }
        
        public static string MessageApproval {
            get {
                return ResourceManager.GetString("MessageApproval", resourceCulture);
            }
        }
        
        public static string MessageHeader {
            get {
                return ResourceManager.GetString("MessageHeader", resourceCulture);
            }
        }
        
        public static string MessageId {
            get {
                return ResourceManager.GetString("MessageId", resourceCulture);
            }
        }
        
        public static string MessageNameId {
            get {
                return ResourceManager.GetString("MessageNameId", resourceCulture);
            }
        }
        
        public static string MessageSize {
            get {
                return ResourceManager.GetString("MessageSize", resourceCulture);
            }
        }
        
        public static string MessageSubject {
            get {
                return ResourceManager.GetString("MessageSubject", resourceCulture);
            }
        }
        
        public static string Meter {
            get {
                return ResourceManager.GetString("Meter", resourceCulture);
            }
        }
        
        public static string MeterId {
            get {
                return ResourceManager.GetString("MeterId", resourceCulture);
            }
        }
        
        public static string MeterName {
            get {
                return ResourceManager.GetString("MeterName", resourceCulture);
            }
        }
        
        public static string Method {
            get {
                return ResourceManager.GetString("Method", resourceCulture);
            }
        }
        
        public static string MFAAdminUsersCompliance {
            get {
                return ResourceManager.GetString("MFAAdminUsersCompliance", resourceCulture);
            }
        }
        
        public static string MFAAuthenticationCompliance {
            get {
                return ResourceManager.GetString("MFAAuthenticationCompliance", resourceCulture);
            }
        }
        
        public static string MFAEnabled {
            get {
                return ResourceManager.GetString("MFAEnabled", resourceCulture);
            }
        }
        
        public static string Microsoft365 {
            get {
                return ResourceManager.GetString("Microsoft365", resourceCulture);
            }
        }
        
        public static string Microsoft365Business {
            get {
                return ResourceManager.GetString("Microsoft365Business", resourceCulture);
            }
        }
        
        public static string Microsoft365Enterprise {
            get {
                return ResourceManager.GetString("Microsoft365Enterprise", resourceCulture);
            }
        }
        
        public static string MicrosoftAgreement {
            get {
                return ResourceManager.GetString("MicrosoftAgreement", resourceCulture);
            }
        }
        
        public static string MicrosoftAzureAuthentication {
            get {
                return ResourceManager.GetString("MicrosoftAzureAuthentication", resourceCulture);
            }
        }
        
        public static string MicrosoftCloudAgreement {
            get {
                return ResourceManager.GetString("MicrosoftCloudAgreement", resourceCulture);
            }
        }
        
        public static string MicrosoftCSPLicenses {
            get {
                return ResourceManager.GetString("MicrosoftCSPLicenses", resourceCulture);
            }
        }
        
        public static string MicrosoftCustomerAgreement {
            get {
                return ResourceManager.GetString("MicrosoftCustomerAgreement", resourceCulture);
            }
        }
        
        public static string MicrosoftID {
            get {
                return ResourceManager.GetString("MicrosoftID", resourceCulture);
            }
        }
        
        public static string MicrosoftOfferName {
            get {
                return ResourceManager.GetString("MicrosoftOfferName", resourceCulture);
            }
        }
        
        public static string MicrosoftRate {
            get {
                return ResourceManager.GetString("MicrosoftRate", resourceCulture);
            }
        }
        
        public static string MigrateToDifferentProcessor {
            get {
                return ResourceManager.GetString("MigrateToDifferentProcessor", resourceCulture);
            }
        }
        
        public static string Migration {
            get {
                return ResourceManager.GetString("Migration", resourceCulture);
            }
        }
        
        public static string MigrationBatches {
            get {
                return ResourceManager.GetString("MigrationBatches", resourceCulture);
            }
        }
        
        public static string MigrationChanged {
            get {
                return ResourceManager.GetString("MigrationChanged", resourceCulture);
            }
        }
        
        public static string MigrationEndpoints {
            get {
                return ResourceManager.GetString("MigrationEndpoints", resourceCulture);
            }
        }
        
        public static string MimeAcc {
            get {
                return ResourceManager.GetString("MimeAcc", resourceCulture);
            }
        }
        
        public static string MinAmoutToAuthSEPA {
            get {
                return ResourceManager.GetString("MinAmoutToAuthSEPA", resourceCulture);
            }
        }
        
        public static string MinimumpasswordlengthChar {
            get {
                return ResourceManager.GetString("MinimumpasswordlengthChar", resourceCulture);
            }
        }
        
        public static string MinimumPasswordLengthIs12 {
            get {
                return ResourceManager.GetString("MinimumPasswordLengthIs12", resourceCulture);
            }
        }
        
        public static string MinimumUserLengthIs4 {
            get {
                return ResourceManager.GetString("MinimumUserLengthIs4", resourceCulture);
            }
        }
        
        public static string MinimumUserLengthIs6 {
            get {
                return ResourceManager.GetString("MinimumUserLengthIs6", resourceCulture);
            }
        }
        
        public static string MinPassAgeValidation {
            get {
                return ResourceManager.GetString("MinPassAgeValidation", resourceCulture);
            }
        }
        
        public static string MinPassValidation {
            get {
                return ResourceManager.GetString("MinPassValidation", resourceCulture);
            }
        }
        
        public static string MinPasswordAge {
            get {
                return ResourceManager.GetString("MinPasswordAge", resourceCulture);
            }
        }
        
        public static string Minutes {
            get {
                return ResourceManager.GetString("Minutes", resourceCulture);
            }
        }
        
        public static string MIR1112 {
            get {
                return ResourceManager.GetString("MIR1112", resourceCulture);
            }
        }
        
        public static string MIR1122 {
            get {
                return ResourceManager.GetString("MIR1122", resourceCulture);
            }
        }
        
        public static string MiscQuantityUpdate {
            get {
                return ResourceManager.GetString("MiscQuantityUpdate", resourceCulture);
            }
        }
        
        public static string MissingMSAgreementAcceptanceMsg {
            get {
                return ResourceManager.GetString("MissingMSAgreementAcceptanceMsg", resourceCulture);
            }
        }
        
        public static string Mobile {
            get {
                return ResourceManager.GetString("Mobile", resourceCulture);
            }
        }
        
        public static string MobileDeviceContactSync {
            get {
                return ResourceManager.GetString("MobileDeviceContactSync", resourceCulture);
            }
        }
        
        public static string MobileForTestSMS {
            get {
                return ResourceManager.GetString("MobileForTestSMS", resourceCulture);
            }
        }
        
        public static string MobileNumber {
            get {
                return ResourceManager.GetString("MobileNumber", resourceCulture);
            }
        }
        
        public static string MobileNumberRequired {
            get {
                return ResourceManager.GetString("MobileNumberRequired", resourceCulture);
            }
        }
        
        public static string ModeratedBy {
            get {
                return ResourceManager.GetString("ModeratedBy", resourceCulture);
            }
        }
        
        public static string ModeratedRequired {
            get {
                return ResourceManager.GetString("ModeratedRequired", resourceCulture);
            }
        }
        
        public static string ModerationEnabled {
            get {
                return ResourceManager.GetString("ModerationEnabled", resourceCulture);
            }
        }
        
        public static string ModeratorLimit {
            get {
                return ResourceManager.GetString("ModeratorLimit", resourceCulture);
            }
        }
        
        public static string Monitoring {
            get {
                return ResourceManager.GetString("Monitoring", resourceCulture);
            }
        }
        
        public static string MonthlyRecurring {
            get {
                return ResourceManager.GetString("MonthlyRecurring", resourceCulture);
            }
        }
        
        public static string MonthlyResellerReport {
            get {
                return ResourceManager.GetString("MonthlyResellerReport", resourceCulture);
            }
        }
        
        public static string More {
            get {
                return ResourceManager.GetString("More", resourceCulture);
            }
        }
        
        public static string MountDialOverrideSetting {
            get {
                return ResourceManager.GetString("MountDialOverrideSetting", resourceCulture);
            }
        }
        
        public static string Mounted {
            get {
                return ResourceManager.GetString("Mounted", resourceCulture);
            }
        }
        
        public static string MountedOn {
            get {
                return ResourceManager.GetString("MountedOn", resourceCulture);
            }
        }
        
        public static string Move {
            get {
                return ResourceManager.GetString("Move", resourceCulture);
            }
        }
        
        public static string MoveComment {
            get {
                return ResourceManager.GetString("MoveComment", resourceCulture);
            }
        }
        
        public static string MoveInstruction1 {
            get {
                return ResourceManager.GetString("MoveInstruction1", resourceCulture);
            }
        }
        
        public static string MoveInstruction2 {
            get {
                return ResourceManager.GetString("MoveInstruction2", resourceCulture);
            }
        }
        
        public static string MoveInstruction3 {
            get {
                return ResourceManager.GetString("MoveInstruction3", resourceCulture);
            }
        }
        
        public static string MoveInstruction4 {
            get {
                return ResourceManager.GetString("MoveInstruction4", resourceCulture);
            }
        }
        
        public static string MoveInstruction5 {
            get {
                return ResourceManager.GetString("MoveInstruction5", resourceCulture);
            }
        }
        
        public static string MoveInstruction6 {
            get {
                return ResourceManager.GetString("MoveInstruction6", resourceCulture);
            }
        }
        
        public static string MoveParsedEmail {
            get {
                return ResourceManager.GetString("MoveParsedEmail", resourceCulture);
            }
        }
        
        public static string MoveVMAllowed {
            get {
                return ResourceManager.GetString("MoveVMAllowed", resourceCulture);
            }
        }
        
        public static string MovingToAnother {
            get {
                return ResourceManager.GetString("MovingToAnother", resourceCulture);
            }
        }
        
        public static string MP0001 {
            get {
                return ResourceManager.GetString("MP0001", resourceCulture);
            }
        }
        
        public static string MP0002 {
            get {
                return ResourceManager.GetString("MP0002", resourceCulture);
            }
        }
        
        public static string MP00235 {
            get {
                return ResourceManager.GetString("MP00235", resourceCulture);
            }
        }
        
        public static string MP00236 {
            get {
                return ResourceManager.GetString("MP00236", resourceCulture);
            }
        }
        
        public static string MP0034 {
            get {
                return ResourceManager.GetString("MP0034", resourceCulture);
            }
        }
        
        public static string MP0035 {
            get {
                return ResourceManager.GetString("MP0035", resourceCulture);
            }
        }
        
        public static string MP00909 {
            get {
                return ResourceManager.GetString("MP00909", resourceCulture);
            }
        }
        
        public static string MP00989 {
            get {
                return ResourceManager.GetString("MP00989", resourceCulture);
            }
        }
        
        public static string MP090 {
            get {
                return ResourceManager.GetString("MP090", resourceCulture);
            }
        }
        
        public static string MP098901 {
            get {
                return ResourceManager.GetString("MP098901", resourceCulture);
            }
        }
        
        public static string MP09898 {
            get {
                return ResourceManager.GetString("MP09898", resourceCulture);
            }
        }
        
        public static string MP99526 {
            get {
                return ResourceManager.GetString("MP99526", resourceCulture);
            }
        }
        
        public static string MP99527 {
            get {
                return ResourceManager.GetString("MP99527", resourceCulture);
            }
        }
        
        public static string MP99528 {
            get {
                return ResourceManager.GetString("MP99528", resourceCulture);
            }
        }
        
        public static string MPo001 {
            get {
                return ResourceManager.GetString("MPo001", resourceCulture);
            }
        }
        
        public static string MPo002 {
            get {
                return ResourceManager.GetString("MPo002", resourceCulture);
            }
        }
        
        public static string MPo003 {
            get {
                return ResourceManager.GetString("MPo003", resourceCulture);
            }
        }
        
        public static string MPo004 {
            get {
                return ResourceManager.GetString("MPo004", resourceCulture);
            }
        }
        
        public static string MPo005 {
            get {
                return ResourceManager.GetString("MPo005", resourceCulture);
            }
        }
        
        public static string MPo006 {
            get {
                return ResourceManager.GetString("MPo006", resourceCulture);
            }
        }
        
        public static string MPo007 {
            get {
                return ResourceManager.GetString("MPo007", resourceCulture);
            }
        }
        
        public static string MPo008 {
            get {
                return ResourceManager.GetString("MPo008", resourceCulture);
            }
        }
        
        public static string MPo009 {
            get {
                return ResourceManager.GetString("MPo009", resourceCulture);
            }
        }
        
        public static string MPo010 {
            get {
                return ResourceManager.GetString("MPo010", resourceCulture);
            }
        }
        
        public static string MPo011 {
            get {
                return ResourceManager.GetString("MPo011", resourceCulture);
            }
        }
        
        public static string MPo012 {
            get {
                return ResourceManager.GetString("MPo012", resourceCulture);
            }
        }
        
        public static string MPo013 {
            get {
                return ResourceManager.GetString("MPo013", resourceCulture);
            }
        }
    }
}
