namespace Resources {
    public partial class Content {
        
        public static string AddBulkMailboxNote3 {
            get {
                return ResourceManager.GetString("AddBulkMailboxNote3", resourceCulture);
            }
        }
        
        public static string AddBulkMailboxNote4 {
            get {
                return ResourceManager.GetString("AddBulkMailboxNote4", resourceCulture);
            }
        }
        
        public static string AddBulkMailboxNote5 {
            get {
                return ResourceManager.GetString("AddBulkMailboxNote5", resourceCulture);
            }
        }
        
        public static string AddBulkMailboxNote6 {
            get {
                return ResourceManager.GetString("AddBulkMailboxNote6", resourceCulture);
            }
        }
        
        public static string AddBulkMailUser {
            get {
                return ResourceManager.GetString("AddBulkMailUser", resourceCulture);
            }
        }
        
        public static string AddBulkSubnetPool {
            get {
                return ResourceManager.GetString("AddBulkSubnetPool", resourceCulture);
            }
        }
        
        public static string AddBulkSubscribers {
            get {
                return ResourceManager.GetString("AddBulkSubscribers", resourceCulture);
            }
        }
        
        public static string AddCampaign {
            get {
                return ResourceManager.GetString("AddCampaign", resourceCulture);
            }
        }
        
        public static string AddCert {
            get {
                return ResourceManager.GetString("AddCert", resourceCulture);
            }
        }
        
        public static string AddCertificate {
            get {
                return ResourceManager.GetString("AddCertificate", resourceCulture);
            }
        }
        
        public static string AddChannel {
            get {
                return ResourceManager.GetString("AddChannel", resourceCulture);
            }
        }
        
        public static string Addcondition {
            get {
                return ResourceManager.GetString("Addcondition", resourceCulture);
            }
        }
        
        public static string AddCoupon {
            get {
                return ResourceManager.GetString("AddCoupon", resourceCulture);
            }
        }
        
        public static string AddCSPDistributor {
            get {
                return ResourceManager.GetString("AddCSPDistributor", resourceCulture);
            }
        }
        
        public static string AddCustomerServerMappings {
            get {
                return ResourceManager.GetString("AddCustomerServerMappings", resourceCulture);
            }
        }
        
        public static string AddCustomSkin {
            get {
                return ResourceManager.GetString("AddCustomSkin", resourceCulture);
            }
        }
        
        public static string addDisclaimer {
            get {
                return ResourceManager.GetString("addDisclaimer", resourceCulture);
            }
        }
        
        public static string AddedAsNewMember {
            get {
                return ResourceManager.GetString("AddedAsNewMember", resourceCulture);
            }
        }
        
        public static string AddedBy {
            get {
                return ResourceManager.GetString("AddedBy", resourceCulture);
            }
        }
        
        public static string AddEditKeyProtector {
            get {
                return ResourceManager.GetString("AddEditKeyProtector", resourceCulture);
            }
        }
        
        public static string AddEditPublicIPs {
            get {
                return ResourceManager.GetString("AddEditPublicIPs", resourceCulture);
            }
        }
        
        public static string AddExternalUsers {
            get {
                return ResourceManager.GetString("AddExternalUsers", resourceCulture);
            }
        }
        
        public static string AddFireWallRule {
            get {
                return ResourceManager.GetString("AddFireWallRule", resourceCulture);
            }
        }
        
        public static string AddForwardingRule {
            get {
                return ResourceManager.GetString("AddForwardingRule", resourceCulture);
            }
        }
        
        public static string AddGroup {
            get {
                return ResourceManager.GetString("AddGroup", resourceCulture);
            }
        }
        
        public static string AddGroups {
            get {
                return ResourceManager.GetString("AddGroups", resourceCulture);
            }
        }
        
        public static string AddIMAPAccount {
            get {
                return ResourceManager.GetString("AddIMAPAccount", resourceCulture);
            }
        }
        
        public static string AddIMAPRule {
            get {
                return ResourceManager.GetString("AddIMAPRule", resourceCulture);
            }
        }
        
        public static string AddInternalUsers {
            get {
                return ResourceManager.GetString("AddInternalUsers", resourceCulture);
            }
        }
        
        public static string AddISO {
            get {
                return ResourceManager.GetString("AddISO", resourceCulture);
            }
        }
        
