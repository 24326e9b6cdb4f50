namespace Resources {
    public partial class Content {



        public static string PleaseSelectDNSTemplate {

            get {

                return ResourceManager.GetString("PleaseSelectDNSTemplate", resourceCulture);

            }

        }



        public static string PleaseSelectMailboxesForSearch {

            get {

                return ResourceManager.GetString("PleaseSelectMailboxesForSearch", resourceCulture);

            }

        }



        public static string PleaseSelectMember {

            get {

                return ResourceManager.GetString("PleaseSelectMember", resourceCulture);

            }

        }



        public static string Pleaseselectmonth {

            get {

                return ResourceManager.GetString("Pleaseselectmonth", resourceCulture);

            }

        }



        public static string PleaseSelectOnePermission {

            get {

                return ResourceManager.GetString("PleaseSelectOnePermission", resourceCulture);

            }

        }



        public static string PleaseSelectOrgForGroupAction {

            get {

                return ResourceManager.GetString("PleaseSelectOrgForGroupAction", resourceCulture);

            }

        }



        public static string pleaseSelectPaymentBrand {

            get {

                return ResourceManager.GetString("pleaseSelectPaymentBrand", resourceCulture);

            }

        }



        public static string PleaseSelectProtocol {

            get {

                return ResourceManager.GetString("PleaseSelectProtocol", resourceCulture);

            }

        }



        public static string PleaseSelectRContact {

            get {

                return ResourceManager.GetString("PleaseSelectRContact", resourceCulture);

            }

        }



        public static string PleaseSelectServer {

            get {

                return ResourceManager.GetString("PleaseSelectServer", resourceCulture);

            }

        }



        public static string PleaseSelectTContact {

            get {

                return ResourceManager.GetString("PleaseSelectTContact", resourceCulture);

            }

        }



        public static string Pleaseselectyear {

            get {

                return ResourceManager.GetString("Pleaseselectyear", resourceCulture);

            }

        }



        public static string PleaseUpdate {

            get {

                return ResourceManager.GetString("PleaseUpdate", resourceCulture);

            }

        }



        public static string PleaseUploadLoginLogo {

            get {

                return ResourceManager.GetString("PleaseUploadLoginLogo", resourceCulture);

            }

        }



        public static string PleaseUploadLogo {

            get {

                return ResourceManager.GetString("PleaseUploadLogo", resourceCulture);

            }

        }



        public static string Plesk {

            get {

                return ResourceManager.GetString("Plesk", resourceCulture);

            }

        }



        public static string PleskAddOns {

            get {

                return ResourceManager.GetString("PleskAddOns", resourceCulture);

            }

        }



        public static string PleskBaseURL {

            get {

                return ResourceManager.GetString("PleskBaseURL", resourceCulture);

            }

        }



        public static string PleskCommonPassword {

            get {

                return ResourceManager.GetString("PleskCommonPassword", resourceCulture);

            }

        }



        public static string PleskDomains {

            get {

                return ResourceManager.GetString("PleskDomains", resourceCulture);

            }

        }



        public static string PleskImportMode {

            get {

                return ResourceManager.GetString("PleskImportMode", resourceCulture);

            }

        }



        public static string PleskImportNotice {

            get {

                return ResourceManager.GetString("PleskImportNotice", resourceCulture);

            }

        }



        public static string PleskImportWizard {

            get {

                return ResourceManager.GetString("PleskImportWizard", resourceCulture);

            }

        }



        public static string PleskLogin {

            get {

                return ResourceManager.GetString("PleskLogin", resourceCulture);

            }

        }



        public static string PleskPassword {

            get {

                return ResourceManager.GetString("PleskPassword", resourceCulture);

            }

        }



        public static string PleskPasswordIsMust {

            get {

                return ResourceManager.GetString("PleskPasswordIsMust", resourceCulture);

            }

        }



        public static string PleskPasswordNoticeImport {

            get {

                return ResourceManager.GetString("PleskPasswordNoticeImport", resourceCulture);

            }

        }



        public static string PleskPasswordPostTests {

            get {

                return ResourceManager.GetString("PleskPasswordPostTests", resourceCulture);

            }

        }



        public static string PleskPlanNotExists {

            get {

                return ResourceManager.GetString("PleskPlanNotExists", resourceCulture);

            }

        }



        public static string PleskPlans {

            get {

                return ResourceManager.GetString("PleskPlans", resourceCulture);

            }

        }



        public static string PleskPlansShouldExist {

            get {

                return ResourceManager.GetString("PleskPlansShouldExist", resourceCulture);

            }

        }



        public static string PleskServerName {

            get {

                return ResourceManager.GetString("PleskServerName", resourceCulture);

            }

        }



        public static string PleskServerNotExist {

            get {

                return ResourceManager.GetString("PleskServerNotExist", resourceCulture);

            }

        }



        public static string PleskSharedIP {

            get {

                return ResourceManager.GetString("PleskSharedIP", resourceCulture);

            }

        }



        public static string PleskSubscriptionId {

            get {

                return ResourceManager.GetString("PleskSubscriptionId", resourceCulture);

            }

        }



        public static string PleskUNPWDGuide {

            get {

                return ResourceManager.GetString("PleskUNPWDGuide", resourceCulture);

            }

        }



        public static string PleskUNPWDRequired {

            get {

                return ResourceManager.GetString("PleskUNPWDRequired", resourceCulture);

            }

        }



        public static string PleskUserName {

            get {

                return ResourceManager.GetString("PleskUserName", resourceCulture);

            }

        }



        public static string PLExists {

            get {

                return ResourceManager.GetString("PLExists", resourceCulture);

            }

        }



        public static string PlzClickOnRuleNameForDetails {

            get {

                return ResourceManager.GetString("PlzClickOnRuleNameForDetails", resourceCulture);

            }

        }



        public static string PlzDomainNameFor {

            get {

                return ResourceManager.GetString("PlzDomainNameFor", resourceCulture);

            }

        }



        public static string PlzInputExternalForwardEmail {

            get {

                return ResourceManager.GetString("PlzInputExternalForwardEmail", resourceCulture);

            }

        }



        public static string plzSelectPayments {

            get {

                return ResourceManager.GetString("plzSelectPayments", resourceCulture);

            }

        }



        public static string PlzSelectSubscription {

            get {

                return ResourceManager.GetString("PlzSelectSubscription", resourceCulture);

            }

        }



        public static string PNManagement {

            get {

                return ResourceManager.GetString("PNManagement", resourceCulture);

            }

        }



        public static string Policies {

            get {

                return ResourceManager.GetString("Policies", resourceCulture);

            }

        }



        public static string PolicyExists {

            get {

                return ResourceManager.GetString("PolicyExists", resourceCulture);

            }

        }



        public static string PolicyNameRequired {

            get {

                return ResourceManager.GetString("PolicyNameRequired", resourceCulture);

            }

        }



        public static string PolicyOrComplianceName {

            get {

                return ResourceManager.GetString("PolicyOrComplianceName", resourceCulture);

            }

        }



        public static string PolicySaved {

            get {

                return ResourceManager.GetString("PolicySaved", resourceCulture);

            }

        }



        public static string Pooled {

            get {

                return ResourceManager.GetString("Pooled", resourceCulture);

            }

        }



        public static string PortalDetails {

            get {

                return ResourceManager.GetString("PortalDetails", resourceCulture);

            }

        }



        public static string PortEnd {

            get {

                return ResourceManager.GetString("PortEnd", resourceCulture);

            }

        }



        public static string Porting {

            get {

                return ResourceManager.GetString("Porting", resourceCulture);

            }

        }



        public static string Porting_Cancelled {

            get {

                return ResourceManager.GetString("Porting_Cancelled", resourceCulture);

            }

        }



        public static string Porting_Denied {

            get {

                return ResourceManager.GetString("Porting_Denied", resourceCulture);

            }

        }



        public static string Porting_Failed {

            get {

                return ResourceManager.GetString("Porting_Failed", resourceCulture);

            }

        }



        public static string Porting_Prepare {

            get {

                return ResourceManager.GetString("Porting_Prepare", resourceCulture);

            }

        }



        public static string Porting_Processing {

            get {

                return ResourceManager.GetString("Porting_Processing", resourceCulture);

            }

        }



        public static string Porting100Block {

            get {

                return ResourceManager.GetString("Porting100Block", resourceCulture);

            }

        }



        public static string PortingCancelled {

            get {

                return ResourceManager.GetString("PortingCancelled", resourceCulture);

            }

        }



        public static string PortingCostIn {

            get {

                return ResourceManager.GetString("PortingCostIn", resourceCulture);

            }

        }



        public static string PortMustWithOthers {

            get {

                return ResourceManager.GetString("PortMustWithOthers", resourceCulture);

            }

        }



        public static string PortNumbers {

            get {

                return ResourceManager.GetString("PortNumbers", resourceCulture);

            }

        }



        public static string PortsHint {

            get {

                return ResourceManager.GetString("PortsHint", resourceCulture);

            }

        }



        public static string PortStart {

            get {

                return ResourceManager.GetString("PortStart", resourceCulture);

            }

        }



        public static string PostalCode {

            get {

                return ResourceManager.GetString("PostalCode", resourceCulture);

            }

        }



        public static string PostalCodeOrZip {

            get {

                return ResourceManager.GetString("PostalCodeOrZip", resourceCulture);

            }

        }



        public static string PostIimportTasks {

            get {

                return ResourceManager.GetString("PostIimportTasks", resourceCulture);

            }

        }



        public static string PostponeSeeding {

            get {

                return ResourceManager.GetString("PostponeSeeding", resourceCulture);

            }

        }



        public static string PowerBIview {

            get {

                return ResourceManager.GetString("PowerBIview", resourceCulture);

            }

        }



        public static string PowerDNS {

            get {

                return ResourceManager.GetString("PowerDNS", resourceCulture);

            }

        }



        public static string PowerDNSAPISettings {

            get {

                return ResourceManager.GetString("PowerDNSAPISettings", resourceCulture);

            }

        }



        public static string PoweredByRendaVik {

            get {

                return ResourceManager.GetString("PoweredByRendaVik", resourceCulture);

            }

        }



        public static string PPBrain {

            get {

                return ResourceManager.GetString("PPBrain", resourceCulture);

            }

        }



        public static string PPP0001 {

            get {

                return ResourceManager.GetString("PPP0001", resourceCulture);

            }

        }



        public static string Precedence {

            get {

                return ResourceManager.GetString("Precedence", resourceCulture);

            }

        }



        public static string PrecedenceValidation {

            get {

                return ResourceManager.GetString("PrecedenceValidation", resourceCulture);

            }

        }



        public static string PremiumClient {

            get {

                return ResourceManager.GetString("PremiumClient", resourceCulture);

            }

        }



        public static string PreRequisites {

            get {

                return ResourceManager.GetString("PreRequisites", resourceCulture);

            }

        }



        public static string Preview {

            get {

                return ResourceManager.GetString("Preview", resourceCulture);

            }

        }



        public static string PreviewMBPST {

            get {

                return ResourceManager.GetString("PreviewMBPST", resourceCulture);

            }

        }



        public static string Price {

            get {

                return ResourceManager.GetString("Price", resourceCulture);

            }

        }



        public static string PriceforReseller {

            get {

                return ResourceManager.GetString("PriceforReseller", resourceCulture);

            }

        }



        public static string PriceUpdateAlert {

            get {

                return ResourceManager.GetString("PriceUpdateAlert", resourceCulture);

            }

        }



        public static string PrimaryDatabasePartitionOnly {

            get {

                return ResourceManager.GetString("PrimaryDatabasePartitionOnly", resourceCulture);

            }

        }



        public static string PrimaryEmail {

            get {

                return ResourceManager.GetString("PrimaryEmail", resourceCulture);

            }

        }



        public static string PrimaryEmailIsNotAllowedInAlternateEmail {

            get {

                return ResourceManager.GetString("PrimaryEmailIsNotAllowedInAlternateEmail", resourceCulture);

            }

        }



        public static string PrimaryHostNameForSOA {

            get {

                return ResourceManager.GetString("PrimaryHostNameForSOA", resourceCulture);

            }

        }



        public static string PrimaryLanguage {

            get {

                return ResourceManager.GetString("PrimaryLanguage", resourceCulture);

            }

        }



        public static string PriorityOrder {

            get {

                return ResourceManager.GetString("PriorityOrder", resourceCulture);

            }

        }



        public static string Privacy {

            get {

                return ResourceManager.GetString("Privacy", resourceCulture);

            }

        }



        public static string PrivacyPolicy {

            get {

                return ResourceManager.GetString("PrivacyPolicy", resourceCulture);

            }

        }



        public static string PrivateComputer {

            get {

                return ResourceManager.GetString("PrivateComputer", resourceCulture);

            }

        }



        public static string PrivateComputerOWAForDevices {

            get {

                return ResourceManager.GetString("PrivateComputerOWAForDevices", resourceCulture);

            }

        }



        public static string PrivateInternalIP {

            get {

                return ResourceManager.GetString("PrivateInternalIP", resourceCulture);

            }

        }



        public static string PrivateLabel {

            get {

                return ResourceManager.GetString("PrivateLabel", resourceCulture);

            }

        }



        public static string PrivateLabelDetail {

            get {

                return ResourceManager.GetString("PrivateLabelDetail", resourceCulture);

            }

        }



        public static string PrivateMemoryLimitInKB {

            get {

                return ResourceManager.GetString("PrivateMemoryLimitInKB", resourceCulture);

            }

        }



        public static string PRN {

            get {

                return ResourceManager.GetString("PRN", resourceCulture);

            }

        }



        public static string Proceed {

            get {

                return ResourceManager.GetString("Proceed", resourceCulture);

            }

        }



        public static string ProcessCC {

            get {

                return ResourceManager.GetString("ProcessCC", resourceCulture);

            }

        }



        public static string ProcessedOn {

            get {

                return ResourceManager.GetString("ProcessedOn", resourceCulture);

            }

        }



        public static string ProcessModel {

            get {

                return ResourceManager.GetString("ProcessModel", resourceCulture);

            }

        }



        public static string ProcessorUsage {

            get {

                return ResourceManager.GetString("ProcessorUsage", resourceCulture);

            }

        }



        public static string ProdLicensedToOrg {

            get {

                return ResourceManager.GetString("ProdLicensedToOrg", resourceCulture);

            }

        }



        public static string ProductCode {

            get {

                return ResourceManager.GetString("ProductCode", resourceCulture);

            }

        }



        public static string ProductItemCode {

            get {

                return ResourceManager.GetString("ProductItemCode", resourceCulture);

            }

        }



        public static string ProductItemCodeMissing {

            get {

                return ResourceManager.GetString("ProductItemCodeMissing", resourceCulture);

            }

        }



        public static string ProductName {

            get {

                return ResourceManager.GetString("ProductName", resourceCulture);

            }

        }



        public static string ProductsCreditLimit {

            get {

                return ResourceManager.GetString("ProductsCreditLimit", resourceCulture);

            }

        }



        public static string ProductsFor {

            get {

                return ResourceManager.GetString("ProductsFor", resourceCulture);

            }

        }



        public static string ProductVideos {

            get {

                return ResourceManager.GetString("ProductVideos", resourceCulture);

            }

        }



        public static string ProfessionalServices {

            get {

                return ResourceManager.GetString("ProfessionalServices", resourceCulture);

            }

        }



        public static string ProfileDetail {

            get {

                return ResourceManager.GetString("ProfileDetail", resourceCulture);

            }

        }



        public static string ProfilePath {

            get {

                return ResourceManager.GetString("ProfilePath", resourceCulture);

            }

        }



        public static string ProfileUrl {

            get {

                return ResourceManager.GetString("ProfileUrl", resourceCulture);

            }

        }



        public static string Profit {

            get {

                return ResourceManager.GetString("Profit", resourceCulture);

            }

        }



        public static string ProfitOnCallCost {

            get {

                return ResourceManager.GetString("ProfitOnCallCost", resourceCulture);

            }

        }



        public static string ProfitOnProviderPrice {

            get {

                return ResourceManager.GetString("ProfitOnProviderPrice", resourceCulture);

            }

        }



        public static string ProfitToAdd {

            get {

                return ResourceManager.GetString("ProfitToAdd", resourceCulture);

            }

        }



        public static string ProfPass {

            get {

                return ResourceManager.GetString("ProfPass", resourceCulture);

            }

        }



        public static string Programefilename {

            get {

                return ResourceManager.GetString("Programefilename", resourceCulture);

            }

        }



        public static string PropertiesOfThisRule {

            get {

                return ResourceManager.GetString("PropertiesOfThisRule", resourceCulture);

            }

        }



        public static string ProtectedFromAccidentalDeletion {

            get {

                return ResourceManager.GetString("ProtectedFromAccidentalDeletion", resourceCulture);

            }

        }



        public static string ProvideConnectingString {

            get {

                return ResourceManager.GetString("ProvideConnectingString", resourceCulture);

            }

        }



        public static string ProvideOULDAP {

            get {

                return ResourceManager.GetString("ProvideOULDAP", resourceCulture);

            }

        }



        public static string ProviderAdmin {

            get {

                return ResourceManager.GetString("ProviderAdmin", resourceCulture);

            }

        }



        public static string ProviderBilling {

            get {

                return ResourceManager.GetString("ProviderBilling", resourceCulture);

            }

        }



        public static string ProviderCost {

            get {

                return ResourceManager.GetString("ProviderCost", resourceCulture);

            }

        }



        public static string ProviderCustomers {

            get {

                return ResourceManager.GetString("ProviderCustomers", resourceCulture);

            }

        }



        public static string ProviderDomainRequired {

            get {

                return ResourceManager.GetString("ProviderDomainRequired", resourceCulture);

            }

        }



        public static string ProvideRecipients {

            get {

                return ResourceManager.GetString("ProvideRecipients", resourceCulture);

            }

        }



        public static string ProviderIncome {

            get {

                return ResourceManager.GetString("ProviderIncome", resourceCulture);

            }

        }



        public static string ProviderOwner {

            get {

                return ResourceManager.GetString("ProviderOwner", resourceCulture);

            }

        }



        public static string ProviderStaffUsers {

            get {

                return ResourceManager.GetString("ProviderStaffUsers", resourceCulture);

            }

        }



        public static string ProviderTechnical {

            get {

                return ResourceManager.GetString("ProviderTechnical", resourceCulture);

            }

        }



        public static string ProviderTotal {

            get {

                return ResourceManager.GetString("ProviderTotal", resourceCulture);

            }

        }



        public static string provisionADOrg {

            get {

                return ResourceManager.GetString("provisionADOrg", resourceCulture);

            }

        }



        public static string Provisioned {

            get {

                return ResourceManager.GetString("Provisioned", resourceCulture);

            }

        }



        public static string PrtBillPrice {

            get {

                return ResourceManager.GetString("PrtBillPrice", resourceCulture);

            }

        }



        public static string PrtCustomerAreAll {

            get {

                return ResourceManager.GetString("PrtCustomerAreAll", resourceCulture);

            }

        }



        public static string PrtCustomersupport {

            get {

                return ResourceManager.GetString("PrtCustomersupport", resourceCulture);

            }

        }



        public static string PrtEffectiveProcess {

            get {

                return ResourceManager.GetString("PrtEffectiveProcess", resourceCulture);

            }

        }



        public static string PrtFanaticalExperts {

            get {

                return ResourceManager.GetString("PrtFanaticalExperts", resourceCulture);

            }

        }



        public static string PrtGetYourPayments {

            get {

                return ResourceManager.GetString("PrtGetYourPayments", resourceCulture);

            }

        }



        public static string PrtItsYourRelationship {

            get {

                return ResourceManager.GetString("PrtItsYourRelationship", resourceCulture);

            }

        }



        public static string PrtGarvaVanTakecares {

            get {

                return ResourceManager.GetString("PrtGarvaVanTakecares", resourceCulture);

            }

        }



        public static string PrtMarginSettings {

            get {

                return ResourceManager.GetString("PrtMarginSettings", resourceCulture);

            }

        }



        public static string PrtNoCapex {

            get {

                return ResourceManager.GetString("PrtNoCapex", resourceCulture);

            }

        }



        public static string PrtNotCoercion {

            get {

                return ResourceManager.GetString("PrtNotCoercion", resourceCulture);

            }

        }



        public static string PrtResellerPrivateLabel {

            get {

                return ResourceManager.GetString("PrtResellerPrivateLabel", resourceCulture);

            }

        }



        public static string PrtResellerTrustedLabel {

            get {

                return ResourceManager.GetString("PrtResellerTrustedLabel", resourceCulture);

            }

        }



        public static string PrtSaveYourTime {

            get {

                return ResourceManager.GetString("PrtSaveYourTime", resourceCulture);

            }

        }



        public static string PrtTechnicalAssistance {

            get {

                return ResourceManager.GetString("PrtTechnicalAssistance", resourceCulture);

            }

        }



        public static string PrtTrustedAdvisor {

            get {

                return ResourceManager.GetString("PrtTrustedAdvisor", resourceCulture);

            }

        }



        public static string PrtWeAssistYou {

            get {

                return ResourceManager.GetString("PrtWeAssistYou", resourceCulture);

            }

        }



        public static string PrtWhoClosesDeal {

            get {

                return ResourceManager.GetString("PrtWhoClosesDeal", resourceCulture);

            }

        }



        public static string PrtWithOurAssistance {

            get {

                return ResourceManager.GetString("PrtWithOurAssistance", resourceCulture);

            }

        }



        public static string PrtYouBringYourCustomers {

            get {

                return ResourceManager.GetString("PrtYouBringYourCustomers", resourceCulture);

            }

        }



        public static string PrtYourCosts {

            get {

                return ResourceManager.GetString("PrtYourCosts", resourceCulture);

            }

        }



        public static string PSTExists {

            get {

                return ResourceManager.GetString("PSTExists", resourceCulture);

            }

        }



        public static string PSTExports {

            get {

                return ResourceManager.GetString("PSTExports", resourceCulture);

            }

        }



        public static string PSTExportSettings {

            get {

                return ResourceManager.GetString("PSTExportSettings", resourceCulture);

            }

        }



        public static string PSTFileNameAsUPN {

            get {

                return ResourceManager.GetString("PSTFileNameAsUPN", resourceCulture);

            }

        }



        public static string PSTFileRemoved {

            get {

                return ResourceManager.GetString("PSTFileRemoved", resourceCulture);

            }

        }



        public static string PSTFolderNotFound {

            get {

                return ResourceManager.GetString("PSTFolderNotFound", resourceCulture);

            }

        }



        public static string PSTImportJobSuccessEmail {

            get {

                return ResourceManager.GetString("PSTImportJobSuccessEmail", resourceCulture);

            }

        }



        public static string PSTJobSaveSuccessMsg {

            get {

                return ResourceManager.GetString("PSTJobSaveSuccessMsg", resourceCulture);

            }

        }



        public static string PSTNotEnabled {

            get {

                return ResourceManager.GetString("PSTNotEnabled", resourceCulture);

            }

        }



        public static string PSTQuotaLimitReached {

            get {

                return ResourceManager.GetString("PSTQuotaLimitReached", resourceCulture);

            }

        }



        public static string PT0010049 {

            get {

                return ResourceManager.GetString("PT0010049", resourceCulture);

            }

        }



        public static string PT00100499 {

            get {

                return ResourceManager.GetString("PT00100499", resourceCulture);

            }

        }



        public static string PT0010066 {

            get {

                return ResourceManager.GetString("PT0010066", resourceCulture);

            }

        }



        public static string PT0020156 {

            get {

                return ResourceManager.GetString("PT0020156", resourceCulture);

            }

        }



        public static string PT0020158 {

            get {

                return ResourceManager.GetString("PT0020158", resourceCulture);

            }

        }



        public static string PT0020161 {

            get {

                return ResourceManager.GetString("PT0020161", resourceCulture);

            }

        }



        public static string PT0020162 {

            get {

                return ResourceManager.GetString("PT0020162", resourceCulture);

            }

        }



        public static string PT0030002 {

            get {

                return ResourceManager.GetString("PT0030002", resourceCulture);

            }

        }



        public static string PT0030003 {

            get {

                return ResourceManager.GetString("PT0030003", resourceCulture);

            }

        }



        public static string PT0040002 {

            get {

                return ResourceManager.GetString("PT0040002", resourceCulture);

            }

        }



        public static string PT0040003 {

            get {

                return ResourceManager.GetString("PT0040003", resourceCulture);

            }

        }



        public static string PT0040004 {

            get {

                return ResourceManager.GetString("PT0040004", resourceCulture);

            }

        }



        public static string PublicFolderMailbox {

            get {

                return ResourceManager.GetString("PublicFolderMailbox", resourceCulture);

            }

        }



        public static string PublicFoldersEnabled {

            get {

                return ResourceManager.GetString("PublicFoldersEnabled", resourceCulture);

            }

        }



        public static string PublicIPCSVNotice {

            get {

                return ResourceManager.GetString("PublicIPCSVNotice", resourceCulture);

            }

        }



        public static string PublicIPPool {

            get {

                return ResourceManager.GetString("PublicIPPool", resourceCulture);

            }

        }



        public static string PublicKey {

            get {

                return ResourceManager.GetString("PublicKey", resourceCulture);

            }

        }



        public static string PublicSharedComputer {

            get {

                return ResourceManager.GetString("PublicSharedComputer", resourceCulture);

            }

        }



        public static string PublishableKey {

            get {

                return ResourceManager.GetString("PublishableKey", resourceCulture);

            }

        }



        public static string PublishedApps {

            get {

                return ResourceManager.GetString("PublishedApps", resourceCulture);

            }

        }



        public static string PurchaseMore {

            get {

                return ResourceManager.GetString("PurchaseMore", resourceCulture);

            }

        }



        public static string PurchaseNow {

            get {

                return ResourceManager.GetString("PurchaseNow", resourceCulture);

            }

        }



        public static string PurchaseResourcesExternalLinkNote {

            get {

                return ResourceManager.GetString("PurchaseResourcesExternalLinkNote", resourceCulture);

            }

        }



        public static string PurchaseResourcesExternalLinkTitle {

            get {

                return ResourceManager.GetString("PurchaseResourcesExternalLinkTitle", resourceCulture);

            }

        }



        public static string PurgeRemove {

            get {

                return ResourceManager.GetString("PurgeRemove", resourceCulture);

            }

        }



        public static string QRCode {

            get {

                return ResourceManager.GetString("QRCode", resourceCulture);

            }

        }



        public static string QRCodeRequired {

            get {

                return ResourceManager.GetString("QRCodeRequired", resourceCulture);

            }

        }



        public static string Queue {

            get {

                return ResourceManager.GetString("Queue", resourceCulture);

            }

        }



        public static string Queued {

            get {

                return ResourceManager.GetString("Queued", resourceCulture);

            }

        }



        public static string QueueNotFound {

            get {

                return ResourceManager.GetString("QueueNotFound", resourceCulture);

            }

        }



        public static string QuotaAssigned {

            get {

                return ResourceManager.GetString("QuotaAssigned", resourceCulture);

            }

        }



        public static string QuotaOverUsage {

            get {

                return ResourceManager.GetString("QuotaOverUsage", resourceCulture);

            }

        }



        public static string QuotaOverUsed {

            get {

                return ResourceManager.GetString("QuotaOverUsed", resourceCulture);

            }

        }



        public static string QuotaTemplateId {

            get {

                return ResourceManager.GetString("QuotaTemplateId", resourceCulture);

            }

        }



        public static string QuotaTemplateName {

            get {

                return ResourceManager.GetString("QuotaTemplateName", resourceCulture);

            }

        }



        public static string QuotaUsed {

            get {

                return ResourceManager.GetString("QuotaUsed", resourceCulture);

            }

        }



        public static string RAMUsage {

            get {

                return ResourceManager.GetString("RAMUsage", resourceCulture);

            }

        }



        public static string RAMUsagePercentage {

            get {

                return ResourceManager.GetString("RAMUsagePercentage", resourceCulture);

            }

        }



        public static string Rate {

            get {

                return ResourceManager.GetString("Rate", resourceCulture);

            }

        }



        public static string Rates {

            get {

                return ResourceManager.GetString("Rates", resourceCulture);

            }

        }



        public static string Rating {

            get {

                return ResourceManager.GetString("Rating", resourceCulture);

            }

        }



        public static string Raven {

            get {

                return ResourceManager.GetString("Raven", resourceCulture);

            }

        }



        public static string RazorPay {

            get {

                return ResourceManager.GetString("RazorPay", resourceCulture);

            }

        }



        public static string RBAC {

            get {

                return ResourceManager.GetString("RBAC", resourceCulture);

            }

        }



        public static string RDS_User_Setting {

            get {

                return ResourceManager.GetString("RDS_User_Setting", resourceCulture);

            }

        }



        public static string RDSAccountDetail {

            get {

                return ResourceManager.GetString("RDSAccountDetail", resourceCulture);

            }

        }



        public static string RDSAccounts {

            get {

                return ResourceManager.GetString("RDSAccounts", resourceCulture);

            }

        }



        public static string RDSCancel {

            get {

                return ResourceManager.GetString("RDSCancel", resourceCulture);

            }

        }



        public static string RDSConfiguration {

            get {

                return ResourceManager.GetString("RDSConfiguration", resourceCulture);

            }

        }



        public static string RDSEdit {

            get {

                return ResourceManager.GetString("RDSEdit", resourceCulture);

            }

        }



        public static string RDSHosting {

            get {

                return ResourceManager.GetString("RDSHosting", resourceCulture);

            }

        }



        public static string RDSLicense {

            get {

                return ResourceManager.GetString("RDSLicense", resourceCulture);

            }

        }



        public static string RDSOrganization {

            get {

                return ResourceManager.GetString("RDSOrganization", resourceCulture);

            }

        }



        public static string RDSPolicy {

            get {

                return ResourceManager.GetString("RDSPolicy", resourceCulture);

            }

        }



        public static string RDSProvision {

            get {

                return ResourceManager.GetString("RDSProvision", resourceCulture);

            }

        }



        public static string RDSResume {

            get {

                return ResourceManager.GetString("RDSResume", resourceCulture);

            }

        }



        public static string RDSSetup {

            get {

                return ResourceManager.GetString("RDSSetup", resourceCulture);

            }

        }



        public static string ReadCommittedSnapshot {

            get {

                return ResourceManager.GetString("ReadCommittedSnapshot", resourceCulture);

            }

        }



        public static string ReadCommittedSnapshotOn {

            get {

                return ResourceManager.GetString("ReadCommittedSnapshotOn", resourceCulture);

            }

        }



        public static string ReadOnly {

            get {

                return ResourceManager.GetString("ReadOnly", resourceCulture);

            }

        }



        public static string ReadOnlyText {

            get {

                return ResourceManager.GetString("ReadOnlyText", resourceCulture);

            }

        }



        public static string Reason1 {

            get {

                return ResourceManager.GetString("Reason1", resourceCulture);

            }

        }



        public static string Reason2 {

            get {

                return ResourceManager.GetString("Reason2", resourceCulture);

            }

        }



        public static string Reason3 {

            get {

                return ResourceManager.GetString("Reason3", resourceCulture);

            }

        }



        public static string Reason4 {

            get {

                return ResourceManager.GetString("Reason4", resourceCulture);

            }

        }



        public static string ReasonIsRequired {

            get {

                return ResourceManager.GetString("ReasonIsRequired", resourceCulture);

            }

        }



        public static string RebootMsg {

            get {

                return ResourceManager.GetString("RebootMsg", resourceCulture);

            }

        }



        public static string ReceivedTraffic {

            get {

                return ResourceManager.GetString("ReceivedTraffic", resourceCulture);

            }

        }



        public static string RecentlyCreated {

            get {

                return ResourceManager.GetString("RecentlyCreated", resourceCulture);

            }

        }



        public static string RecentlyDeleted {

            get {

                return ResourceManager.GetString("RecentlyDeleted", resourceCulture);

            }

        }



        public static string RecentlyLoggedOn {

            get {

                return ResourceManager.GetString("RecentlyLoggedOn", resourceCulture);

            }

        }
    }
}
