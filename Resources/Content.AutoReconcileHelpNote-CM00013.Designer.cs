namespace Resources {
	/// <summary>
	///   A strongly-typed resource class, for looking up localized strings, etc.
	/// </summary>
	public partial class Content {
		
		public static string AutoReconcileHelpNote {
			get {
				return ResourceManager.GetString("AutoReconcileHelpNote", resourceCulture);
			}
		}
		
		public static string AutoReconcileProxyConflicts {
			get {
				return ResourceManager.GetString("AutoReconcileProxyConflicts", resourceCulture);
			}
		}
		
		public static string AutoRedirectKeyCloak {
			get {
				return ResourceManager.GetString("AutoRedirectKeyCloak", resourceCulture);
			}
		}
		
		public static string AutoRemoveDomain {
			get {
				return ResourceManager.GetString("AutoRemoveDomain", resourceCulture);
			}
		}
		
		public static string AutoRemoveTickets {
			get {
				return ResourceManager.GetString("AutoRemoveTickets", resourceCulture);
			}
		}
		
		public static string AutoSubscribeNewMembers {
			get {
				return ResourceManager.GetString("AutoSubscribeNewMembers", resourceCulture);
			}
		}
		
		public static string AutoSuspeneded {
			get {
				return ResourceManager.GetString("AutoSuspeneded", resourceCulture);
			}
		}
		
		public static string AvailabilityGroupName {
			get {
				return ResourceManager.GetString("AvailabilityGroupName", resourceCulture);
			}
		}
		
		public static string AvailabilityGroups {
			get {
				return ResourceManager.GetString("AvailabilityGroups", resourceCulture);
			}
		}
		
		public static string AvailabilityOnly {
			get {
				return ResourceManager.GetString("AvailabilityOnly", resourceCulture);
			}
		}
		
		public static string AvailableLanguages {
			get {
				return ResourceManager.GetString("AvailableLanguages", resourceCulture);
			}
		}
		
		public static string AvailablePlanAddon {
			get {
				return ResourceManager.GetString("AvailablePlanAddon", resourceCulture);
			}
		}
		
		public static string AvailableQuota {
			get {
				return ResourceManager.GetString("AvailableQuota", resourceCulture);
			}
		}
		
		public static string AvailableRoles {
			get {
				return ResourceManager.GetString("AvailableRoles", resourceCulture);
			}
		}
		
		public static string AvailableTimeZones {
			get {
				return ResourceManager.GetString("AvailableTimeZones", resourceCulture);
			}
		}
		
		public static string AvailableToCustomers {
			get {
				return ResourceManager.GetString("AvailableToCustomers", resourceCulture);
			}
		}
		
		public static string AvailableToResellers {
			get {
				return ResourceManager.GetString("AvailableToResellers", resourceCulture);
			}
		}
		
		public static string AVALARAAVATAX {
			get {
				return ResourceManager.GetString("AVALARAAVATAX", resourceCulture);
			}
		}
		
		public static string Azure {
			get {
				return ResourceManager.GetString("Azure", resourceCulture);
			}
		}
		
		public static string AzureAppCertificateThumbprint {
			get {
				return ResourceManager.GetString("AzureAppCertificateThumbprint", resourceCulture);
			}
		}
		
		public static string AzureAppConfigTenantManageHelpLink {
			get {
				return ResourceManager.GetString("AzureAppConfigTenantManageHelpLink", resourceCulture);
			}
		}
		
		public static string AzureAppId {
			get {
				return ResourceManager.GetString("AzureAppId", resourceCulture);
			}
		}
		
		public static string AzureAppSecret {
			get {
				return ResourceManager.GetString("AzureAppSecret", resourceCulture);
			}
		}
		
		public static string AzureBill {
			get {
				return ResourceManager.GetString("AzureBill", resourceCulture);
			}
		}
		
		public static string AzureRates {
			get {
				return ResourceManager.GetString("AzureRates", resourceCulture);
			}
		}
		
		public static string azureUserDoesnotExist {
			get {
				return ResourceManager.GetString("azureUserDoesnotExist", resourceCulture);
			}
		}
		
		public static string azureWebAppId {
			get {
				return ResourceManager.GetString("azureWebAppId", resourceCulture);
			}
		}
		
		public static string BackToHome {
			get {
				return ResourceManager.GetString("BackToHome", resourceCulture);
			}
		}
		
		public static string BackupFileName {
			get {
				return ResourceManager.GetString("BackupFileName", resourceCulture);
			}
		}
		
		public static string BackupSettingsCompliance {
			get {
				return ResourceManager.GetString("BackupSettingsCompliance", resourceCulture);
			}
		}
		
		public static string backupTransferPending {
			get {
				return ResourceManager.GetString("backupTransferPending", resourceCulture);
			}
		}
		
		public static string BalanceDue {
			get {
				return ResourceManager.GetString("BalanceDue", resourceCulture);
			}
		}
		
		public static string BalanceForThisInvoice {
			get {
				return ResourceManager.GetString("BalanceForThisInvoice", resourceCulture);
			}
		}
		
		public static string BandWidthOverUsed {
			get {
				return ResourceManager.GetString("BandWidthOverUsed", resourceCulture);
			}
		}
		
		public static string BandwidthUsag {
			get {
				return ResourceManager.GetString("BandwidthUsag", resourceCulture);
			}
		}
		
		public static string BandwidthUsage {
			get {
				return ResourceManager.GetString("BandwidthUsage", resourceCulture);
			}
		}
		
		public static string BankAccountNumberIBAN {
			get {
				return ResourceManager.GetString("BankAccountNumberIBAN", resourceCulture);
			}
		}
		
		public static string BankIdentifierCodeBIC {
			get {
				return ResourceManager.GetString("BankIdentifierCodeBIC", resourceCulture);
			}
		}
		
		public static string BareMetalInventory {
			get {
				return ResourceManager.GetString("BareMetalInventory", resourceCulture);
			}
		}
		
		public static string BaseUrlForPSTDownloadLink {
			get {
				return ResourceManager.GetString("BaseUrlForPSTDownloadLink", resourceCulture);
			}
		}
		
		public static string BasicSIPTrunk {
			get {
				return ResourceManager.GetString("BasicSIPTrunk", resourceCulture);
			}
		}
		
		public static string BatchDetails {
			get {
				return ResourceManager.GetString("BatchDetails", resourceCulture);
			}
		}
		
		public static string BatchName {
			get {
				return ResourceManager.GetString("BatchName", resourceCulture);
			}
		}
		
		public static string BB001 {
			get {
				return ResourceManager.GetString("BB001", resourceCulture);
			}
		}
		
		public static string BB007 {
			get {
				return ResourceManager.GetString("BB007", resourceCulture);
			}
		}
		
		public static string BB008 {
			get {
				return ResourceManager.GetString("BB008", resourceCulture);
			}
		}
		
		public static string BB101 {
			get {
				return ResourceManager.GetString("BB101", resourceCulture);
			}
		}
		
		public static string BB102 {
			get {
				return ResourceManager.GetString("BB102", resourceCulture);
			}
		}
		
		public static string BB103 {
			get {
				return ResourceManager.GetString("BB103", resourceCulture);
			}
		}
		
		public static string BB104 {
			get {
				return ResourceManager.GetString("BB104", resourceCulture);
			}
		}
		
		public static string BecomeAPartner {
			get {
				return ResourceManager.GetString("BecomeAPartner", resourceCulture);
			}
		}
		
		public static string BetaVersion {
			get {
				return ResourceManager.GetString("BetaVersion", resourceCulture);
			}
		}
		
		public static string BGG {
			get {
				return ResourceManager.GetString("BGG", resourceCulture);
			}
		}
		
		public static string BillContactId {
			get {
				return ResourceManager.GetString("BillContactId", resourceCulture);
			}
		}
		
		public static string BillDetail {
			get {
				return ResourceManager.GetString("BillDetail", resourceCulture);
			}
		}
		
		public static string BillingDepartment {
			get {
				return ResourceManager.GetString("BillingDepartment", resourceCulture);
			}
		}
		
		public static string BillingHistory {
			get {
				return ResourceManager.GetString("BillingHistory", resourceCulture);
			}
		}
		
		public static string BillingOnlyAddon {
			get {
				return ResourceManager.GetString("BillingOnlyAddon", resourceCulture);
			}
		}
		
		public static string BillQuantity {
			get {
				return ResourceManager.GetString("BillQuantity", resourceCulture);
			}
		}
		
		public static string BillToInfo {
			get {
				return ResourceManager.GetString("BillToInfo", resourceCulture);
			}
		}
		
		public static string BindLicenseTo {
			get {
				return ResourceManager.GetString("BindLicenseTo", resourceCulture);
			}
		}
		
		public static string BlackList {
			get {
				return ResourceManager.GetString("BlackList", resourceCulture);
			}
		}
		
		public static string BlankPaymentTransactionId {
			get {
				return ResourceManager.GetString("BlankPaymentTransactionId", resourceCulture);
			}
		}
		
		public static string BlankSenderBlockingenabled {
			get {
				return ResourceManager.GetString("BlankSenderBlockingenabled", resourceCulture);
			}
		}
		
		public static string Block10 {
			get {
				return ResourceManager.GetString("Block10", resourceCulture);
			}
		}
		
		public static string Block100 {
			get {
				return ResourceManager.GetString("Block100", resourceCulture);
			}
		}
		
		public static string Block1000 {
			get {
				return ResourceManager.GetString("Block1000", resourceCulture);
			}
		}
		
		public static string BlockDomains {
			get {
				return ResourceManager.GetString("BlockDomains", resourceCulture);
			}
		}
		
		public static string BlockDomainsAndSubDomains {
			get {
				return ResourceManager.GetString("BlockDomainsAndSubDomains", resourceCulture);
			}
		}
		
		public static string BlockDuration {
			get {
				return ResourceManager.GetString("BlockDuration", resourceCulture);
			}
		}
		
		public static string BlockedPhrases {
			get {
				return ResourceManager.GetString("BlockedPhrases", resourceCulture);
			}
		}
		
		public static string BlockingReason {
			get {
				return ResourceManager.GetString("BlockingReason", resourceCulture);
			}
		}
		
		public static string BlockListEnabled {
			get {
				return ResourceManager.GetString("BlockListEnabled", resourceCulture);
			}
		}
		
		public static string BlockRecipients {
			get {
				return ResourceManager.GetString("BlockRecipients", resourceCulture);
			}
		}
		
		public static string BlockSenders {
			get {
				return ResourceManager.GetString("BlockSenders", resourceCulture);
			}
		}
		
		public static string Blogs {
			get {
				return ResourceManager.GetString("Blogs", resourceCulture);
			}
		}
		
		public static string BookingDelegateMembersError {
			get {
				return ResourceManager.GetString("BookingDelegateMembersError", resourceCulture);
			}
		}
		
		public static string BookTimeRequired {
			get {
				return ResourceManager.GetString("BookTimeRequired", resourceCulture);
			}
		}
		
		public static string Both {
			get {
				return ResourceManager.GetString("Both", resourceCulture);
			}
		}
		
		public static string BraintreeDisabled {
			get {
				return ResourceManager.GetString("BraintreeDisabled", resourceCulture);
			}
		}
		
		public static string BraintreeMerchantId {
			get {
				return ResourceManager.GetString("BraintreeMerchantId", resourceCulture);
			}
		}
		
		public static string BraintreePrivateKey {
			get {
				return ResourceManager.GetString("BraintreePrivateKey", resourceCulture);
			}
		}
		
		public static string BraintreePublicKey {
			get {
				return ResourceManager.GetString("BraintreePublicKey", resourceCulture);
			}
		}
		
		public static string BridgeName {
			get {
				return ResourceManager.GetString("BridgeName", resourceCulture);
			}
		}
		
		public static string BRO {
			get {
				return ResourceManager.GetString("BRO", resourceCulture);
			}
		}
		
		public static string btnExportDetailReportToExcel {
			get {
				return ResourceManager.GetString("btnExportDetailReportToExcel", resourceCulture);
			}
		}
		
		public static string btnExportDetailReportToPDF {
			get {
				return ResourceManager.GetString("btnExportDetailReportToPDF", resourceCulture);
			}
		}
		
		public static string btnSaveAndApply {
			get {
				return ResourceManager.GetString("btnSaveAndApply", resourceCulture);
			}
		}
		
		public static string BuiltInAdminGroups {
			get {
				return ResourceManager.GetString("BuiltInAdminGroups", resourceCulture);
			}
		}
		
		public static string BulkContactsLog {
			get {
				return ResourceManager.GetString("BulkContactsLog", resourceCulture);
			}
		}
		
		public static string BulkDeleteDNSZonesAllowed {
			get {
				return ResourceManager.GetString("BulkDeleteDNSZonesAllowed", resourceCulture);
			}
		}
		
		public static string BulkDeleteGroupJobText {
			get {
				return ResourceManager.GetString("BulkDeleteGroupJobText", resourceCulture);
			}
		}
		
		public static string BulkDeleteGroupJobTextParameters {
			get {
				return ResourceManager.GetString("BulkDeleteGroupJobTextParameters", resourceCulture);
			}
		}
		
		public static string BulkEdit {
			get {
				return ResourceManager.GetString("BulkEdit", resourceCulture);
			}
		}
		
		public static string Bulkemailenabled {
			get {
				return ResourceManager.GetString("Bulkemailenabled", resourceCulture);
			}
		}
		
		public static string BulkMailUsersLog {
			get {
				return ResourceManager.GetString("BulkMailUsersLog", resourceCulture);
			}
		}
		
		public static string BulkNote {
			get {
				return ResourceManager.GetString("BulkNote", resourceCulture);
			}
		}
		
		public static string BulkOperations {
			get {
				return ResourceManager.GetString("BulkOperations", resourceCulture);
			}
		}
		
		public static string BulkOrder {
			get {
				return ResourceManager.GetString("BulkOrder", resourceCulture);
			}
		}
		
		public static string BulkPasswordOptions {
			get {
				return ResourceManager.GetString("BulkPasswordOptions", resourceCulture);
			}
		}
		
		public static string BulkSubscribe {
			get {
				return ResourceManager.GetString("BulkSubscribe", resourceCulture);
			}
		}
		
		public static string BulkSubscriber {
			get {
				return ResourceManager.GetString("BulkSubscriber", resourceCulture);
			}
		}
		
		public static string BulkSubscribersInfoText {
			get {
				return ResourceManager.GetString("BulkSubscribersInfoText", resourceCulture);
			}
		}
		
		public static string BundleEndDate {
			get {
				return ResourceManager.GetString("BundleEndDate", resourceCulture);
			}
		}
		
		public static string BundleStartDate {
			get {
				return ResourceManager.GetString("BundleStartDate", resourceCulture);
			}
		}
		
		public static string BundleType {
			get {
				return ResourceManager.GetString("BundleType", resourceCulture);
			}
		}
		
		public static string BusinessDebitMandateNotPossible {
			get {
				return ResourceManager.GetString("BusinessDebitMandateNotPossible", resourceCulture);
			}
		}
		
		public static string BusinessType {
			get {
				return ResourceManager.GetString("BusinessType", resourceCulture);
			}
		}
		
		public static string Busy {
			get {
				return ResourceManager.GetString("Busy", resourceCulture);
			}
		}
		
		public static string BuyFor {
			get {
				return ResourceManager.GetString("BuyFor", resourceCulture);
			}
		}
		
		public static string BV {
			get {
				return ResourceManager.GetString("BV", resourceCulture);
			}
		}
		
		public static string BVI_O {
			get {
				return ResourceManager.GetString("BVI/O", resourceCulture);
			}
		}
		
		public static string BypassedRecipients {
			get {
				return ResourceManager.GetString("BypassedRecipients", resourceCulture);
			}
		}
		
		public static string BypassedSenderDomains {
			get {
				return ResourceManager.GetString("BypassedSenderDomains", resourceCulture);
			}
		}
		
		public static string BypassedSenders {
			get {
				return ResourceManager.GetString("BypassedSenders", resourceCulture);
			}
		}
		
		public static string BypassModerationFromSender {
			get {
				return ResourceManager.GetString("BypassModerationFromSender", resourceCulture);
			}
		}
		
		public static string CalendarPermissions {
			get {
				return ResourceManager.GetString("CalendarPermissions", resourceCulture);
			}
		}
		
		public static string CALError {
			get {
				return ResourceManager.GetString("CALError", resourceCulture);
			}
		}
		
		public static string Call {
			get {
				return ResourceManager.GetString("Call", resourceCulture);
			}
		}
		
		public static string CallBillFrequency {
			get {
				return ResourceManager.GetString("CallBillFrequency", resourceCulture);
			}
		}
		
		public static string Calldirection {
			get {
				return ResourceManager.GetString("Calldirection", resourceCulture);
			}
		}
		
		public static string Callfrom {
			get {
				return ResourceManager.GetString("Callfrom", resourceCulture);
			}
		}
		
		public static string CallHistory {
			get {
				return ResourceManager.GetString("CallHistory", resourceCulture);
			}
		}
		
		public static string CallingTeams {
			get {
				return ResourceManager.GetString("CallingTeams", resourceCulture);
			}
		}
		
		public static string Calloutcome {
			get {
				return ResourceManager.GetString("Calloutcome", resourceCulture);
			}
		}
		
		public static string Callto {
			get {
				return ResourceManager.GetString("Callto", resourceCulture);
			}
		}
		
		public static string CampaignExists {
			get {
				return ResourceManager.GetString("CampaignExists", resourceCulture);
			}
		}
		
		public static string Campaigns {
			get {
				return ResourceManager.GetString("Campaigns", resourceCulture);
			}
		}
		
		public static string CampaignTitle {
			get {
				return ResourceManager.GetString("CampaignTitle", resourceCulture);
			}
		}
		
		public static string Cancel {
			get {
				return ResourceManager.GetString("Cancel", resourceCulture);
			}
		}
		
		public static string cancelADOrg {
			get {
				return ResourceManager.GetString("cancelADOrg", resourceCulture);
			}
		}
		
		public static string CancelAtSectigoFirst {
			get {
				return ResourceManager.GetString("CancelAtSectigoFirst", resourceCulture);
			}
		}
		
		public static string CancelCertificate {
			get {
				return ResourceManager.GetString("CancelCertificate", resourceCulture);
			}
		}
		
		public static string CancelDomain {
			get {
				return ResourceManager.GetString("CancelDomain", resourceCulture);
			}
		}
		
		public static string CancelInvoicePaymentAllowed {
			get {
				return ResourceManager.GetString("CancelInvoicePaymentAllowed", resourceCulture);
			}
		}
		
		public static string CancelJob {
			get {
				return ResourceManager.GetString("CancelJob", resourceCulture);
			}
		}
		
		public static string Cancelled {
			get {
				return ResourceManager.GetString("Cancelled", resourceCulture);
			}
		}
		
		public static string CancelledSubs {
			get {
				return ResourceManager.GetString("CancelledSubs", resourceCulture);
			}
		}
		
		public static string CancelPorting {
			get {
				return ResourceManager.GetString("CancelPorting", resourceCulture);
			}
		}
		
		public static string CancelPortingConfirmation {
			get {
				return ResourceManager.GetString("CancelPortingConfirmation", resourceCulture);
			}
		}
		
		public static string CancelSeed {
			get {
				return ResourceManager.GetString("CancelSeed", resourceCulture);
			}
		}
		
		public static string CancelSubscriptions {
			get {
				return ResourceManager.GetString("CancelSubscriptions", resourceCulture);
			}
		}
		
		public static string CancelWarning {
			get {
				return ResourceManager.GetString("CancelWarning", resourceCulture);
			}
		}
		
		public static string CannotChangeDefer {
			get {
				return ResourceManager.GetString("CannotChangeDefer", resourceCulture);
			}
		}
		
		public static string CannotChangeUsage {
			get {
				return ResourceManager.GetString("CannotChangeUsage", resourceCulture);
			}
		}
		
		public static string CannotCreateMU {
			get {
				return ResourceManager.GetString("CannotCreateMU", resourceCulture);
			}
		}
		
		public static string CannotCreateUser {
			get {
				return ResourceManager.GetString("CannotCreateUser", resourceCulture);
			}
		}
		
		public static string CannotDeleteMU {
			get {
				return ResourceManager.GetString("CannotDeleteMU", resourceCulture);
			}
		}
		
		public static string CannotDisableMU {
			get {
				return ResourceManager.GetString("CannotDisableMU", resourceCulture);
			}
		}
		
		public static string CannotEnableMU {
			get {
				return ResourceManager.GetString("CannotEnableMU", resourceCulture);
			}
		}
		
		public static string CannotQueryMU {
			get {
				return ResourceManager.GetString("CannotQueryMU", resourceCulture);
			}
		}
		
		public static string CannotResetGA {
			get {
				return ResourceManager.GetString("CannotResetGA", resourceCulture);
			}
		}
		
		public static string CannotSame {
			get {
				return ResourceManager.GetString("CannotSame", resourceCulture);
			}
		}
		
		public static string CanPauseAndContinue {
			get {
				return ResourceManager.GetString("CanPauseAndContinue", resourceCulture);
			}
		}
		
		public static string CanShutDown {
			get {
				return ResourceManager.GetString("CanShutDown", resourceCulture);
			}
		}
		
		public static string CanStop {
			get {
				return ResourceManager.GetString("CanStop", resourceCulture);
			}
		}
		
		public static string CantPost {
			get {
				return ResourceManager.GetString("CantPost", resourceCulture);
			}
		}
		
		public static string cantSellOrg {
			get {
				return ResourceManager.GetString("cantSellOrg", resourceCulture);
			}
		}
		
		public static string CantUnlock {
			get {
				return ResourceManager.GetString("CantUnlock", resourceCulture);
			}
		}
		
		public static string Careers {
			get {
				return ResourceManager.GetString("Careers", resourceCulture);
			}
		}
		
		public static string CatalogOnly {
			get {
				return ResourceManager.GetString("CatalogOnly", resourceCulture);
			}
		}
		
		public static string CategoryNameTitle {
			get {
				return ResourceManager.GetString("CategoryNameTitle", resourceCulture);
			}
		}
		
		public static string CategoryNotFound {
			get {
				return ResourceManager.GetString("CategoryNotFound", resourceCulture);
			}
		}
		
		public static string CATNotAllowedMsg {
			get {
				return ResourceManager.GetString("CATNotAllowedMsg", resourceCulture);
			}
		}
		
		public static string CBBreda4811 {
			get {
				return ResourceManager.GetString("CBBreda4811", resourceCulture);
			}
		}
		
		public static string CBE001 {
			get {
				return ResourceManager.GetString("CBE001", resourceCulture);
			}
		}
		
		public static string CBE002 {
			get {
				return ResourceManager.GetString("CBE002", resourceCulture);
			}
		}
		
		public static string CBE003 {
			get {
				return ResourceManager.GetString("CBE003", resourceCulture);
			}
		}
		
		public static string CBE004 {
			get {
				return ResourceManager.GetString("CBE004", resourceCulture);
			}
		}
		
		public static string CBE005 {
			get {
				return ResourceManager.GetString("CBE005", resourceCulture);
			}
		}
		
		public static string Ceased {
			get {
				return ResourceManager.GetString("Ceased", resourceCulture);
			}
		}
		
		public static string Ceresstraat35 {
			get {
				return ResourceManager.GetString("Ceresstraat35", resourceCulture);
			}
		}
		
		public static string CertificateInformation {
			get {
				return ResourceManager.GetString("CertificateInformation", resourceCulture);
			}
		}
		
		public static string CertificateName {
			get {
				return ResourceManager.GetString("CertificateName", resourceCulture);
			}
		}
		
		public static string CertificateRejected {
			get {
				return ResourceManager.GetString("CertificateRejected", resourceCulture);
			}
		}
		
		public static string Certificates {
			get {
				return ResourceManager.GetString("Certificates", resourceCulture);
			}
		}
		
		public static string CertificateType {
			get {
				return ResourceManager.GetString("CertificateType", resourceCulture);
			}
		}
		
		public static string CessationofOperation {
			get {
				return ResourceManager.GetString("CessationofOperation", resourceCulture);
			}
		}
		
		public static string ChamberOfCommerceNumber {
			get {
				return ResourceManager.GetString("ChamberOfCommerceNumber", resourceCulture);
			}
		}
		
		public static string ChangeAddonQuantity {
			get {
				return ResourceManager.GetString("ChangeAddonQuantity", resourceCulture);
			}
		}
		
		public static string ChangeDCVMethod {
			get {
				return ResourceManager.GetString("ChangeDCVMethod", resourceCulture);
			}
		}
		
		public static string ChangeDomainContacts {
			get {
				return ResourceManager.GetString("ChangeDomainContacts", resourceCulture);
			}
		}
		
		public static string ChangeDomainNameServers {
			get {
				return ResourceManager.GetString("ChangeDomainNameServers", resourceCulture);
			}
		}
		
		public static string ChangeExpiry {
			get {
				return ResourceManager.GetString("ChangeExpiry", resourceCulture);
			}
		}
		
		public static string ChangePackage {
			get {
				return ResourceManager.GetString("ChangePackage", resourceCulture);
			}
		}
		
		public static string ChangePackageNeeded {
			get {
				return ResourceManager.GetString("ChangePackageNeeded", resourceCulture);
			}
		}
		
		public static string ChangePasswordAllowed {
			get {
				return ResourceManager.GetString("ChangePasswordAllowed", resourceCulture);
			}
		}
		
		public static string ChangePleskPassword {
			get {
				return ResourceManager.GetString("ChangePleskPassword", resourceCulture);
			}
		}
		
		public static string Characters4000 {
			get {
				return ResourceManager.GetString("Characters4000", resourceCulture);
			}
		}
		
		public static string CharactersStarting {
			get {
				return ResourceManager.GetString("CharactersStarting", resourceCulture);
			}
		}
		
		public static string ChargeEndDate {
			get {
				return ResourceManager.GetString("ChargeEndDate", resourceCulture);
			}
		}
		
		public static string ChargeOnCancellation {
			get {
				return ResourceManager.GetString("ChargeOnCancellation", resourceCulture);
			}
		}
		
		public static string ChargeStartDate {
			get {
				return ResourceManager.GetString("ChargeStartDate", resourceCulture);
			}
		}
		
		public static string ChatCategoryError {
			get {
				return ResourceManager.GetString("ChatCategoryError", resourceCulture);
			}
		}
		
		public static string CheckConnectivity {
			get {
				return ResourceManager.GetString("CheckConnectivity", resourceCulture);
			}
		}
		
		public static string CheckConnectivityNotAvailable {
			get {
				return ResourceManager.GetString("CheckConnectivityNotAvailable", resourceCulture);
			}
		}
		
		public static string CheckConnectivityNotAvailableForDisabledSpamFilter {
			get {
				return ResourceManager.GetString("CheckConnectivityNotAvailableForDisabledSpamFilter", resourceCulture);
			}
		}
		
		public static string CheckSubscriptionResources {
			get {
				return ResourceManager.GetString("CheckSubscriptionResources", resourceCulture);
			}
		}
		
		public static string Child {
			get {
				return ResourceManager.GetString("Child", resourceCulture);
			}
		}
		
		public static string ChooseMode {
			get {
				return ResourceManager.GetString("ChooseMode", resourceCulture);
			}
		}
		
		public static string ChooseModeForThisRule {
			get {
				return ResourceManager.GetString("ChooseModeForThisRule", resourceCulture);
			}
		}
		
		public static string ChoseWhoCanSendMessagesToThisGroup {
			get {
				return ResourceManager.GetString("ChoseWhoCanSendMessagesToThisGroup", resourceCulture);
			}
		}
		
		public static string CircularLoggingEnabled {
			get {
				return ResourceManager.GetString("CircularLoggingEnabled", resourceCulture);
			}
		}
		
		public static string ClaimBack {
			get {
				return ResourceManager.GetString("ClaimBack", resourceCulture);
			}
		}
		
		public static string ClaimsAuthentication {
			get {
				return ResourceManager.GetString("ClaimsAuthentication", resourceCulture);
			}
		}
		
		public static string ClaimType {
			get {
				return ResourceManager.GetString("ClaimType", resourceCulture);
			}
		}
		
		public static string ClearCompletedJobs {
			get {
				return ResourceManager.GetString("ClearCompletedJobs", resourceCulture);
			}
		}
		
		public static string clearJobs {
			get {
				return ResourceManager.GetString("clearJobs", resourceCulture);
			}
		}
		
		public static string ClearMessages {
			get {
				return ResourceManager.GetString("ClearMessages", resourceCulture);
			}
		}
		
		public static string ClearOptionalFields {
			get {
				return ResourceManager.GetString("ClearOptionalFields", resourceCulture);
			}
		}
		
		public static string ClearSessionDataAfterDays {
			get {
				return ResourceManager.GetString("ClearSessionDataAfterDays", resourceCulture);
			}
		}
		
		public static string ClearWhiteNBlackList {
			get {
				return ResourceManager.GetString("ClearWhiteNBlackList", resourceCulture);
			}
		}
		
		public static string Clicks {
			get {
				return ResourceManager.GetString("Clicks", resourceCulture);
			}
		}
		
		public static string ClicktoCollapse {
			get {
				return ResourceManager.GetString("ClicktoCollapse", resourceCulture);
			}
		}
		
		public static string ClickToDownload {
			get {
				return ResourceManager.GetString("ClickToDownload", resourceCulture);
			}
		}
		
		public static string ClicktoExpand {
			get {
				return ResourceManager.GetString("ClicktoExpand", resourceCulture);
			}
		}
		
		public static string ClickToSelectAll {
			get {
				return ResourceManager.GetString("ClickToSelectAll", resourceCulture);
			}
		}
		
		public static string ClientDevices {
			get {
				return ResourceManager.GetString("ClientDevices", resourceCulture);
			}
		}
		
		public static string ClientId {
			get {
				return ResourceManager.GetString("ClientId", resourceCulture);
			}
		}
		
		public static string ClientIdRequired {
			get {
				return ResourceManager.GetString("ClientIdRequired", resourceCulture);
			}
		}
		
		public static string ClientSecret {
			get {
				return ResourceManager.GetString("ClientSecret", resourceCulture);
			}
		}
		
		public static string ClientSecretRequired {
			get {
				return ResourceManager.GetString("ClientSecretRequired", resourceCulture);
			}
		}
		
		public static string ClientType {
			get {
				return ResourceManager.GetString("ClientType", resourceCulture);
			}
		}
		
		public static string ClientVersion {
			get {
				return ResourceManager.GetString("ClientVersion", resourceCulture);
			}
		}
		
		public static string Cloaked {
			get {
				return ResourceManager.GetString("Cloaked", resourceCulture);
			}
		}
		
		public static string CloneEmail {
			get {
				return ResourceManager.GetString("CloneEmail", resourceCulture);
			}
		}
		
		public static string CloneFrom {
			get {
				return ResourceManager.GetString("CloneFrom", resourceCulture);
			}
		}
		
		public static string CloneProviderCustomerPlans {
			get {
				return ResourceManager.GetString("CloneProviderCustomerPlans", resourceCulture);
			}
		}
		
		public static string CloudBlue {
			get {
				return ResourceManager.GetString("CloudBlue", resourceCulture);
			}
		}
		
		public static string CloudInfrastructure {
			get {
				return ResourceManager.GetString("CloudInfrastructure", resourceCulture);
			}
		}
		
		public static string CloudNetworking {
			get {
				return ResourceManager.GetString("CloudNetworking", resourceCulture);
			}
		}
		
		public static string CloudPBX {
			get {
				return ResourceManager.GetString("CloudPBX", resourceCulture);
			}
		}
		
		public static string CloudPBXUser {
			get {
				return ResourceManager.GetString("CloudPBXUser", resourceCulture);
			}
		}
		
		public static string CloudSIPTrunk {
			get {
				return ResourceManager.GetString("CloudSIPTrunk", resourceCulture);
			}
		}
		
		public static string CloudVMLicenses {
			get {
				return ResourceManager.GetString("CloudVMLicenses", resourceCulture);
			}
		}
		
		public static string CLSchiphol {
			get {
				return ResourceManager.GetString("CLSchiphol", resourceCulture);
			}
		}
		
		public static string Clustered {
			get {
				return ResourceManager.GetString("Clustered", resourceCulture);
			}
		}
		
		public static string CM00001 {
			get {
				return ResourceManager.GetString("CM00001", resourceCulture);
			}
		}
		
		public static string CM00002 {
			get {
				return ResourceManager.GetString("CM00002", resourceCulture);
			}
		}
		
		public static string CM00003 {
			get {
				return ResourceManager.GetString("CM00003", resourceCulture);
			}
		}
		
		public static string CM00005 {
			get {
				return ResourceManager.GetString("CM00005", resourceCulture);
			}
		}
		
		public static string CM00007 {
			get {
				return ResourceManager.GetString("CM00007", resourceCulture);
			}
		}
		
		public static string CM00009 {
			get {
				return ResourceManager.GetString("CM00009", resourceCulture);
			}
		}
		
		public static string CM00010 {
			get {
				return ResourceManager.GetString("CM00010", resourceCulture);
			}
		}
		
		public static string CM00011 {
			get {
				return ResourceManager.GetString("CM00011", resourceCulture);
			}
		}
		
		public static string CM00012 {
			get {
				return ResourceManager.GetString("CM00012", resourceCulture);
			}
		}
		
		public static string CM00013 {
			get {
				return ResourceManager.GetString("CM00013", resourceCulture);
			}
		}
	}
}