        public static string AddItemToBatch {
            get {
                return ResourceManager.GetString("AddItemToBatch", resourceCulture);
            }
        }
        
        public static string AdditionalDisks {
            get {
                return ResourceManager.GetString("AdditionalDisks", resourceCulture);
            }
        }
        
        public static string AdditionalInformation {
            get {
                return ResourceManager.GetString("AdditionalInformation", resourceCulture);
            }
        }
        
        public static string AdditionalLogin {
            get {
                return ResourceManager.GetString("AdditionalLogin", resourceCulture);
            }
        }
        
        public static string AdditionalSANPrice {
            get {
                return ResourceManager.GetString("AdditionalSANPrice", resourceCulture);
            }
        }
        
        public static string AdditionalTerms {
            get {
                return ResourceManager.GetString("AdditionalTerms", resourceCulture);
            }
        }
        
        public static string AddKeyProtector {
            get {
                return ResourceManager.GetString("AddKeyProtector", resourceCulture);
            }
        }
        
        public static string AddLicenseAssignments {
            get {
                return ResourceManager.GetString("AddLicenseAssignments", resourceCulture);
            }
        }
        
        public static string AddLinkedUser {
            get {
                return ResourceManager.GetString("AddLinkedUser", resourceCulture);
            }
        }
        
        public static string AddListMembers {
            get {
                return ResourceManager.GetString("AddListMembers", resourceCulture);
            }
        }
        
        public static string AddMailboxDatabaseCopy {
            get {
                return ResourceManager.GetString("AddMailboxDatabaseCopy", resourceCulture);
            }
        }
        
        public static string AddMailUser {
            get {
                return ResourceManager.GetString("AddMailUser", resourceCulture);
            }
        }
        
        public static string AddMore {
            get {
                return ResourceManager.GetString("AddMore", resourceCulture);
            }
        }
        
        public static string AddMoreView {
            get {
                return ResourceManager.GetString("AddMoreView", resourceCulture);
            }
        }
        
        public static string AddNamingPolicy {
            get {
                return ResourceManager.GetString("AddNamingPolicy", resourceCulture);
            }
        }
        
        public static string AddNATSetting {
            get {
                return ResourceManager.GetString("AddNATSetting", resourceCulture);
            }
        }
        
        public static string AddNATSettings {
            get {
                return ResourceManager.GetString("AddNATSettings", resourceCulture);
            }
        }
        
        public static string AddNewAction {
            get {
                return ResourceManager.GetString("AddNewAction", resourceCulture);
            }
        }
        
        public static string AddNewBatch {
            get {
                return ResourceManager.GetString("AddNewBatch", resourceCulture);
            }
        }
        
        public static string AddNewCondition {
            get {
                return ResourceManager.GetString("AddNewCondition", resourceCulture);
            }
        }
        
        public static string AddNewEndpoint {
            get {
                return ResourceManager.GetString("AddNewEndpoint", resourceCulture);
            }
        }
        
        public static string AddNewException {
            get {
                return ResourceManager.GetString("AddNewException", resourceCulture);
            }
        }
        
        public static string AddNewMailUser {
            get {
                return ResourceManager.GetString("AddNewMailUser", resourceCulture);
            }
        }
        
        public static string AddNewMandate {
            get {
                return ResourceManager.GetString("AddNewMandate", resourceCulture);
            }
        }
        
        public static string AddNewPolicy {
            get {
                return ResourceManager.GetString("AddNewPolicy", resourceCulture);
            }
        }
        
        public static string AddNewPrefix {
            get {
                return ResourceManager.GetString("AddNewPrefix", resourceCulture);
            }
        }
        
        public static string AddNewSuffix {
            get {
                return ResourceManager.GetString("AddNewSuffix", resourceCulture);
            }
        }
        
        public static string AddNewTag {
            get {
                return ResourceManager.GetString("AddNewTag", resourceCulture);
            }
        }
        
        public static string AddNewTenant {
            get {
                return ResourceManager.GetString("AddNewTenant", resourceCulture);
            }
        }
        
        public static string AddNextCycleInProratedBill {
            get {
                return ResourceManager.GetString("AddNextCycleInProratedBill", resourceCulture);
            }
        }
        
        public static string AddO365User {
            get {
                return ResourceManager.GetString("AddO365User", resourceCulture);
            }
        }
        
