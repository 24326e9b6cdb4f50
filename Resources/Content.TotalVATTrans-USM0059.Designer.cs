namespace Resources {
    using System;
    
    
    public partial class Content {
        
        public static string TotalVATTrans {
            get {
                return Content.ResourceManager.GetString("TotalVATTrans", Content.resourceCulture);
            }
        }
        
        public static string Training {
            get {
                return Content.ResourceManager.GetString("Training", Content.resourceCulture);
            }
        }
        
        public static string TransactionAlert {
            get {
                return Content.ResourceManager.GetString("TransactionAlert", Content.resourceCulture);
            }
        }
        
        public static string TransferBackupToCP {
            get {
                return Content.ResourceManager.GetString("TransferBackupToCP", Content.resourceCulture);
            }
        }
        
        public static string TransferCodeManageAllowed {
            get {
                return Content.ResourceManager.GetString("TransferCodeManageAllowed", Content.resourceCulture);
            }
        }
        
        public static string Transparent {
            get {
                return Content.ResourceManager.GetString("Transparent", Content.resourceCulture);
            }
        }
        
        public static string TransportRuleAlreadyExists {
            get {
                return Content.ResourceManager.GetString("TransportRuleAlreadyExists", Content.resourceCulture);
            }
        }
        
        public static string TransportRuleDetail {
            get {
                return Content.ResourceManager.GetString("TransportRuleDetail", Content.resourceCulture);
            }
        }
        
        public static string TransportRules {
            get {
                return Content.ResourceManager.GetString("TransportRules", Content.resourceCulture);
            }
        }
        
        public static string TransportRulesNotice {
            get {
                return Content.ResourceManager.GetString("TransportRulesNotice", Content.resourceCulture);
            }
        }
        
        public static string Tree {
            get {
                return Content.ResourceManager.GetString("Tree", Content.resourceCulture);
            }
        }
        
        public static string TrialStatus {
            get {
                return Content.ResourceManager.GetString("TrialStatus", Content.resourceCulture);
            }
        }
        
        public static string TrialSubscriptions {
            get {
                return Content.ResourceManager.GetString("TrialSubscriptions", Content.resourceCulture);
            }
        }
        
        public static string TriesCountReset {
            get {
                return Content.ResourceManager.GetString("TriesCountReset", Content.resourceCulture);
            }
        }
        
        public static string TrustedIdentityTokenIssuerNameBracketText {
            get {
                return Content.ResourceManager.GetString("TrustedIdentityTokenIssuerNameBracketText", Content.resourceCulture);
            }
        }
        
        public static string TrustIdentityProvider {
            get {
                return Content.ResourceManager.GetString("TrustIdentityProvider", Content.resourceCulture);
            }
        }
        
        public static string TrustIdentityTokenIssuerName {
            get {
                return Content.ResourceManager.GetString("TrustIdentityTokenIssuerName", Content.resourceCulture);
            }
        }
        
        public static string TSGatewayPolicies {
            get {
                return Content.ResourceManager.GetString("TSGatewayPolicies", Content.resourceCulture);
            }
        }
        
        public static string TwilioAPISettings {
            get {
                return Content.ResourceManager.GetString("TwilioAPISettings", Content.resourceCulture);
            }
        }
        
        public static string TwilioAPIUrl {
            get {
                return Content.ResourceManager.GetString("TwilioAPIUrl", Content.resourceCulture);
            }
        }
        
        public static string TwoFAEnabled {
            get {
                return Content.ResourceManager.GetString("TwoFAEnabled", Content.resourceCulture);
            }
        }
        
        public static string twoFASett {
            get {
                return Content.ResourceManager.GetString("twoFASett", Content.resourceCulture);
            }
        }
        
        public static string TwoFASettings {
            get {
                return Content.ResourceManager.GetString("TwoFASettings", Content.resourceCulture);
            }
        }
        
        public static string TwoFATName {
            get {
                return Content.ResourceManager.GetString("TwoFATName", Content.resourceCulture);
            }
        }
        
        public static string TwoMonthsAgo {
            get {
                return Content.ResourceManager.GetString("TwoMonthsAgo", Content.resourceCulture);
            }
        }
        
        public static string TwoSuperAdministratorRoleCompliance {
            get {
                return Content.ResourceManager.GetString("TwoSuperAdministratorRoleCompliance", Content.resourceCulture);
            }
        }
        
        public static string TxtRecord {
            get {
                return Content.ResourceManager.GetString("TxtRecord", Content.resourceCulture);
            }
        }
        
        public static string Type {
            get {
                return Content.ResourceManager.GetString("Type", Content.resourceCulture);
            }
        }
        
        public static string TypeAndPressEnterToSearch {
            get {
                return Content.ResourceManager.GetString("TypeAndPressEnterToSearch", Content.resourceCulture);
            }
        }
        
        public static string TypeOfPayment {
            get {
                return Content.ResourceManager.GetString("TypeOfPayment", Content.resourceCulture);
            }
        }
        
        public static string TypeRequired {
            get {
                return Content.ResourceManager.GetString("TypeRequired", Content.resourceCulture);
            }
        }
        
        public static string TypeToSearch {
            get {
                return Content.ResourceManager.GetString("TypeToSearch", Content.resourceCulture);
            }
        }
        
        public static string UMP001 {
            get {
                return Content.ResourceManager.GetString("UMP001", Content.resourceCulture);
            }
        }
        
        public static string Un_Assign {
            get {
                return Content.ResourceManager.GetString("Un_Assign", Content.resourceCulture);
            }
        }
        
        public static string Un_group {
            get {
                return Content.ResourceManager.GetString("Un-group", Content.resourceCulture);
            }
        }
        
        public static string UnableToValidate {
            get {
                return Content.ResourceManager.GetString("UnableToValidate", Content.resourceCulture);
            }
        }
        
        public static string UnAssign {
            get {
                return Content.ResourceManager.GetString("UnAssign", Content.resourceCulture);
            }
        }
        
        public static string UnassignNumberConfirmation {
            get {
                return Content.ResourceManager.GetString("UnassignNumberConfirmation", Content.resourceCulture);
            }
        }
        
        public static string UNCAccessOnPrivateComputersEnabled {
            get {
                return Content.ResourceManager.GetString("UNCAccessOnPrivateComputersEnabled", Content.resourceCulture);
            }
        }
        
        public static string UNCAccessOnPublicComputersEnabled {
            get {
                return Content.ResourceManager.GetString("UNCAccessOnPublicComputersEnabled", Content.resourceCulture);
            }
        }
        
        public static string UNCPathForPSTDownload {
            get {
                return Content.ResourceManager.GetString("UNCPathForPSTDownload", Content.resourceCulture);
            }
        }
        
        public static string Undeclared {
            get {
                return Content.ResourceManager.GetString("Undeclared", Content.resourceCulture);
            }
        }
        
        public static string UnifiedGroups {
            get {
                return Content.ResourceManager.GetString("UnifiedGroups", Content.resourceCulture);
            }
        }
        
        public static string UnifiedIntellectualProperties {
            get {
                return Content.ResourceManager.GetString("UnifiedIntellectualProperties", Content.resourceCulture);
            }
        }
        
        public static string UniqueEmailForPleskClients {
            get {
                return Content.ResourceManager.GetString("UniqueEmailForPleskClients", Content.resourceCulture);
            }
        }
        
        public static string UniqueForEachSiteCollection {
            get {
                return Content.ResourceManager.GetString("UniqueForEachSiteCollection", Content.resourceCulture);
            }
        }
        
        public static string UniqueSGNames {
            get {
                return Content.ResourceManager.GetString("UniqueSGNames", Content.resourceCulture);
            }
        }
        
        public static string Universal {
            get {
                return Content.ResourceManager.GetString("Universal", Content.resourceCulture);
            }
        }
        
        public static string UnLicensed {
            get {
                return Content.ResourceManager.GetString("UnLicensed", Content.resourceCulture);
            }
        }
        
        public static string Unlimited {
            get {
                return Content.ResourceManager.GetString("Unlimited", Content.resourceCulture);
            }
        }
        
        public static string UnlockAccount {
            get {
                return Content.ResourceManager.GetString("UnlockAccount", Content.resourceCulture);
            }
        }
        
        public static string UnlockAccountAllowed {
            get {
                return Content.ResourceManager.GetString("UnlockAccountAllowed", Content.resourceCulture);
            }
        }
        
        public static string UnlockDetail {
            get {
                return Content.ResourceManager.GetString("UnlockDetail", Content.resourceCulture);
            }
        }
        
        public static string UnlockPIN {
            get {
                return Content.ResourceManager.GetString("UnlockPIN", Content.resourceCulture);
            }
        }
        
        public static string Unreachable {
            get {
                return Content.ResourceManager.GetString("Unreachable", Content.resourceCulture);
            }
        }
        
        public static string UnSelect {
            get {
                return Content.ResourceManager.GetString("UnSelect", Content.resourceCulture);
            }
        }
        
        public static string Unshield {
            get {
                return Content.ResourceManager.GetString("Unshield", Content.resourceCulture);
            }
        }
        
        public static string UnshieldConfirmMsg {
            get {
                return Content.ResourceManager.GetString("UnshieldConfirmMsg", Content.resourceCulture);
            }
        }
        
        public static string Unspecified {
            get {
                return Content.ResourceManager.GetString("Unspecified", Content.resourceCulture);
            }
        }
        
        public static string Unsubscribed {
            get {
                return Content.ResourceManager.GetString("Unsubscribed", Content.resourceCulture);
            }
        }
        
        public static string UntillAnAdministrationManuallyUnlock {
            get {
                return Content.ResourceManager.GetString("UntillAnAdministrationManuallyUnlock", Content.resourceCulture);
            }
        }
        
        public static string Update {
            get {
                return Content.ResourceManager.GetString("Update", Content.resourceCulture);
            }
        }
        
        public static string Update_Members_Using_CSV {
            get {
                return Content.ResourceManager.GetString("Update_Members_Using_CSV", Content.resourceCulture);
            }
        }
        
        public static string updateADUserLogonHours {
            get {
                return Content.ResourceManager.GetString("updateADUserLogonHours", Content.resourceCulture);
            }
        }
        
        public static string UpdateAlternateEmailAll {
            get {
                return Content.ResourceManager.GetString("UpdateAlternateEmailAll", Content.resourceCulture);
            }
        }
        
        public static string UpdateChannel {
            get {
                return Content.ResourceManager.GetString("UpdateChannel", Content.resourceCulture);
            }
        }
        
        public static string UpdateExistDNSZone {
            get {
                return Content.ResourceManager.GetString("UpdateExistDNSZone", Content.resourceCulture);
            }
        }
        
        public static string UpdateExistingPackages {
            get {
                return Content.ResourceManager.GetString("UpdateExistingPackages", Content.resourceCulture);
            }
        }
        
        public static string UpdateExistingSGNaming {
            get {
                return Content.ResourceManager.GetString("UpdateExistingSGNaming", Content.resourceCulture);
            }
        }
        
        public static string UpdateExistingUsers {
            get {
                return Content.ResourceManager.GetString("UpdateExistingUsers", Content.resourceCulture);
            }
        }
        
        public static string UpdateExtension {
            get {
                return Content.ResourceManager.GetString("UpdateExtension", Content.resourceCulture);
            }
        }
        
        public static string UpdateExternalUsers {
            get {
                return Content.ResourceManager.GetString("UpdateExternalUsers", Content.resourceCulture);
            }
        }
        
        public static string UpdateGroups {
            get {
                return Content.ResourceManager.GetString("UpdateGroups", Content.resourceCulture);
            }
        }
        
        public static string UpdateHidefromAddressList {
            get {
                return Content.ResourceManager.GetString("UpdateHidefromAddressList", Content.resourceCulture);
            }
        }
        
        public static string UpdateInternalUsers {
            get {
                return Content.ResourceManager.GetString("UpdateInternalUsers", Content.resourceCulture);
            }
        }
        
        public static string UpdateInterval {
            get {
                return Content.ResourceManager.GetString("UpdateInterval", Content.resourceCulture);
            }
        }
        
        public static string UpdateJournaling {
            get {
                return Content.ResourceManager.GetString("UpdateJournaling", Content.resourceCulture);
            }
        }
        
        public static string UpdateLoginStatus {
            get {
                return Content.ResourceManager.GetString("UpdateLoginStatus", Content.resourceCulture);
            }
        }
        
        public static string UpdateMailboxDatabaseCopy {
            get {
                return Content.ResourceManager.GetString("UpdateMailboxDatabaseCopy", Content.resourceCulture);
            }
        }
        
        public static string Updatemailboxtemplate {
            get {
                return Content.ResourceManager.GetString("Updatemailboxtemplate", Content.resourceCulture);
            }
        }
        
        public static string UpdateMembersUsingCSV {
            get {
                return Content.ResourceManager.GetString("UpdateMembersUsingCSV", Content.resourceCulture);
            }
        }
        
        public static string UpdateMembersUsingCSVActionText {
            get {
                return Content.ResourceManager.GetString("UpdateMembersUsingCSVActionText", Content.resourceCulture);
            }
        }
        
        public static string UpdateNow {
            get {
                return Content.ResourceManager.GetString("UpdateNow", Content.resourceCulture);
            }
        }
        
        public static string UpdatePassword {
            get {
                return Content.ResourceManager.GetString("UpdatePassword", Content.resourceCulture);
            }
        }
        
        public static string UpdatePasswordIfUserExists {
            get {
                return Content.ResourceManager.GetString("UpdatePasswordIfUserExists", Content.resourceCulture);
            }
        }
        
        public static string updatePriceOfExistingPackages {
            get {
                return Content.ResourceManager.GetString("updatePriceOfExistingPackages", Content.resourceCulture);
            }
        }
        
        public static string UpdateProfileAllowed {
            get {
                return Content.ResourceManager.GetString("UpdateProfileAllowed", Content.resourceCulture);
            }
        }
        
        public static string UpdateReceiptSettingAllowed {
            get {
                return Content.ResourceManager.GetString("UpdateReceiptSettingAllowed", Content.resourceCulture);
            }
        }
        
        public static string UpdateRoom {
            get {
                return Content.ResourceManager.GetString("UpdateRoom", Content.resourceCulture);
            }
        }
        
        public static string UpdateSentItem {
            get {
                return Content.ResourceManager.GetString("UpdateSentItem", Content.resourceCulture);
            }
        }
        
        public static string UpdateSPGroup {
            get {
                return Content.ResourceManager.GetString("UpdateSPGroup", Content.resourceCulture);
            }
        }
        
        public static string UpdateSPSite {
            get {
                return Content.ResourceManager.GetString("UpdateSPSite", Content.resourceCulture);
            }
        }
        
        public static string UpdateSPUser {
            get {
                return Content.ResourceManager.GetString("UpdateSPUser", Content.resourceCulture);
            }
        }
        
        public static string UpdateTeam {
            get {
                return Content.ResourceManager.GetString("UpdateTeam", Content.resourceCulture);
            }
        }
        
        public static string UpdateTeamMembers {
            get {
                return Content.ResourceManager.GetString("UpdateTeamMembers", Content.resourceCulture);
            }
        }
        
        public static string UpdateTeamOwners {
            get {
                return Content.ResourceManager.GetString("UpdateTeamOwners", Content.resourceCulture);
            }
        }
        
        public static string UpdateUPN {
            get {
                return Content.ResourceManager.GetString("UpdateUPN", Content.resourceCulture);
            }
        }
        
        public static string UpdateUsers {
            get {
                return Content.ResourceManager.GetString("UpdateUsers", Content.resourceCulture);
            }
        }
        
        public static string UpdateView {
            get {
                return Content.ResourceManager.GetString("UpdateView", Content.resourceCulture);
            }
        }
        
        public static string UpdateWildRuleWhenHostBlank {
            get {
                return Content.ResourceManager.GetString("UpdateWildRuleWhenHostBlank", Content.resourceCulture);
            }
        }
        
        public static string UpdateWorkflow {
            get {
                return Content.ResourceManager.GetString("UpdateWorkflow", Content.resourceCulture);
            }
        }
        
        public static string UploadCSVOneDLInLine {
            get {
                return Content.ResourceManager.GetString("UploadCSVOneDLInLine", Content.resourceCulture);
            }
        }
        
        public static string UploadCSVOneDomainInLine {
            get {
                return Content.ResourceManager.GetString("UploadCSVOneDomainInLine", Content.resourceCulture);
            }
        }
        
        public static string UploadCSVOneMailboxInLine {
            get {
                return Content.ResourceManager.GetString("UploadCSVOneMailboxInLine", Content.resourceCulture);
            }
        }
        
        public static string UploadCSVOneUserInLine {
            get {
                return Content.ResourceManager.GetString("UploadCSVOneUserInLine", Content.resourceCulture);
            }
        }
        
        public static string UploadFile {
            get {
                return Content.ResourceManager.GetString("UploadFile", Content.resourceCulture);
            }
        }
        
        public static string UploadImage {
            get {
                return Content.ResourceManager.GetString("UploadImage", Content.resourceCulture);
            }
        }
        
        public static string UploadLogo {
            get {
                return Content.ResourceManager.GetString("UploadLogo", Content.resourceCulture);
            }
        }
        
        public static string UPNAlreadyExists {
            get {
                return Content.ResourceManager.GetString("UPNAlreadyExists", Content.resourceCulture);
            }
        }
        
        public static string UPNExistsForGroup {
            get {
                return Content.ResourceManager.GetString("UPNExistsForGroup", Content.resourceCulture);
            }
        }
        
        public static string UPNFirst {
            get {
                return Content.ResourceManager.GetString("UPNFirst", Content.resourceCulture);
            }
        }
        
        public static string UPNorEmail {
            get {
                return Content.ResourceManager.GetString("UPNorEmail", Content.resourceCulture);
            }
        }
        
        public static string UPNRequired {
            get {
                return Content.ResourceManager.GetString("UPNRequired", Content.resourceCulture);
            }
        }
        
        public static string Url {
            get {
                return Content.ResourceManager.GetString("Url", Content.resourceCulture);
            }
        }
        
        public static string URLIPs {
            get {
                return Content.ResourceManager.GetString("URLIPs", Content.resourceCulture);
            }
        }
        
        public static string URLIPsHint {
            get {
                return Content.ResourceManager.GetString("URLIPsHint", Content.resourceCulture);
            }
        }
        
        public static string URLPorts {
            get {
                return Content.ResourceManager.GetString("URLPorts", Content.resourceCulture);
            }
        }
        
        public static string URLPortsHint {
            get {
                return Content.ResourceManager.GetString("URLPortsHint", Content.resourceCulture);
            }
        }
        
        public static string URLTableIPs {
            get {
                return Content.ResourceManager.GetString("URLTableIPs", Content.resourceCulture);
            }
        }
        
        public static string URLTableIPsHint {
            get {
                return Content.ResourceManager.GetString("URLTableIPsHint", Content.resourceCulture);
            }
        }
        
        public static string URLTablePorts {
            get {
                return Content.ResourceManager.GetString("URLTablePorts", Content.resourceCulture);
            }
        }
        
        public static string URLTablePortsHint {
            get {
                return Content.ResourceManager.GetString("URLTablePortsHint", Content.resourceCulture);
            }
        }
        
        public static string Usagebasedbillingenabled {
            get {
                return Content.ResourceManager.GetString("Usagebasedbillingenabled", Content.resourceCulture);
            }
        }
        
        public static string UsageGraphLagendX {
            get {
                return Content.ResourceManager.GetString("UsageGraphLagendX", Content.resourceCulture);
            }
        }
        
        public static string UsageGraphLagendY {
            get {
                return Content.ResourceManager.GetString("UsageGraphLagendY", Content.resourceCulture);
            }
        }
        
        public static string UsageHistory {
            get {
                return Content.ResourceManager.GetString("UsageHistory", Content.resourceCulture);
            }
        }
        
        public static string UsageLocation {
            get {
                return Content.ResourceManager.GetString("UsageLocation", Content.resourceCulture);
            }
        }
        
        public static string UseCommonDomain {
            get {
                return Content.ResourceManager.GetString("UseCommonDomain", Content.resourceCulture);
            }
        }
        
        public static string UseCount {
            get {
                return Content.ResourceManager.GetString("UseCount", Content.resourceCulture);
            }
        }
        
        public static string UsedFor {
            get {
                return Content.ResourceManager.GetString("UsedFor", Content.resourceCulture);
            }
        }
        
        public static string UseDKRegistryNS {
            get {
                return Content.ResourceManager.GetString("UseDKRegistryNS", Content.resourceCulture);
            }
        }
        
        public static string UsedStorageInMB {
            get {
                return Content.ResourceManager.GetString("UsedStorageInMB", Content.resourceCulture);
            }
        }
        
        public static string UsedToDisplayCallRecord {
            get {
                return Content.ResourceManager.GetString("UsedToDisplayCallRecord", Content.resourceCulture);
            }
        }
        
        public static string UseExt {
            get {
                return Content.ResourceManager.GetString("UseExt", Content.resourceCulture);
            }
        }
        
        public static string UseFor {
            get {
                return Content.ResourceManager.GetString("UseFor", Content.resourceCulture);
            }
        }
        
        public static string UsefulLinks {
            get {
                return Content.ResourceManager.GetString("UsefulLinks", Content.resourceCulture);
            }
        }
        
        public static string UsePhone {
            get {
                return Content.ResourceManager.GetString("UsePhone", Content.resourceCulture);
            }
        }
        
        public static string UseProviderFrom {
            get {
                return Content.ResourceManager.GetString("UseProviderFrom", Content.resourceCulture);
            }
        }
        
        public static string User {
            get {
                return Content.ResourceManager.GetString("User", Content.resourceCulture);
            }
        }
        
        public static string UserAccessMode {
            get {
                return Content.ResourceManager.GetString("UserAccessMode", Content.resourceCulture);
            }
        }
        
        public static string UserAlias {
            get {
                return Content.ResourceManager.GetString("UserAlias", Content.resourceCulture);
            }
        }
        
        public static string UserAliasAtDomain {
            get {
                return Content.ResourceManager.GetString("UserAliasAtDomain", Content.resourceCulture);
            }
        }
        
        public static string UserAliasAtDomainNotice {
            get {
                return Content.ResourceManager.GetString("UserAliasAtDomainNotice", Content.resourceCulture);
            }
        }
        
        public static string UserAliasNotice {
            get {
                return Content.ResourceManager.GetString("UserAliasNotice", Content.resourceCulture);
            }
        }
        
        public static string UserAlreadyPresentInSite {
            get {
                return Content.ResourceManager.GetString("UserAlreadyPresentInSite", Content.resourceCulture);
            }
        }
        
        public static string UserCantChangePassword {
            get {
                return Content.ResourceManager.GetString("UserCantChangePassword", Content.resourceCulture);
            }
        }
        
        public static string UserCount {
            get {
                return Content.ResourceManager.GetString("UserCount", Content.resourceCulture);
            }
        }
        
        public static string UserDetails {
            get {
                return Content.ResourceManager.GetString("UserDetails", Content.resourceCulture);
            }
        }
        
        public static string UserDoesnotHaveTeam {
            get {
                return Content.ResourceManager.GetString("UserDoesnotHaveTeam", Content.resourceCulture);
            }
        }
        
        public static string UserEditPasswordNote {
            get {
                return Content.ResourceManager.GetString("UserEditPasswordNote", Content.resourceCulture);
            }
        }
        
        public static string UseRegistrarSettings {
            get {
                return Content.ResourceManager.GetString("UseRegistrarSettings", Content.resourceCulture);
            }
        }
        
        public static string UserExperience {
            get {
                return Content.ResourceManager.GetString("UserExperience", Content.resourceCulture);
            }
        }
        
        public static string userFolderStructure {
            get {
                return Content.ResourceManager.GetString("userFolderStructure", Content.resourceCulture);
            }
        }
        
        public static string userFolderStructureNotice {
            get {
                return Content.ResourceManager.GetString("userFolderStructureNotice", Content.resourceCulture);
            }
        }
        
        public static string UserMailboxCantBeConverted {
            get {
                return Content.ResourceManager.GetString("UserMailboxCantBeConverted", Content.resourceCulture);
            }
        }
        
        public static string UserMailBoxes {
            get {
                return Content.ResourceManager.GetString("UserMailBoxes", Content.resourceCulture);
            }
        }
        
        public static string UserMandatory {
            get {
                return Content.ResourceManager.GetString("UserMandatory", Content.resourceCulture);
            }
        }
        
        public static string UserMemberOf {
            get {
                return Content.ResourceManager.GetString("UserMemberOf", Content.resourceCulture);
            }
        }
        
        public static string UserMemberOfParameters {
            get {
                return Content.ResourceManager.GetString("UserMemberOfParameters", Content.resourceCulture);
            }
        }
        
        public static string UserMustChangePassword {
            get {
                return Content.ResourceManager.GetString("UserMustChangePassword", Content.resourceCulture);
            }
        }
        
        public static string Usernamemustbeinemailformat {
            get {
                return Content.ResourceManager.GetString("Usernamemustbeinemailformat", Content.resourceCulture);
            }
        }
        
        public static string UserNotFounUPNChanged {
            get {
                return Content.ResourceManager.GetString("UserNotFounUPNChanged", Content.resourceCulture);
            }
        }
        
        public static string UserOptions {
            get {
                return Content.ResourceManager.GetString("UserOptions", Content.resourceCulture);
            }
        }
        
        public static string UserOrGroup {
            get {
                return Content.ResourceManager.GetString("UserOrGroup", Content.resourceCulture);
            }
        }
        
        public static string UserOrGroupType {
            get {
                return Content.ResourceManager.GetString("UserOrGroupType", Content.resourceCulture);
            }
        }
        
        public static string UserPreferredConfigurationDomainController {
            get {
                return Content.ResourceManager.GetString("UserPreferredConfigurationDomainController", Content.resourceCulture);
            }
        }
        
        public static string UserPreferredDomainControllers {
            get {
                return Content.ResourceManager.GetString("UserPreferredDomainControllers", Content.resourceCulture);
            }
        }
        
        public static string UserPreferredGlobalCatalog {
            get {
                return Content.ResourceManager.GetString("UserPreferredGlobalCatalog", Content.resourceCulture);
            }
        }
        
        public static string UserProfilePath {
            get {
                return Content.ResourceManager.GetString("UserProfilePath", Content.resourceCulture);
            }
        }
        
        public static string UserReports {
            get {
                return Content.ResourceManager.GetString("UserReports", Content.resourceCulture);
            }
        }
        
        public static string UserRoleRequired {
            get {
                return Content.ResourceManager.GetString("UserRoleRequired", Content.resourceCulture);
            }
        }
        
        public static string UseRRPproxyNS {
            get {
                return Content.ResourceManager.GetString("UseRRPproxyNS", Content.resourceCulture);
            }
        }
        
        public static string Users {
            get {
                return Content.ResourceManager.GetString("Users", Content.resourceCulture);
            }
        }
        
        public static string UsersAndGroups {
            get {
                return Content.ResourceManager.GetString("UsersAndGroups", Content.resourceCulture);
            }
        }
        
        public static string UsersCannotBeAddedWithTSGatewayPolicies {
            get {
                return Content.ResourceManager.GetString("UsersCannotBeAddedWithTSGatewayPolicies", Content.resourceCulture);
            }
        }
        
        public static string UsersCount {
            get {
                return Content.ResourceManager.GetString("UsersCount", Content.resourceCulture);
            }
        }
        
        public static string UsersCountAndType {
            get {
                return Content.ResourceManager.GetString("UsersCountAndType", Content.resourceCulture);
            }
        }
        
        public static string UserSettingNameRequired {
            get {
                return Content.ResourceManager.GetString("UserSettingNameRequired", Content.resourceCulture);
            }
        }
        
        public static string UserSettings {
            get {
                return Content.ResourceManager.GetString("UserSettings", Content.resourceCulture);
            }
        }
        
        public static string usersInGroup {
            get {
                return Content.ResourceManager.GetString("usersInGroup", Content.resourceCulture);
            }
        }
        
        public static string UsersNotFoundForGroupOP {
            get {
                return Content.ResourceManager.GetString("UsersNotFoundForGroupOP", Content.resourceCulture);
            }
        }
        
        public static string UsersOrMailboxes {
            get {
                return Content.ResourceManager.GetString("UsersOrMailboxes", Content.resourceCulture);
            }
        }
        
        public static string UserType {
            get {
                return Content.ResourceManager.GetString("UserType", Content.resourceCulture);
            }
        }
        
        public static string UserWorkflow {
            get {
                return Content.ResourceManager.GetString("UserWorkflow", Content.resourceCulture);
            }
        }
        
        public static string Uses {
            get {
                return Content.ResourceManager.GetString("Uses", Content.resourceCulture);
            }
        }
        
        public static string UseSourceVerification {
            get {
                return Content.ResourceManager.GetString("UseSourceVerification", Content.resourceCulture);
            }
        }
        
        public static string UseTLSEncryption {
            get {
                return Content.ResourceManager.GetString("UseTLSEncryption", Content.resourceCulture);
            }
        }
        
        public static string USM0001 {
            get {
                return Content.ResourceManager.GetString("USM0001", Content.resourceCulture);
            }
        }
        
        public static string USM0002 {
            get {
                return Content.ResourceManager.GetString("USM0002", Content.resourceCulture);
            }
        }
        
        public static string USM0003 {
            get {
                return Content.ResourceManager.GetString("USM0003", Content.resourceCulture);
            }
        }
        
        public static string USM0004 {
            get {
                return Content.ResourceManager.GetString("USM0004", Content.resourceCulture);
            }
        }
        
        public static string USM0005 {
            get {
                return Content.ResourceManager.GetString("USM0005", Content.resourceCulture);
            }
        }
        
        public static string USM0006 {
            get {
                return Content.ResourceManager.GetString("USM0006", Content.resourceCulture);
            }
        }
        
        public static string USM0007 {
            get {
                return Content.ResourceManager.GetString("USM0007", Content.resourceCulture);
            }
        }
        
        public static string USM0008 {
            get {
                return Content.ResourceManager.GetString("USM0008", Content.resourceCulture);
            }
        }
        
        public static string USM0009 {
            get {
                return Content.ResourceManager.GetString("USM0009", Content.resourceCulture);
            }
        }
        
        public static string USM0010 {
            get {
                return Content.ResourceManager.GetString("USM0010", Content.resourceCulture);
            }
        }
        
        public static string USM0011 {
            get {
                return Content.ResourceManager.GetString("USM0011", Content.resourceCulture);
            }
        }
        
        public static string USM0012 {
            get {
                return Content.ResourceManager.GetString("USM0012", Content.resourceCulture);
            }
        }
        
        public static string USM0013 {
            get {
                return Content.ResourceManager.GetString("USM0013", Content.resourceCulture);
            }
        }
        
        public static string USM0014 {
            get {
                return Content.ResourceManager.GetString("USM0014", Content.resourceCulture);
            }
        }
        
        public static string USM0015 {
            get {
                return Content.ResourceManager.GetString("USM0015", Content.resourceCulture);
            }
        }
        
        public static string USM0016 {
            get {
                return Content.ResourceManager.GetString("USM0016", Content.resourceCulture);
            }
        }
        
        public static string USM0017 {
            get {
                return Content.ResourceManager.GetString("USM0017", Content.resourceCulture);
            }
        }
        
        public static string USM0018 {
            get {
                return Content.ResourceManager.GetString("USM0018", Content.resourceCulture);
            }
        }
        
        public static string USM0019 {
            get {
                return Content.ResourceManager.GetString("USM0019", Content.resourceCulture);
            }
        }
        
        public static string USM0020 {
            get {
                return Content.ResourceManager.GetString("USM0020", Content.resourceCulture);
            }
        }
        
        public static string USM0021 {
            get {
                return Content.ResourceManager.GetString("USM0021", Content.resourceCulture);
            }
        }
        
        public static string USM0022 {
            get {
                return Content.ResourceManager.GetString("USM0022", Content.resourceCulture);
            }
        }
        
        public static string USM0023 {
            get {
                return Content.ResourceManager.GetString("USM0023", Content.resourceCulture);
            }
        }
        
        public static string USM0024 {
            get {
                return Content.ResourceManager.GetString("USM0024", Content.resourceCulture);
            }
        }
        
        public static string USM0025 {
            get {
                return Content.ResourceManager.GetString("USM0025", Content.resourceCulture);
            }
        }
        
        public static string USM0026 {
            get {
                return Content.ResourceManager.GetString("USM0026", Content.resourceCulture);
            }
        }
        
        public static string USM0027 {
            get {
                return Content.ResourceManager.GetString("USM0027", Content.resourceCulture);
            }
        }
        
        public static string USM0028 {
            get {
                return Content.ResourceManager.GetString("USM0028", Content.resourceCulture);
            }
        }
        
        public static string USM0029 {
            get {
                return Content.ResourceManager.GetString("USM0029", Content.resourceCulture);
            }
        }
        
        public static string USM0030 {
            get {
                return Content.ResourceManager.GetString("USM0030", Content.resourceCulture);
            }
        }
        
        public static string USM0031 {
            get {
                return Content.ResourceManager.GetString("USM0031", Content.resourceCulture);
            }
        }
        
        public static string USM0032 {
            get {
                return Content.ResourceManager.GetString("USM0032", Content.resourceCulture);
            }
        }
        
        public static string USM0033 {
            get {
                return Content.ResourceManager.GetString("USM0033", Content.resourceCulture);
            }
        }
        
        public static string USM0034 {
            get {
                return Content.ResourceManager.GetString("USM0034", Content.resourceCulture);
            }
        }
        
        public static string USM0035 {
            get {
                return Content.ResourceManager.GetString("USM0035", Content.resourceCulture);
            }
        }
        
        public static string USM0036 {
            get {
                return Content.ResourceManager.GetString("USM0036", Content.resourceCulture);
            }
        }
        
        public static string USM0037 {
            get {
                return Content.ResourceManager.GetString("USM0037", Content.resourceCulture);
            }
        }
        
        public static string USM0038 {
            get {
                return Content.ResourceManager.GetString("USM0038", Content.resourceCulture);
            }
        }
        
        public static string USM0039 {
            get {
                return Content.ResourceManager.GetString("USM0039", Content.resourceCulture);
            }
        }
        
        public static string USM0040 {
            get {
                return Content.ResourceManager.GetString("USM0040", Content.resourceCulture);
            }
        }
        
        public static string USM0041 {
            get {
                return Content.ResourceManager.GetString("USM0041", Content.resourceCulture);
            }
        }
        
        public static string USM0042 {
            get {
                return Content.ResourceManager.GetString("USM0042", Content.resourceCulture);
            }
        }
        
        public static string USM0043 {
            get {
                return Content.ResourceManager.GetString("USM0043", Content.resourceCulture);
            }
        }
        
        public static string USM0044 {
            get {
                return Content.ResourceManager.GetString("USM0044", Content.resourceCulture);
            }
        }
        
        public static string USM0045 {
            get {
                return Content.ResourceManager.GetString("USM0045", Content.resourceCulture);
            }
        }
        
        public static string USM0046 {
            get {
                return Content.ResourceManager.GetString("USM0046", Content.resourceCulture);
            }
        }
        
        public static string USM0047 {
            get {
                return Content.ResourceManager.GetString("USM0047", Content.resourceCulture);
            }
        }
        
        public static string USM0048 {
            get {
                return Content.ResourceManager.GetString("USM0048", Content.resourceCulture);
            }
        }
        
        public static string USM0049 {
            get {
                return Content.ResourceManager.GetString("USM0049", Content.resourceCulture);
            }
        }
        
        public static string USM0050 {
            get {
                return Content.ResourceManager.GetString("USM0050", Content.resourceCulture);
            }
        }
        
        public static string USM0051 {
            get {
                return Content.ResourceManager.GetString("USM0051", Content.resourceCulture);
            }
        }
        
        public static string USM0052 {
            get {
                return Content.ResourceManager.GetString("USM0052", Content.resourceCulture);
            }
        }
        
        public static string USM0053 {
            get {
                return Content.ResourceManager.GetString("USM0053", Content.resourceCulture);
            }
        }
        
        public static string USM0054 {
            get {
                return Content.ResourceManager.GetString("USM0054", Content.resourceCulture);
            }
        }
        
        public static string USM0055 {
            get {
                return Content.ResourceManager.GetString("USM0055", Content.resourceCulture);
            }
        }
        
        public static string USM0056 {
            get {
                return Content.ResourceManager.GetString("USM0056", Content.resourceCulture);
            }
        }
        
        public static string USM0057 {
            get {
                return Content.ResourceManager.GetString("USM0057", Content.resourceCulture);
            }
        }
        
        public static string USM0058 {
            get {
                return Content.ResourceManager.GetString("USM0058", Content.resourceCulture);
            }
        }
        
        public static string USM0059 {
            get {
                return Content.ResourceManager.GetString("USM0059", Content.resourceCulture);
            }
        }
    }
}
