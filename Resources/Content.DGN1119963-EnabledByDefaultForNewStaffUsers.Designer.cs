namespace Resources {
    using System.CodeDom.Compiler;
    using System.Resources;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    public partial class Content {
        
        public static string DGN1119963 {
            get {
                return ResourceManager.GetString("DGN1119963", resourceCulture);
            }
        }
        
        public static string DGN1119964 {
            get {
                return ResourceManager.GetString("DGN1119964", resourceCulture);
            }
        }
        
        public static string DGN1119965 {
            get {
                return ResourceManager.GetString("DGN1119965", resourceCulture);
            }
        }
        
        public static string DGN1119966 {
            get {
                return ResourceManager.GetString("DGN1119966", resourceCulture);
            }
        }
        
        public static string DGN1119967 {
            get {
                return ResourceManager.GetString("DGN1119967", resourceCulture);
            }
        }
        
        public static string DGN1119968 {
            get {
                return ResourceManager.GetString("DGN1119968", resourceCulture);
            }
        }
        
        public static string DGN1119969 {
            get {
                return ResourceManager.GetString("DGN1119969", resourceCulture);
            }
        }
        
        public static string DGN1119971 {
            get {
                return ResourceManager.GetString("DGN1119971", resourceCulture);
            }
        }
        
        public static string DGN1119972 {
            get {
                return ResourceManager.GetString("DGN1119972", resourceCulture);
            }
        }
        
        public static string DGN1119973 {
            get {
                return ResourceManager.GetString("DGN1119973", resourceCulture);
            }
        }
        
        public static string DGN1119974 {
            get {
                return ResourceManager.GetString("DGN1119974", resourceCulture);
            }
        }
        
        public static string DGN1119975 {
            get {
                return ResourceManager.GetString("DGN1119975", resourceCulture);
            }
        }
        
        public static string DGN1119976 {
            get {
                return ResourceManager.GetString("DGN1119976", resourceCulture);
            }
        }
        
        public static string DGN1119977 {
            get {
                return ResourceManager.GetString("DGN1119977", resourceCulture);
            }
        }
        
        public static string DGN1119978 {
            get {
                return ResourceManager.GetString("DGN1119978", resourceCulture);
            }
        }
        
        public static string DGN1119979 {
            get {
                return ResourceManager.GetString("DGN1119979", resourceCulture);
            }
        }
        
        public static string DGN1119980 {
            get {
                return ResourceManager.GetString("DGN1119980", resourceCulture);
            }
        }
        
        public static string DGN1119981 {
            get {
                return ResourceManager.GetString("DGN1119981", resourceCulture);
            }
        }
        
        public static string DGN1119982 {
            get {
                return ResourceManager.GetString("DGN1119982", resourceCulture);
            }
        }
        
        public static string DGN1119983 {
            get {
                return ResourceManager.GetString("DGN1119983", resourceCulture);
            }
        }
        
        public static string DGN1119984 {
            get {
                return ResourceManager.GetString("DGN1119984", resourceCulture);
            }
        }
        
        public static string DGN1119985 {
            get {
                return ResourceManager.GetString("DGN1119985", resourceCulture);
            }
        }
        
        public static string DGN1119986 {
            get {
                return ResourceManager.GetString("DGN1119986", resourceCulture);
            }
        }
        
        public static string DGN1119987 {
            get {
                return ResourceManager.GetString("DGN1119987", resourceCulture);
            }
        }
        
        public static string DGN1119988 {
            get {
                return ResourceManager.GetString("DGN1119988", resourceCulture);
            }
        }
        
        public static string DGN1119989 {
            get {
                return ResourceManager.GetString("DGN1119989", resourceCulture);
            }
        }
        
        public static string DGN1119990 {
            get {
                return ResourceManager.GetString("DGN1119990", resourceCulture);
            }
        }
        
        public static string DGN1119991 {
            get {
                return ResourceManager.GetString("DGN1119991", resourceCulture);
            }
        }
        
        public static string DGN1119992 {
            get {
                return ResourceManager.GetString("DGN1119992", resourceCulture);
            }
        }
        
        public static string DGN1119993 {
            get {
                return ResourceManager.GetString("DGN1119993", resourceCulture);
            }
        }
        
        public static string DGN1119994 {
            get {
                return ResourceManager.GetString("DGN1119994", resourceCulture);
            }
        }
        
        public static string DGN1119995 {
            get {
                return ResourceManager.GetString("DGN1119995", resourceCulture);
            }
        }
        
        public static string DGN1119996 {
            get {
                return ResourceManager.GetString("DGN1119996", resourceCulture);
            }
        }
        
        public static string DGN1119997 {
            get {
                return ResourceManager.GetString("DGN1119997", resourceCulture);
            }
        }
        
        public static string DGN1119998 {
            get {
                return ResourceManager.GetString("DGN1119998", resourceCulture);
            }
        }
        
        public static string DGN1119999 {
            get {
                return ResourceManager.GetString("DGN1119999", resourceCulture);
            }
        }
        
        public static string DGN112000 {
            get {
                return ResourceManager.GetString("DGN112000", resourceCulture);
            }
        }
        
        public static string DGN1129982 {
            get {
                return ResourceManager.GetString("DGN1129982", resourceCulture);
            }
        }
        
        public static string DialInPIN {
            get {
                return ResourceManager.GetString("DialInPIN", resourceCulture);
            }
        }
        
        public static string DifferentCustomerForZone {
            get {
                return ResourceManager.GetString("DifferentCustomerForZone", resourceCulture);
            }
        }
        
        public static string DigiCertCentral {
            get {
                return ResourceManager.GetString("DigiCertCentral", resourceCulture);
            }
        }
        
        public static string DigiCertCertificates {
            get {
                return ResourceManager.GetString("DigiCertCertificates", resourceCulture);
            }
        }
        
        public static string DigiCertNote {
            get {
                return ResourceManager.GetString("DigiCertNote", resourceCulture);
            }
        }
        
        public static string DigiCertOrderDetails {
            get {
                return ResourceManager.GetString("DigiCertOrderDetails", resourceCulture);
            }
        }
        
        public static string DigiCertSSL {
            get {
                return ResourceManager.GetString("DigiCertSSL", resourceCulture);
            }
        }
        
        public static string DigiCertSSLManageAllowed {
            get {
                return ResourceManager.GetString("DigiCertSSLManageAllowed", resourceCulture);
            }
        }
        
        public static string DirectFileAccess {
            get {
                return ResourceManager.GetString("DirectFileAccess", resourceCulture);
            }
        }
        
        public static string DirectPartner {
            get {
                return ResourceManager.GetString("DirectPartner", resourceCulture);
            }
        }
        
        public static string DirectRoutinDomainSuffix {
            get {
                return ResourceManager.GetString("DirectRoutinDomainSuffix", resourceCulture);
            }
        }
        
        public static string DirectRouting {
            get {
                return ResourceManager.GetString("DirectRouting", resourceCulture);
            }
        }
        
        public static string DisableAllTemplatesOfGroup {
            get {
                return ResourceManager.GetString("DisableAllTemplatesOfGroup", resourceCulture);
            }
        }
        
        public static string DisableAudit {
            get {
                return ResourceManager.GetString("DisableAudit", resourceCulture);
            }
        }
        
        public static string Disabled {
            get {
                return ResourceManager.GetString("Disabled", resourceCulture);
            }
        }
        
        public static string DisableDomainTransferLock {
            get {
                return ResourceManager.GetString("DisableDomainTransferLock", resourceCulture);
            }
        }
        
        public static string DisableEmail {
            get {
                return ResourceManager.GetString("DisableEmail", resourceCulture);
            }
        }
        
        public static string DisableEnableAllTemplatesGroup {
            get {
                return ResourceManager.GetString("DisableEnableAllTemplatesGroup", resourceCulture);
            }
        }
        
        public static string DisableEnableMailboxwithADUser {
            get {
                return ResourceManager.GetString("DisableEnableMailboxwithADUser", resourceCulture);
            }
        }
        
        public static string disableInheritPerms {
            get {
                return ResourceManager.GetString("disableInheritPerms", resourceCulture);
            }
        }
        
        public static string DisableInPlaceHold {
            get {
                return ResourceManager.GetString("DisableInPlaceHold", resourceCulture);
            }
        }
        
        public static string disableInPlaceHoldMBox {
            get {
                return ResourceManager.GetString("disableInPlaceHoldMBox", resourceCulture);
            }
        }
        
        public static string DisableOverlappedRecycle {
            get {
                return ResourceManager.GetString("DisableOverlappedRecycle", resourceCulture);
            }
        }
        
        public static string DisablePaymentsViaPanel {
            get {
                return ResourceManager.GetString("DisablePaymentsViaPanel", resourceCulture);
            }
        }
        
        public static string DisablePaymentViaPanelComment {
            get {
                return ResourceManager.GetString("DisablePaymentViaPanelComment", resourceCulture);
            }
        }
        
        public static string DisableReplayLag {
            get {
                return ResourceManager.GetString("DisableReplayLag", resourceCulture);
            }
        }
        
        public static string DisableSkipExOrg {
            get {
                return ResourceManager.GetString("DisableSkipExOrg", resourceCulture);
            }
        }
        
        public static string Disabling {
            get {
                return ResourceManager.GetString("Disabling", resourceCulture);
            }
        }
        
        public static string DisAllowPostingToInternalUser {
            get {
                return ResourceManager.GetString("DisAllowPostingToInternalUser", resourceCulture);
            }
        }
        
        public static string DisclaimerAlreadyExists {
            get {
                return ResourceManager.GetString("DisclaimerAlreadyExists", resourceCulture);
            }
        }
        
        public static string DisclaimerName {
            get {
                return ResourceManager.GetString("DisclaimerName", resourceCulture);
            }
        }
        
        public static string DisclaimerTextLength5000 {
            get {
                return ResourceManager.GetString("DisclaimerTextLength5000", resourceCulture);
            }
        }
        
        public static string DisclaimerTo {
            get {
                return ResourceManager.GetString("DisclaimerTo", resourceCulture);
            }
        }
        
        public static string DiscountAmount {
            get {
                return ResourceManager.GetString("DiscountAmount", resourceCulture);
            }
        }
        
        public static string DiscountReason {
            get {
                return ResourceManager.GetString("DiscountReason", resourceCulture);
            }
        }
        
        public static string DiscountType {
            get {
                return ResourceManager.GetString("DiscountType", resourceCulture);
            }
        }
        
        public static string DiscountValue {
            get {
                return ResourceManager.GetString("DiscountValue", resourceCulture);
            }
        }
        
        public static string DiscoverSuitableGarvaVan {
            get {
                return ResourceManager.GetString("DiscoverSuitableGarvaVan", resourceCulture);
            }
        }
        
        public static string DiskSpaceAllocated {
            get {
                return ResourceManager.GetString("DiskSpaceAllocated", resourceCulture);
            }
        }
        
        public static string DiskSpaceConsumed {
            get {
                return ResourceManager.GetString("DiskSpaceConsumed", resourceCulture);
            }
        }
        
        public static string DiskUsage {
            get {
                return ResourceManager.GetString("DiskUsage", resourceCulture);
            }
        }
        
        public static string DiskUsageInGB {
            get {
                return ResourceManager.GetString("DiskUsageInGB", resourceCulture);
            }
        }
        
        public static string DisplayName {
            get {
                return ResourceManager.GetString("DisplayName", resourceCulture);
            }
        }
        
        public static string DisplayVersion {
            get {
                return ResourceManager.GetString("DisplayVersion", resourceCulture);
            }
        }
        
        public static string DistinguishedName {
            get {
                return ResourceManager.GetString("DistinguishedName", resourceCulture);
            }
        }
        
        public static string Distribution_List_Add_Send_On_Behalf {
            get {
                return ResourceManager.GetString("Distribution_List_Add_Send_On_Behalf", resourceCulture);
            }
        }
        
        public static string Distribution_List_Remove_Distribution_List {
            get {
                return ResourceManager.GetString("Distribution_List_Remove_Distribution_List", resourceCulture);
            }
        }
        
        public static string Distribution_List_Remove_Mail_Contact {
            get {
                return ResourceManager.GetString("Distribution_List_Remove_Mail_Contact", resourceCulture);
            }
        }
        
        public static string Distribution_List_Remove_Send_On_Behalf {
            get {
                return ResourceManager.GetString("Distribution_List_Remove_Send_On_Behalf", resourceCulture);
            }
        }
        
        public static string Distribution_List_Update {
            get {
                return ResourceManager.GetString("Distribution_List_Update", resourceCulture);
            }
        }
        
        public static string DistributionGroups {
            get {
                return ResourceManager.GetString("DistributionGroups", resourceCulture);
            }
        }
        
        public static string DistributionListManager {
            get {
                return ResourceManager.GetString("DistributionListManager", resourceCulture);
            }
        }
        
        public static string DistributionProvider {
            get {
                return ResourceManager.GetString("DistributionProvider", resourceCulture);
            }
        }
        
        public static string Distributor {
            get {
                return ResourceManager.GetString("Distributor", resourceCulture);
            }
        }
        
        public static string DistributorDetail {
            get {
                return ResourceManager.GetString("DistributorDetail", resourceCulture);
            }
        }
        
        public static string Distributors {
            get {
                return ResourceManager.GetString("Distributors", resourceCulture);
            }
        }
        
        public static string DivisionExists {
            get {
                return ResourceManager.GetString("DivisionExists", resourceCulture);
            }
        }
        
        public static string DKRegistry {
            get {
                return ResourceManager.GetString("DKRegistry", resourceCulture);
            }
        }
        
        public static string DLNotFoundForGroupOP {
            get {
                return ResourceManager.GetString("DLNotFoundForGroupOP", resourceCulture);
            }
        }
        
        public static string DNSHostName {
            get {
                return ResourceManager.GetString("DNSHostName", resourceCulture);
            }
        }
        
        public static string DNSOnlyHostingAccounts {
            get {
                return ResourceManager.GetString("DNSOnlyHostingAccounts", resourceCulture);
            }
        }
        
        public static string DNSOnlySubscription {
            get {
                return ResourceManager.GetString("DNSOnlySubscription", resourceCulture);
            }
        }
        
        public static string DoesntHaveVATRegistration {
            get {
                return ResourceManager.GetString("DoesntHaveVATRegistration", resourceCulture);
            }
        }
        
        public static string DomainAddAllowed {
            get {
                return ResourceManager.GetString("DomainAddAllowed", resourceCulture);
            }
        }
        
        public static string DomainControllers {
            get {
                return ResourceManager.GetString("DomainControllers", resourceCulture);
            }
        }
        
        public static string DomainDNSManageAllowed {
            get {
                return ResourceManager.GetString("DomainDNSManageAllowed", resourceCulture);
            }
        }
        
        public static string DomainEditAllowed {
            get {
                return ResourceManager.GetString("DomainEditAllowed", resourceCulture);
            }
        }
        
        public static string DomainLocal {
            get {
                return ResourceManager.GetString("DomainLocal", resourceCulture);
            }
        }
        
        public static string DomainNameFilter {
            get {
                return ResourceManager.GetString("DomainNameFilter", resourceCulture);
            }
        }
        
        public static string DomainNameManageAllowed {
            get {
                return ResourceManager.GetString("DomainNameManageAllowed", resourceCulture);
            }
        }
        
        public static string DomainNameNote {
            get {
                return ResourceManager.GetString("DomainNameNote", resourceCulture);
            }
        }
        
        public static string DomainNames {
            get {
                return ResourceManager.GetString("DomainNames", resourceCulture);
            }
        }
        
        public static string DomainNameServerManageAllowed {
            get {
                return ResourceManager.GetString("DomainNameServerManageAllowed", resourceCulture);
            }
        }
        
        public static string DomainNote {
            get {
                return ResourceManager.GetString("DomainNote", resourceCulture);
            }
        }
        
        public static string DomainNotFoundForGroupOP {
            get {
                return ResourceManager.GetString("DomainNotFoundForGroupOP", resourceCulture);
            }
        }
        
        public static string DomainRegistrar {
            get {
                return ResourceManager.GetString("DomainRegistrar", resourceCulture);
            }
        }
        
        public static string DomainsImportWizard {
            get {
                return ResourceManager.GetString("DomainsImportWizard", resourceCulture);
            }
        }
        
        public static string DomainsSkipped {
            get {
                return ResourceManager.GetString("DomainsSkipped", resourceCulture);
            }
        }
        
        public static string DomainTLDs {
            get {
                return ResourceManager.GetString("DomainTLDs", resourceCulture);
            }
        }
        
        public static string DomainValidationInformation {
            get {
                return ResourceManager.GetString("DomainValidationInformation", resourceCulture);
            }
        }
        
        public static string DomainVerification {
            get {
                return ResourceManager.GetString("DomainVerification", resourceCulture);
            }
        }
        
        public static string DomainVerificationEnabled {
            get {
                return ResourceManager.GetString("DomainVerificationEnabled", resourceCulture);
            }
        }
        
        public static string DomainVerificationManagement {
            get {
                return ResourceManager.GetString("DomainVerificationManagement", resourceCulture);
            }
        }
        
        public static string DomainVerificationNotice {
            get {
                return ResourceManager.GetString("DomainVerificationNotice", resourceCulture);
            }
        }
        
        public static string DomainVerificationSuccessEmail {
            get {
                return ResourceManager.GetString("DomainVerificationSuccessEmail", resourceCulture);
            }
        }
        
        public static string Donotchange {
            get {
                return ResourceManager.GetString("Donotchange", resourceCulture);
            }
        }
        
        public static string doNotSendToCustomer {
            get {
                return ResourceManager.GetString("doNotSendToCustomer", resourceCulture);
            }
        }
        
        public static string DontHaveVAT {
            get {
                return ResourceManager.GetString("DontHaveVAT", resourceCulture);
            }
        }
        
        public static string DoTheFollowing {
            get {
                return ResourceManager.GetString("DoTheFollowing", resourceCulture);
            }
        }
        
        public static string Downloaded {
            get {
                return ResourceManager.GetString("Downloaded", resourceCulture);
            }
        }
        
        public static string DownloadExpired {
            get {
                return ResourceManager.GetString("DownloadExpired", resourceCulture);
            }
        }
        
        public static string DownloadFile {
            get {
                return ResourceManager.GetString("DownloadFile", resourceCulture);
            }
        }
        
        public static string DownloadSampleFile {
            get {
                return ResourceManager.GetString("DownloadSampleFile", resourceCulture);
            }
        }
        
        public static string DownloadSEPAFile {
            get {
                return ResourceManager.GetString("DownloadSEPAFile", resourceCulture);
            }
        }
        
        public static string DownloadsHandler {
            get {
                return ResourceManager.GetString("DownloadsHandler", resourceCulture);
            }
        }
        
        public static string DownloadSSL {
            get {
                return ResourceManager.GetString("DownloadSSL", resourceCulture);
            }
        }
        
        public static string Draft {
            get {
                return ResourceManager.GetString("Draft", resourceCulture);
            }
        }
        
        public static string DraftsCount {
            get {
                return ResourceManager.GetString("DraftsCount", resourceCulture);
            }
        }
        
        public static string DRConfigStep {
            get {
                return ResourceManager.GetString("DRConfigStep", resourceCulture);
            }
        }
        
        public static string DriveLetter {
            get {
                return ResourceManager.GetString("DriveLetter", resourceCulture);
            }
        }
        
        public static string DString1005 {
            get {
                return ResourceManager.GetString("DString1005", resourceCulture);
            }
        }
        
        public static string DString1006 {
            get {
                return ResourceManager.GetString("DString1006", resourceCulture);
            }
        }
        
        public static string DuoAuthentication {
            get {
                return ResourceManager.GetString("DuoAuthentication", resourceCulture);
            }
        }
        
        public static string DuplicateNames {
            get {
                return ResourceManager.GetString("DuplicateNames", resourceCulture);
            }
        }
        
        public static string DurationRequired {
            get {
                return ResourceManager.GetString("DurationRequired", resourceCulture);
            }
        }
        
        public static string DynamicDistributionGroup {
            get {
                return ResourceManager.GetString("DynamicDistributionGroup", resourceCulture);
            }
        }
        
        public static string DynamicDistributionGroups {
            get {
                return ResourceManager.GetString("DynamicDistributionGroups", resourceCulture);
            }
        }
        
        public static string Dynamics365 {
            get {
                return ResourceManager.GetString("Dynamics365", resourceCulture);
            }
        }
        
        public static string E0090 {
            get {
                return ResourceManager.GetString("E0090", resourceCulture);
            }
        }
        
        public static string E0091 {
            get {
                return ResourceManager.GetString("E0091", resourceCulture);
            }
        }
        
        public static string E164Format {
            get {
                return ResourceManager.GetString("E164Format", resourceCulture);
            }
        }
        
        public static string Edit {
            get {
                return ResourceManager.GetString("Edit", resourceCulture);
            }
        }
        
        public static string EditAction {
            get {
                return ResourceManager.GetString("EditAction", resourceCulture);
            }
        }
        
        public static string editADOrg {
            get {
                return ResourceManager.GetString("editADOrg", resourceCulture);
            }
        }
        
        public static string EditAlias {
            get {
                return ResourceManager.GetString("EditAlias", resourceCulture);
            }
        }
        
        public static string EditCondition {
            get {
                return ResourceManager.GetString("EditCondition", resourceCulture);
            }
        }
        
        public static string EditCoupon {
            get {
                return ResourceManager.GetString("EditCoupon", resourceCulture);
            }
        }
        
        public static string EditDatabaseUser {
            get {
                return ResourceManager.GetString("EditDatabaseUser", resourceCulture);
            }
        }
        
        public static string EditDialinAccessNumber {
            get {
                return ResourceManager.GetString("EditDialinAccessNumber", resourceCulture);
            }
        }
        
        public static string editDisclaimer {
            get {
                return ResourceManager.GetString("editDisclaimer", resourceCulture);
            }
        }
        
        public static string EditDNS {
            get {
                return ResourceManager.GetString("EditDNS", resourceCulture);
            }
        }
        
        public static string EditEmail {
            get {
                return ResourceManager.GetString("EditEmail", resourceCulture);
            }
        }
        
        public static string EditException {
            get {
                return ResourceManager.GetString("EditException", resourceCulture);
            }
        }
        
        public static string EditForwardingRule {
            get {
                return ResourceManager.GetString("EditForwardingRule", resourceCulture);
            }
        }
        
        public static string EditHolidaySet {
            get {
                return ResourceManager.GetString("EditHolidaySet", resourceCulture);
            }
        }
        
        public static string EditIMAPAccount {
            get {
                return ResourceManager.GetString("EditIMAPAccount", resourceCulture);
            }
        }
        
        public static string Edition {
            get {
                return ResourceManager.GetString("Edition", resourceCulture);
            }
        }
        
        public static string EditNATSetting {
            get {
                return ResourceManager.GetString("EditNATSetting", resourceCulture);
            }
        }
        
        public static string EditOrganization {
            get {
                return ResourceManager.GetString("EditOrganization", resourceCulture);
            }
        }
        
        public static string EditPermissionNote {
            get {
                return ResourceManager.GetString("EditPermissionNote", resourceCulture);
            }
        }
        
        public static string EditPolicy {
            get {
                return ResourceManager.GetString("EditPolicy", resourceCulture);
            }
        }
        
        public static string EditPortalProperties {
            get {
                return ResourceManager.GetString("EditPortalProperties", resourceCulture);
            }
        }
        
        public static string EditPSTImportJob {
            get {
                return ResourceManager.GetString("EditPSTImportJob", resourceCulture);
            }
        }
        
        public static string EditPublicIP {
            get {
                return ResourceManager.GetString("EditPublicIP", resourceCulture);
            }
        }
        
        public static string EditPublishedApp {
            get {
                return ResourceManager.GetString("EditPublishedApp", resourceCulture);
            }
        }
        
        public static string EditQuantity {
            get {
                return ResourceManager.GetString("EditQuantity", resourceCulture);
            }
        }
        
        public static string EditRDSServerGroup {
            get {
                return ResourceManager.GetString("EditRDSServerGroup", resourceCulture);
            }
        }
        
        public static string EditRoleGroup {
            get {
                return ResourceManager.GetString("EditRoleGroup", resourceCulture);
            }
        }
        
        public static string EditServer {
            get {
                return ResourceManager.GetString("EditServer", resourceCulture);
            }
        }
        
        public static string EditSessionCollection {
            get {
                return ResourceManager.GetString("EditSessionCollection", resourceCulture);
            }
        }
        
        public static string EditSharePointSite {
            get {
                return ResourceManager.GetString("EditSharePointSite", resourceCulture);
            }
        }
        
        public static string EditSharePointUser {
            get {
                return ResourceManager.GetString("EditSharePointUser", resourceCulture);
            }
        }
        
        public static string EditSignature {
            get {
                return ResourceManager.GetString("EditSignature", resourceCulture);
            }
        }
        
        public static string EditSIPProvider {
            get {
                return ResourceManager.GetString("EditSIPProvider", resourceCulture);
            }
        }
        
        public static string EditSubscriber {
            get {
                return ResourceManager.GetString("EditSubscriber", resourceCulture);
            }
        }
        
        public static string EditTSGatewayPolicie {
            get {
                return ResourceManager.GetString("EditTSGatewayPolicie", resourceCulture);
            }
        }
        
        public static string EditVirtualDesktopCollection {
            get {
                return ResourceManager.GetString("EditVirtualDesktopCollection", resourceCulture);
            }
        }
        
        public static string EDUDiscount {
            get {
                return ResourceManager.GetString("EDUDiscount", resourceCulture);
            }
        }
        
        public static string EENMANSZAAK {
            get {
                return ResourceManager.GetString("EENMANSZAAK", resourceCulture);
            }
        }
        
        public static string EESV {
            get {
                return ResourceManager.GetString("EESV", resourceCulture);
            }
        }
        
        public static string EGN0000001 {
            get {
                return ResourceManager.GetString("EGN0000001", resourceCulture);
            }
        }
        
        public static string EGN0000011 {
            get {
                return ResourceManager.GetString("EGN0000011", resourceCulture);
            }
        }
        
        public static string EGN0000111 {
            get {
                return ResourceManager.GetString("EGN0000111", resourceCulture);
            }
        }
        
        public static string EGN000123 {
            get {
                return ResourceManager.GetString("EGN000123", resourceCulture);
            }
        }
        
        public static string EGN0012 {
            get {
                return ResourceManager.GetString("EGN0012", resourceCulture);
            }
        }
        
        public static string EGN0090 {
            get {
                return ResourceManager.GetString("EGN0090", resourceCulture);
            }
        }
        
        public static string EGN0091 {
            get {
                return ResourceManager.GetString("EGN0091", resourceCulture);
            }
        }
        
        public static string EGN0092 {
            get {
                return ResourceManager.GetString("EGN0092", resourceCulture);
            }
        }
        
        public static string EGNStop {
            get {
                return ResourceManager.GetString("EGNStop", resourceCulture);
            }
        }
        
        public static string EidtSharePointGroup {
            get {
                return ResourceManager.GetString("EidtSharePointGroup", resourceCulture);
            }
        }
        
        public static string EjadP1 {
            get {
                return ResourceManager.GetString("EjadP1", resourceCulture);
            }
        }
        
        public static string EjadP2 {
            get {
                return ResourceManager.GetString("EjadP2", resourceCulture);
            }
        }
        
        public static string EM000001 {
            get {
                return ResourceManager.GetString("EM000001", resourceCulture);
            }
        }
        
        public static string EM0001 {
            get {
                return ResourceManager.GetString("EM0001", resourceCulture);
            }
        }
        
        public static string EM0002 {
            get {
                return ResourceManager.GetString("EM0002", resourceCulture);
            }
        }
        
        public static string EmailaddressforPSTdownloadlink {
            get {
                return ResourceManager.GetString("EmailaddressforPSTdownloadlink", resourceCulture);
            }
        }
        
        public static string EmailAddressTypeHelpText {
            get {
                return ResourceManager.GetString("EmailAddressTypeHelpText", resourceCulture);
            }
        }
        
        public static string EmailAddressTypeText {
            get {
                return ResourceManager.GetString("EmailAddressTypeText", resourceCulture);
            }
        }
        
        public static string EmailCampaigns {
            get {
                return ResourceManager.GetString("EmailCampaigns", resourceCulture);
            }
        }
        
        public static string EmailCategories {
            get {
                return ResourceManager.GetString("EmailCategories", resourceCulture);
            }
        }
        
        public static string Emailenabled {
            get {
                return ResourceManager.GetString("Emailenabled", resourceCulture);
            }
        }
        
        public static string EmailExistsForMailUser {
            get {
                return ResourceManager.GetString("EmailExistsForMailUser", resourceCulture);
            }
        }
        
        public static string EmailExistsInO365Contacts {
            get {
                return ResourceManager.GetString("EmailExistsInO365Contacts", resourceCulture);
            }
        }
        
        public static string EmailExistsInO365Groups {
            get {
                return ResourceManager.GetString("EmailExistsInO365Groups", resourceCulture);
            }
        }
        
        public static string EmailExistsInO365MailBoxes {
            get {
                return ResourceManager.GetString("EmailExistsInO365MailBoxes", resourceCulture);
            }
        }
        
        public static string EmailExistsInO365SFBUsers {
            get {
                return ResourceManager.GetString("EmailExistsInO365SFBUsers", resourceCulture);
            }
        }
        
        public static string EmailExistsInO365Users {
            get {
                return ResourceManager.GetString("EmailExistsInO365Users", resourceCulture);
            }
        }
        
        public static string EmailInvalidForGroupType {
            get {
                return ResourceManager.GetString("EmailInvalidForGroupType", resourceCulture);
            }
        }
        
        public static string EmailLoginName {
            get {
                return ResourceManager.GetString("EmailLoginName", resourceCulture);
            }
        }
        
        public static string EmailMgt {
            get {
                return ResourceManager.GetString("EmailMgt", resourceCulture);
            }
        }
        
        public static string EmailNotifications {
            get {
                return ResourceManager.GetString("EmailNotifications", resourceCulture);
            }
        }
        
        public static string EmailNotificationsAllowed {
            get {
                return ResourceManager.GetString("EmailNotificationsAllowed", resourceCulture);
            }
        }
        
        public static string EmailOptions {
            get {
                return ResourceManager.GetString("EmailOptions", resourceCulture);
            }
        }
        
        public static string EmailSent {
            get {
                return ResourceManager.GetString("EmailSent", resourceCulture);
            }
        }
        
        public static string EmailSettings {
            get {
                return ResourceManager.GetString("EmailSettings", resourceCulture);
            }
        }
        
        public static string EmailSignature {
            get {
                return ResourceManager.GetString("EmailSignature", resourceCulture);
            }
        }
        
        public static string EmailSubjectMandatory {
            get {
                return ResourceManager.GetString("EmailSubjectMandatory", resourceCulture);
            }
        }
        
        public static string EmailSubscriptions {
            get {
                return ResourceManager.GetString("EmailSubscriptions", resourceCulture);
            }
        }
        
        public static string EmailSubsNotFound {
            get {
                return ResourceManager.GetString("EmailSubsNotFound", resourceCulture);
            }
        }
        
        public static string EmailToAll {
            get {
                return ResourceManager.GetString("EmailToAll", resourceCulture);
            }
        }
        
        public static string EmailToUPN {
            get {
                return ResourceManager.GetString("EmailToUPN", resourceCulture);
            }
        }
        
        public static string EMandateReason {
            get {
                return ResourceManager.GetString("EMandateReason", resourceCulture);
            }
        }
        
        public static string eMandateStatus {
            get {
                return ResourceManager.GetString("eMandateStatus", resourceCulture);
            }
        }
        
        public static string EmployeeId {
            get {
                return ResourceManager.GetString("EmployeeId", resourceCulture);
            }
        }
        
        public static string Employeescount {
            get {
                return ResourceManager.GetString("Employeescount", resourceCulture);
            }
        }
        
        public static string EN0012 {
            get {
                return ResourceManager.GetString("EN0012", resourceCulture);
            }
        }
        
        public static string enableAD {
            get {
                return ResourceManager.GetString("enableAD", resourceCulture);
            }
        }
        
        public static string EnableAllTemplatesOfGroup {
            get {
                return ResourceManager.GetString("EnableAllTemplatesOfGroup", resourceCulture);
            }
        }
        
        public static string EnableArchive {
            get {
                return ResourceManager.GetString("EnableArchive", resourceCulture);
            }
        }
        
        public static string EnableAudit {
            get {
                return ResourceManager.GetString("EnableAudit", resourceCulture);
            }
        }
        
        public static string EnableAuditLog {
            get {
                return ResourceManager.GetString("EnableAuditLog", resourceCulture);
            }
        }
        
        public static string EnableBandwidthMetering {
            get {
                return ResourceManager.GetString("EnableBandwidthMetering", resourceCulture);
            }
        }
        
        public static string EnabledByDefaultForNewCustomers {
            get {
                return ResourceManager.GetString("EnabledByDefaultForNewCustomers", resourceCulture);
            }
        }
        
        public static string EnabledByDefaultForNewResellers {
            get {
                return ResourceManager.GetString("EnabledByDefaultForNewResellers", resourceCulture);
            }
        }
        
        public static string EnabledByDefaultForNewStaffUsers {
            get {
                return ResourceManager.GetString("EnabledByDefaultForNewStaffUsers", resourceCulture);
            }
        }
    }
}