        public static string AddOffersPriceListing {
            get {
                return ResourceManager.GetString("AddOffersPriceListing", resourceCulture);
            }
        }
        
        public static string AddOnOfferImportPreReqMissingError {
            get {
                return ResourceManager.GetString("AddOnOfferImportPreReqMissingError", resourceCulture);
            }
        }
        
        public static string AddonQuantity {
            get {
                return ResourceManager.GetString("AddonQuantity", resourceCulture);
            }
        }
        
        public static string AddonS {
            get {
                return ResourceManager.GetString("AddonS", resourceCulture);
            }
        }
        
        public static string AddOnsUsage {
            get {
                return ResourceManager.GetString("AddOnsUsage", resourceCulture);
            }
        }
        
        public static string AddOrganization {
            get {
                return ResourceManager.GetString("AddOrganization", resourceCulture);
            }
        }
        
        public static string AddOWAPolicyAllowed {
            get {
                return ResourceManager.GetString("AddOWAPolicyAllowed", resourceCulture);
            }
        }
        
        public static string AddPermission {
            get {
                return ResourceManager.GetString("AddPermission", resourceCulture);
            }
        }
        
        public static string AddPolicy {
            get {
                return ResourceManager.GetString("AddPolicy", resourceCulture);
            }
        }
        
        public static string AddPowerBIview {
            get {
                return ResourceManager.GetString("AddPowerBIview", resourceCulture);
            }
        }
        
        public static string AddProdPriceListing {
            get {
                return ResourceManager.GetString("AddProdPriceListing", resourceCulture);
            }
        }
        
        public static string AddProxyAddressError {
            get {
                return ResourceManager.GetString("AddProxyAddressError", resourceCulture);
            }
        }
        
        public static string AddPublicIP {
            get {
                return ResourceManager.GetString("AddPublicIP", resourceCulture);
            }
        }
        
        public static string AddPublicIPs {
            get {
                return ResourceManager.GetString("AddPublicIPs", resourceCulture);
            }
        }
        
        public static string AddRange {
            get {
                return ResourceManager.GetString("AddRange", resourceCulture);
            }
        }
        
        public static string AddRDSServerGroup {
            get {
                return ResourceManager.GetString("AddRDSServerGroup", resourceCulture);
            }
        }
        
        public static string AddRedirectRule {
            get {
                return ResourceManager.GetString("AddRedirectRule", resourceCulture);
            }
        }
        
        public static string AddReplicaServer {
            get {
                return ResourceManager.GetString("AddReplicaServer", resourceCulture);
            }
        }
        
        public static string AddRestriction {
            get {
                return ResourceManager.GetString("AddRestriction", resourceCulture);
            }
        }
        
        public static string AddRoleGroup {
            get {
                return ResourceManager.GetString("AddRoleGroup", resourceCulture);
            }
        }
        
        public static string AddServer {
            get {
                return ResourceManager.GetString("AddServer", resourceCulture);
            }
        }
        
        public static string AddServicePNumber {
            get {
                return ResourceManager.GetString("AddServicePNumber", resourceCulture);
            }
        }
        
        public static string AddSharePointGroup {
            get {
                return ResourceManager.GetString("AddSharePointGroup", resourceCulture);
            }
        }
        
        public static string AddSharePointUser {
            get {
                return ResourceManager.GetString("AddSharePointUser", resourceCulture);
            }
        }
        
        public static string AddSignature {
            get {
                return ResourceManager.GetString("AddSignature", resourceCulture);
            }
        }
        
        public static string AddSIPProvider {
            get {
                return ResourceManager.GetString("AddSIPProvider", resourceCulture);
            }
        }
        
        public static string AddSite {
            get {
                return ResourceManager.GetString("AddSite", resourceCulture);
            }
        }
        
        public static string AddSPGroup {
            get {
                return ResourceManager.GetString("AddSPGroup", resourceCulture);
            }
        }
        
        public static string AddSPSite {
            get {
                return ResourceManager.GetString("AddSPSite", resourceCulture);
            }
        }
        
        public static string AddSPUser {
            get {
                return ResourceManager.GetString("AddSPUser", resourceCulture);
            }
        }
        
        public static string AddSubNetPool {
            get {
                return ResourceManager.GetString("AddSubNetPool", resourceCulture);
            }
        }
        
        public static string AddSubscriber {
            get {
                return ResourceManager.GetString("AddSubscriber", resourceCulture);
            }
        }
        
        public static string AddTeam {
            get {
                return ResourceManager.GetString("AddTeam", resourceCulture);
            }
        }
        
        public static string AddTeamMembers {
            get {
                return ResourceManager.GetString("AddTeamMembers", resourceCulture);
            }
        }
        
        public static string AddTeamOwners {
            get {
                return ResourceManager.GetString("AddTeamOwners", resourceCulture);
            }
        }
        
        public static string AddTenantAdmin {
            get {
                return ResourceManager.GetString("AddTenantAdmin", resourceCulture);
            }
        }
        
        public static string AddToExempted {
            get {
                return ResourceManager.GetString("AddToExempted", resourceCulture);
            }
        }
        
        public static string AddTransportRule {
            get {
                return ResourceManager.GetString("AddTransportRule", resourceCulture);
            }
        }
        
        public static string AddUpdateOrgSetting {
            get {
                return ResourceManager.GetString("AddUpdateOrgSetting", resourceCulture);
            }
        }
        
        public static string AddUser {
            get {
                return ResourceManager.GetString("AddUser", resourceCulture);
            }
        }
        
        public static string AddUserSetting {
            get {
                return ResourceManager.GetString("AddUserSetting", resourceCulture);
            }
        }
        
        public static string AddView {
            get {
                return ResourceManager.GetString("AddView", resourceCulture);
            }
        }
        
        public static string ADFSAuthentication {
            get {
                return ResourceManager.GetString("ADFSAuthentication", resourceCulture);
            }
        }
        
        public static string ADFSRelyingPartyIdentifier {
            get {
                return ResourceManager.GetString("ADFSRelyingPartyIdentifier", resourceCulture);
            }
        }
        
        public static string ADHostingPlans {
            get {
                return ResourceManager.GetString("ADHostingPlans", resourceCulture);
            }
        }
        
        public static string Admin {
            get {
                return ResourceManager.GetString("Admin", resourceCulture);
            }
        }
        
        public static string AdminAccount {
            get {
                return ResourceManager.GetString("AdminAccount", resourceCulture);
            }
        }
        
        public static string AdminAndDelegate {
            get {
                return ResourceManager.GetString("AdminAndDelegate", resourceCulture);
            }
        }
        
        public static string AdminAuditLogEnabled {
            get {
                return ResourceManager.GetString("AdminAuditLogEnabled", resourceCulture);
            }
        }
        
        public static string AdminAuditLogManagementAllowed {
            get {
                return ResourceManager.GetString("AdminAuditLogManagementAllowed", resourceCulture);
            }
        }
        
        public static string AdminContactId {
            get {
                return ResourceManager.GetString("AdminContactId", resourceCulture);
            }
        }
        
        public static string Administrator {
            get {
                return ResourceManager.GetString("Administrator", resourceCulture);
            }
        }
        
        public static string Administrators {
            get {
                return ResourceManager.GetString("Administrators", resourceCulture);
            }
        }
        
        public static string AdminPanel {
            get {
                return ResourceManager.GetString("AdminPanel", resourceCulture);
            }
        }
        
        public static string ADProduct {
            get {
                return ResourceManager.GetString("ADProduct", resourceCulture);
            }
        }
        
        public static string ADProfile {
            get {
                return ResourceManager.GetString("ADProfile", resourceCulture);
            }
        }
        
        public static string ADServiceENabled {
            get {
                return ResourceManager.GetString("ADServiceENabled", resourceCulture);
            }
        }
        
        public static string ADSetup {
            get {
                return ResourceManager.GetString("ADSetup", resourceCulture);
            }
        }
        
        public static string ADSite {
            get {
                return ResourceManager.GetString("ADSite", resourceCulture);
            }
        }
        
        public static string ADSyncEnabledOnly {
            get {
                return ResourceManager.GetString("ADSyncEnabledOnly", resourceCulture);
            }
        }
        
        public static string ADSyncEnabledUsers {
            get {
                return ResourceManager.GetString("ADSyncEnabledUsers", resourceCulture);
            }
        }
        
        public static string ADUsageReports {
            get {
                return ResourceManager.GetString("ADUsageReports", resourceCulture);
            }
        }
        
        public static string ADUserChangePassword {
            get {
                return ResourceManager.GetString("ADUserChangePassword", resourceCulture);
            }
        }
        
        public static string ADUserID {
            get {
                return ResourceManager.GetString("ADUserID", resourceCulture);
            }
        }
        
        public static string ADUserIsDisabled {
            get {
                return ResourceManager.GetString("ADUserIsDisabled", resourceCulture);
            }
        }
        
        public static string ADUserPassword {
            get {
                return ResourceManager.GetString("ADUserPassword", resourceCulture);
            }
        }
        
        public static string ADUserPasswordExpiryAlert {
            get {
                return ResourceManager.GetString("ADUserPasswordExpiryAlert", resourceCulture);
            }
        }
        
        public static string ADUsers {
            get {
                return ResourceManager.GetString("ADUsers", resourceCulture);
            }
        }
        
        public static string AdvancedLogging {
            get {
                return ResourceManager.GetString("AdvancedLogging", resourceCulture);
            }
        }
        
        public static string AdvancedManagement {
            get {
                return ResourceManager.GetString("AdvancedManagement", resourceCulture);
            }
        }
        
        public static string AdvancedSearch {
            get {
                return ResourceManager.GetString("AdvancedSearch", resourceCulture);
            }
        }
        
        public static string AffiliationChanged {
            get {
                return ResourceManager.GetString("AffiliationChanged", resourceCulture);
            }
        }
        
        public static string After10Days {
            get {
                return ResourceManager.GetString("After10Days", resourceCulture);
            }
        }
        
        public static string After15Days {
            get {
                return ResourceManager.GetString("After15Days", resourceCulture);
            }
        }
        
        public static string After1Day {
            get {
                return ResourceManager.GetString("After1Day", resourceCulture);
            }
        }
        
        public static string After30Days {
            get {
                return ResourceManager.GetString("After30Days", resourceCulture);
            }
        }
        
        public static string After7Days {
            get {
                return ResourceManager.GetString("After7Days", resourceCulture);
            }
        }
        
        public static string Agreement {
            get {
                return ResourceManager.GetString("Agreement", resourceCulture);
            }
        }
        
        public static string AGReplicaDeleteNotice {
            get {
                return ResourceManager.GetString("AGReplicaDeleteNotice", resourceCulture);
            }
        }
        
        public static string AGReplicaNotice {
            get {
                return ResourceManager.GetString("AGReplicaNotice", resourceCulture);
            }
        }
        
        public static string AlertModules {
            get {
                return ResourceManager.GetString("AlertModules", resourceCulture);
            }
        }
        
        public static string AlertText1 {
            get {
                return ResourceManager.GetString("AlertText1", resourceCulture);
            }
        }
        
        public static string AlertText2 {
            get {
                return ResourceManager.GetString("AlertText2", resourceCulture);
            }
        }
        
        public static string AlertText3 {
            get {
                return ResourceManager.GetString("AlertText3", resourceCulture);
            }
        }
        
        public static string AlertText4 {
            get {
                return ResourceManager.GetString("AlertText4", resourceCulture);
            }
        }
        
        public static string Alias {
            get {
                return ResourceManager.GetString("Alias", resourceCulture);
            }
        }
        
        public static string AliasDetail {
            get {
                return ResourceManager.GetString("AliasDetail", resourceCulture);
            }
        }
        
        public static string Aliases {
            get {
                return ResourceManager.GetString("Aliases", resourceCulture);
            }
        }
        
        public static string AliasName {
            get {
                return ResourceManager.GetString("AliasName", resourceCulture);
            }
        }
        
        public static string AliasRequired {
            get {
                return ResourceManager.GetString("AliasRequired", resourceCulture);
            }
        }
        
        public static string AllAddressLists {
            get {
                return ResourceManager.GetString("AllAddressLists", resourceCulture);
            }
        }
        
        public static string AllDatabases {
            get {
                return ResourceManager.GetString("AllDatabases", resourceCulture);
            }
        }
        
        public static string AllDataCenters {
            get {
                return ResourceManager.GetString("AllDataCenters", resourceCulture);
            }
        }
        
        public static string AllEventGroups {
            get {
                return ResourceManager.GetString("AllEventGroups", resourceCulture);
            }
        }
        
        public static string AllEvents {
            get {
                return ResourceManager.GetString("AllEvents", resourceCulture);
            }
        }
        
        public static string AllGroups {
            get {
                return ResourceManager.GetString("AllGroups", resourceCulture);
            }
        }
        
        public static string AllLevels {
            get {
                return ResourceManager.GetString("AllLevels", resourceCulture);
            }
        }
        
        public static string AllMailboxes {
            get {
                return ResourceManager.GetString("AllMailboxes", resourceCulture);
            }
        }
        
        public static string AllNonOwners {
            get {
                return ResourceManager.GetString("AllNonOwners", resourceCulture);
            }
        }
        
        public static string Allocated {
            get {
                return ResourceManager.GetString("Allocated", resourceCulture);
            }
        }
        
        public static string AllocatedDataFileSizeMB {
            get {
                return ResourceManager.GetString("AllocatedDataFileSizeMB", resourceCulture);
            }
        }
        
        public static string AllocatedLogFileSizeMB {
            get {
                return ResourceManager.GetString("AllocatedLogFileSizeMB", resourceCulture);
            }
        }
        
        public static string AllocatedSizeInMB {
            get {
                return ResourceManager.GetString("AllocatedSizeInMB", resourceCulture);
            }
        }
        
        public static string AllocatedStorageInMB {
            get {
                return ResourceManager.GetString("AllocatedStorageInMB", resourceCulture);
            }
        }
        
        public static string AllocatedToCustomers {
            get {
                return ResourceManager.GetString("AllocatedToCustomers", resourceCulture);
            }
        }
        
        public static string AllOptions {
            get {
                return ResourceManager.GetString("AllOptions", resourceCulture);
            }
        }
        
        public static string AllowAdminToChangeReqAuthDL {
            get {
                return ResourceManager.GetString("AllowAdminToChangeReqAuthDL", resourceCulture);
            }
        }
        
        public static string AllowAllKnownDomains {
            get {
                return ResourceManager.GetString("AllowAllKnownDomains", resourceCulture);
            }
        }
        
        public static string AllowAutoCancel {
            get {
                return ResourceManager.GetString("AllowAutoCancel", resourceCulture);
            }
        }
        
        public static string AllowAutoSQProcessing {
            get {
                return ResourceManager.GetString("AllowAutoSQProcessing", resourceCulture);
            }
        }
        
        public static string AllowCalenderPermissionsView {
            get {
                return ResourceManager.GetString("AllowCalenderPermissionsView", resourceCulture);
            }
        }
        
        public static string AllowChangingMailboxType {
            get {
                return ResourceManager.GetString("AllowChangingMailboxType", resourceCulture);
            }
        }
        
        public static string AllowConflictingMeetingRequests {
            get {
                return ResourceManager.GetString("AllowConflictingMeetingRequests", resourceCulture);
            }
        }
        
        public static string AllowCPUNMemoryView {
            get {
                return ResourceManager.GetString("AllowCPUNMemoryView", resourceCulture);
            }
        }
        
        public static string AllowCreateProfileFromStore {
            get {
                return ResourceManager.GetString("AllowCreateProfileFromStore", resourceCulture);
            }
        }
        
        public static string AllowCRMBUAdd {
            get {
                return ResourceManager.GetString("AllowCRMBUAdd", resourceCulture);
            }
        }
        
        public static string AllowCRMBUEdit {
            get {
                return ResourceManager.GetString("AllowCRMBUEdit", resourceCulture);
            }
        }
        
        public static string AllowCRMBUManage {
            get {
                return ResourceManager.GetString("AllowCRMBUManage", resourceCulture);
            }
        }
        
        public static string AllowCRMBURemove {
            get {
                return ResourceManager.GetString("AllowCRMBURemove", resourceCulture);
            }
        }
        
        public static string AllowCRMManagement {
            get {
                return ResourceManager.GetString("AllowCRMManagement", resourceCulture);
            }
        }
        
        public static string AllowCRMSync {
            get {
                return ResourceManager.GetString("AllowCRMSync", resourceCulture);
            }
        }
        
        public static string AllowCustomerDeletion {
            get {
                return ResourceManager.GetString("AllowCustomerDeletion", resourceCulture);
            }
        }
        
        public static string AllowcustomerstosetSkin {
            get {
                return ResourceManager.GetString("AllowcustomerstosetSkin", resourceCulture);
            }
        }
        
        public static string AllowCustomSettings {
            get {
                return ResourceManager.GetString("AllowCustomSettings", resourceCulture);
            }
        }
        
        public static string AllowDesigner {
            get {
                return ResourceManager.GetString("AllowDesigner", resourceCulture);
            }
        }
        
        public static string AllowedForResellerInterface {
            get {
                return ResourceManager.GetString("AllowedForResellerInterface", resourceCulture);
            }
        }
        
        public static string AllowedLimit {
            get {
                return ResourceManager.GetString("AllowedLimit", resourceCulture);
            }
        }
        
        public static string AllowedMethods {
            get {
                return ResourceManager.GetString("AllowedMethods", resourceCulture);
            }
        }
        
        public static string AllowedPaymentBrands {
            get {
                return ResourceManager.GetString("AllowedPaymentBrands", resourceCulture);
            }
        }
        
        public static string AllowedPhrases {
            get {
                return ResourceManager.GetString("AllowedPhrases", resourceCulture);
            }
        }
        
        public static string AllowemployeestosetSkin {
            get {
                return ResourceManager.GetString("AllowemployeestosetSkin", resourceCulture);
            }
        }
        
        public static string AllowEventLogsView {
            get {
                return ResourceManager.GetString("AllowEventLogsView", resourceCulture);
            }
        }
        
        public static string AllowHypervisorView {
            get {
                return ResourceManager.GetString("AllowHypervisorView", resourceCulture);
            }
        }
        
        public static string AllowInsecureHttp {
            get {
                return ResourceManager.GetString("AllowInsecureHttp", resourceCulture);
            }
        }
        
        public static string AllowInventoryView {
            get {
                return ResourceManager.GetString("AllowInventoryView", resourceCulture);
            }
        }
        
        public static string AllowMailFlowView {
            get {
                return ResourceManager.GetString("AllowMailFlowView", resourceCulture);
            }
        }
        
        public static string AllowManageDedicatedProds {
            get {
                return ResourceManager.GetString("AllowManageDedicatedProds", resourceCulture);
            }
        }
        
        public static string AllowManageDomainNameProds {
            get {
                return ResourceManager.GetString("AllowManageDomainNameProds", resourceCulture);
            }
        }
        
        public static string AllowManageMiscProds {
            get {
                return ResourceManager.GetString("AllowManageMiscProds", resourceCulture);
            }
        }
        
        public static string AllowManageWebConsoleVM {
            get {
                return ResourceManager.GetString("AllowManageWebConsoleVM", resourceCulture);
            }
        }
        
        public static string AllowMonitoringView {
            get {
                return ResourceManager.GetString("AllowMonitoringView", resourceCulture);
            }
        }
        
        public static string AllowO365Management {
            get {
                return ResourceManager.GetString("AllowO365Management", resourceCulture);
            }
        }
        
        public static string AllowOtherReportsView {
            get {
                return ResourceManager.GetString("AllowOtherReportsView", resourceCulture);
            }
        }
        
        public static string AllowPasswordlessAuthManage {
            get {
                return ResourceManager.GetString("AllowPasswordlessAuthManage", resourceCulture);
            }
        }
        
        public static string AllowPaymentByCheque {
            get {
                return ResourceManager.GetString("AllowPaymentByCheque", resourceCulture);
            }
        }
        
        public static string AllowPaymentByDraft {
            get {
                return ResourceManager.GetString("AllowPaymentByDraft", resourceCulture);
            }
        }
        
        public static string AllowPostingToInternalUser {
            get {
                return ResourceManager.GetString("AllowPostingToInternalUser", resourceCulture);
            }
        }
        
        public static string AllowPSTDownload {
            get {
                return ResourceManager.GetString("AllowPSTDownload", resourceCulture);
            }
        }
        
        public static string AllowRefreshTokenAuth {
            get {
                return ResourceManager.GetString("AllowRefreshTokenAuth", resourceCulture);
            }
        }
        
        public static string AllowReportsView {
            get {
                return ResourceManager.GetString("AllowReportsView", resourceCulture);
            }
        }
        
        public static string AllowResellerToChangeReAuthDL {
            get {
                return ResourceManager.GetString("AllowResellerToChangeReAuthDL", resourceCulture);
            }
        }
        
        public static string AllowResellerToProcessSQ {
            get {
                return ResourceManager.GetString("AllowResellerToProcessSQ", resourceCulture);
            }
        }
        
        public static string AllowresellertosetSkin {
            get {
                return ResourceManager.GetString("AllowresellertosetSkin", resourceCulture);
            }
        }
        
        public static string AllowResetHardVM {
            get {
                return ResourceManager.GetString("AllowResetHardVM", resourceCulture);
            }
        }
        
        public static string AllowResetHNVSettingsVM {
            get {
                return ResourceManager.GetString("AllowResetHNVSettingsVM", resourceCulture);
            }
        }
        
        public static string AllowRssFeeds {
            get {
                return ResourceManager.GetString("AllowRssFeeds", resourceCulture);
            }
        }
        
        public static string AllowServerHealthView {
            get {
                return ResourceManager.GetString("AllowServerHealthView", resourceCulture);
            }
        }
        
        public static string AllowServicesView {
            get {
                return ResourceManager.GetString("AllowServicesView", resourceCulture);
            }
        }
        
        public static string AllowShieldUnShieldVM {
            get {
                return ResourceManager.GetString("AllowShieldUnShieldVM", resourceCulture);
            }
        }
        
        public static string AllowShutDownVM {
            get {
                return ResourceManager.GetString("AllowShutDownVM", resourceCulture);
            }
        }
        
        public static string AllowSPFrontEndBbindings {
            get {
                return ResourceManager.GetString("AllowSPFrontEndBbindings", resourceCulture);
            }
        }
        
        public static string AllowSPGroupsAdd {
            get {
                return ResourceManager.GetString("AllowSPGroupsAdd", resourceCulture);
            }
        }
        
        public static string AllowSPGroupsEdit {
            get {
                return ResourceManager.GetString("AllowSPGroupsEdit", resourceCulture);
            }
        }
        
        public static string AllowSPGroupsManage {
            get {
                return ResourceManager.GetString("AllowSPGroupsManage", resourceCulture);
            }
        }
        
        public static string AllowSPGroupsRemove {
            get {
                return ResourceManager.GetString("AllowSPGroupsRemove", resourceCulture);
            }
        }
        
        public static string AllowSPLAReportsView {
            get {
                return ResourceManager.GetString("AllowSPLAReportsView", resourceCulture);
            }
        }
        
        public static string AllowSPManagement {
            get {
                return ResourceManager.GetString("AllowSPManagement", resourceCulture);
            }
        }
        
        public static string AllowSPPermLevelAdd {
            get {
                return ResourceManager.GetString("AllowSPPermLevelAdd", resourceCulture);
            }
        }
        
        public static string AllowSPPermLevelEdit {
            get {
                return ResourceManager.GetString("AllowSPPermLevelEdit", resourceCulture);
            }
        }
        
        public static string AllowSPPermLevelManage {
            get {
                return ResourceManager.GetString("AllowSPPermLevelManage", resourceCulture);
            }
        }
        
        public static string AllowSPPermLevelRemove {
            get {
                return ResourceManager.GetString("AllowSPPermLevelRemove", resourceCulture);
            }
        }
        
        public static string AllowSPPortalEdit {
            get {
                return ResourceManager.GetString("AllowSPPortalEdit", resourceCulture);
            }
        }
        
        public static string AllowStorageView {
            get {
                return ResourceManager.GetString("AllowStorageView", resourceCulture);
            }
        }
        
        public static string AllowSubscriptionsReportView {
            get {
                return ResourceManager.GetString("AllowSubscriptionsReportView", resourceCulture);
            }
        }
        
        public static string AllowSummaryView {
            get {
                return ResourceManager.GetString("AllowSummaryView", resourceCulture);
            }
        }
        
        public static string AllowSuspendResumeVM {
            get {
                return ResourceManager.GetString("AllowSuspendResumeVM", resourceCulture);
            }
        }
        
        public static string Allowtoadddisk {
            get {
                return ResourceManager.GetString("Allowtoadddisk", resourceCulture);
            }
        }
        
        public static string AllowToAddNewO365Contacts {
            get {
                return ResourceManager.GetString("AllowToAddNewO365Contacts", resourceCulture);
            }
        }
    }
}
