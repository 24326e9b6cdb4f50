namespace Resources {
    public partial class Content {

        public static string strthislink {
            get {
                return ResourceManager.GetString("strthislink", resourceCulture);
            }
        }

        public static string strThreashHoldEnabled {
            get {
                return ResourceManager.GetString("strThreashHoldEnabled", resourceCulture);
            }
        }

        public static string strThreashHoldLimit {
            get {
                return ResourceManager.GetString("strThreashHoldLimit", resourceCulture);
            }
        }

        public static string strThrice {
            get {
                return ResourceManager.GetString("strThrice", resourceCulture);
            }
        }

        public static string strThuiswinkel {
            get {
                return ResourceManager.GetString("strThuiswinkel", resourceCulture);
            }
        }

        public static string strTicketNoLongerExist {
            get {
                return ResourceManager.GetString("strTicketNoLongerExist", resourceCulture);
            }
        }

        public static string strTicketNotFoundMsg {
            get {
                return ResourceManager.GetString("strTicketNotFoundMsg", resourceCulture);
            }
        }

        public static string strTierName {
            get {
                return ResourceManager.GetString("strTierName", resourceCulture);
            }
        }

        public static string strTimesToRepeat {
            get {
                return ResourceManager.GetString("strTimesToRepeat", resourceCulture);
            }
        }

        public static string strTo {
            get {
                return ResourceManager.GetString("strTo", resourceCulture);
            }
        }

        public static string strToAnswerQ {
            get {
                return ResourceManager.GetString("strToAnswerQ", resourceCulture);
            }
        }

        public static string strToCcBcc {
            get {
                return ResourceManager.GetString("strToCcBcc", resourceCulture);
            }
        }

        public static string strToChangeCPUVMOff {
            get {
                return ResourceManager.GetString("strToChangeCPUVMOff", resourceCulture);
            }
        }

        public static string strToChangeRAMVMOff {
            get {
                return ResourceManager.GetString("strToChangeRAMVMOff", resourceCulture);
            }
        }

        public static string StrToDomain {
            get {
                return ResourceManager.GetString("StrToDomain", resourceCulture);
            }
        }

        public static string strToHour {
            get {
                return ResourceManager.GetString("strToHour", resourceCulture);
            }
        }

        public static string StrTokensUpdated {
            get {
                return ResourceManager.GetString("StrTokensUpdated", resourceCulture);
            }
        }

        public static string strToMinute {
            get {
                return ResourceManager.GetString("strToMinute", resourceCulture);
            }
        }

        public static string strTotal {
            get {
                return ResourceManager.GetString("strTotal", resourceCulture);
            }
        }

        public static string strTotalAllocated {
            get {
                return ResourceManager.GetString("strTotalAllocated", resourceCulture);
            }
        }

        public static string strTotalConsumed {
            get {
                return ResourceManager.GetString("strTotalConsumed", resourceCulture);
            }
        }

        public static string strTotalDiskSpace {
            get {
                return ResourceManager.GetString("strTotalDiskSpace", resourceCulture);
            }
        }

        public static string strTotalDisksSpace {
            get {
                return ResourceManager.GetString("strTotalDisksSpace", resourceCulture);
            }
        }

        public static string strTotalDiskUsage {
            get {
                return ResourceManager.GetString("strTotalDiskUsage", resourceCulture);
            }
        }

        public static string strTotalPhoneNumbers {
            get {
                return ResourceManager.GetString("strTotalPhoneNumbers", resourceCulture);
            }
        }

        public static string strTotalPrivateIPs {
            get {
                return ResourceManager.GetString("strTotalPrivateIPs", resourceCulture);
            }
        }

        public static string strTotalPublicIPs {
            get {
                return ResourceManager.GetString("strTotalPublicIPs", resourceCulture);
            }
        }

        public static string strToTransferTenant {
            get {
                return ResourceManager.GetString("strToTransferTenant", resourceCulture);
            }
        }

        public static string StrToUser {
            get {
                return ResourceManager.GetString("StrToUser", resourceCulture);
            }
        }

        public static string strTransferExistingTenant {
            get {
                return ResourceManager.GetString("strTransferExistingTenant", resourceCulture);
            }
        }

        public static string StrTransferTenantConsentText {
            get {
                return ResourceManager.GetString("StrTransferTenantConsentText", resourceCulture);
            }
        }

        public static string StrTransferTenantConsentTextIngram {
            get {
                return ResourceManager.GetString("StrTransferTenantConsentTextIngram", resourceCulture);
            }
        }

        public static string strTranslation {
            get {
                return ResourceManager.GetString("strTranslation", resourceCulture);
            }
        }

        public static string strTrunk {
            get {
                return ResourceManager.GetString("strTrunk", resourceCulture);
            }
        }

        public static string StrTrunkPort {
            get {
                return ResourceManager.GetString("StrTrunkPort", resourceCulture);
            }
        }

        public static string strTrunkSettings {
            get {
                return ResourceManager.GetString("strTrunkSettings", resourceCulture);
            }
        }

        public static string strTSGatewayPolicies {
            get {
                return ResourceManager.GetString("strTSGatewayPolicies", resourceCulture);
            }
        }

        public static string strTSProfile {
            get {
                return ResourceManager.GetString("strTSProfile", resourceCulture);
            }
        }

        public static string strTTL {
            get {
                return ResourceManager.GetString("strTTL", resourceCulture);
            }
        }

        public static string StrTurnedOff {
            get {
                return ResourceManager.GetString("StrTurnedOff", resourceCulture);
            }
        }

        public static string StrTurnedOn {
            get {
                return ResourceManager.GetString("StrTurnedOn", resourceCulture);
            }
        }

        public static string strTwice {
            get {
                return ResourceManager.GetString("strTwice", resourceCulture);
            }
        }

        public static string strTwitterAccount {
            get {
                return ResourceManager.GetString("strTwitterAccount", resourceCulture);
            }
        }

        public static string strTwoFactorAuth {
            get {
                return ResourceManager.GetString("strTwoFactorAuth", resourceCulture);
            }
        }

        public static string strTxt {
            get {
                return ResourceManager.GetString("strTxt", resourceCulture);
            }
        }

        public static string strTxtValue {
            get {
                return ResourceManager.GetString("strTxtValue", resourceCulture);
            }
        }

        public static string strType {
            get {
                return ResourceManager.GetString("strType", resourceCulture);
            }
        }

        public static string strUmbrellaAccounts {
            get {
                return ResourceManager.GetString("strUmbrellaAccounts", resourceCulture);
            }
        }

        public static string strUnableToGetTenantInfo {
            get {
                return ResourceManager.GetString("strUnableToGetTenantInfo", resourceCulture);
            }
        }

        public static string strUNCPathForExport {
            get {
                return ResourceManager.GetString("strUNCPathForExport", resourceCulture);
            }
        }

        public static string strUNCPathForImport {
            get {
                return ResourceManager.GetString("strUNCPathForImport", resourceCulture);
            }
        }

        public static string strUndefined {
            get {
                return ResourceManager.GetString("strUndefined", resourceCulture);
            }
        }

        public static string strUnilateralRemove {
            get {
                return ResourceManager.GetString("strUnilateralRemove", resourceCulture);
            }
        }

        public static string strUniqueID {
            get {
                return ResourceManager.GetString("strUniqueID", resourceCulture);
            }
        }

        public static string strUnit {
            get {
                return ResourceManager.GetString("strUnit", resourceCulture);
            }
        }

        public static string strUnitCost {
            get {
                return ResourceManager.GetString("strUnitCost", resourceCulture);
            }
        }

        public static string strUnitPrice {
            get {
                return ResourceManager.GetString("strUnitPrice", resourceCulture);
            }
        }

        public static string strUnlock {
            get {
                return ResourceManager.GetString("strUnlock", resourceCulture);
            }
        }

        public static string strUnRegistered {
            get {
                return ResourceManager.GetString("strUnRegistered", resourceCulture);
            }
        }

        public static string strUpdate {
            get {
                return ResourceManager.GetString("strUpdate", resourceCulture);
            }
        }

        public static string StrUpdateAccessTokens {
            get {
                return ResourceManager.GetString("StrUpdateAccessTokens", resourceCulture);
            }
        }

        public static string strUpdateADUserLogonHours {
            get {
                return ResourceManager.GetString("strUpdateADUserLogonHours", resourceCulture);
            }
        }

        public static string strUpdateADUserPasswordSettings {
            get {
                return ResourceManager.GetString("strUpdateADUserPasswordSettings", resourceCulture);
            }
        }

        public static string strUpdateAgreementNote {
            get {
                return ResourceManager.GetString("strUpdateAgreementNote", resourceCulture);
            }
        }

        public static string strUpdateAllReseller {
            get {
                return ResourceManager.GetString("strUpdateAllReseller", resourceCulture);
            }
        }

        public static string strUpdateBulkUsers {
            get {
                return ResourceManager.GetString("strUpdateBulkUsers", resourceCulture);
            }
        }

        public static string strUpdatedSuccessfully {
            get {
                return ResourceManager.GetString("strUpdatedSuccessfully", resourceCulture);
            }
        }

        public static string strUpdateMembersUsingCSVFor {
            get {
                return ResourceManager.GetString("strUpdateMembersUsingCSVFor", resourceCulture);
            }
        }

        public static string strUpdateNattedIP {
            get {
                return ResourceManager.GetString("strUpdateNattedIP", resourceCulture);
            }
        }

        public static string strUpdatePhoneExtension {
            get {
                return ResourceManager.GetString("strUpdatePhoneExtension", resourceCulture);
            }
        }

        public static string StrUpdatePriceDetail {
            get {
                return ResourceManager.GetString("StrUpdatePriceDetail", resourceCulture);
            }
        }

        public static string strUpdatePrices {
            get {
                return ResourceManager.GetString("strUpdatePrices", resourceCulture);
            }
        }

        public static string StrUpdateRecipientSettings {
            get {
                return ResourceManager.GetString("StrUpdateRecipientSettings", resourceCulture);
            }
        }

        public static string StrUpdateSfBUserPolicies {
            get {
                return ResourceManager.GetString("StrUpdateSfBUserPolicies", resourceCulture);
            }
        }

        public static string strUpdateSPGroup {
            get {
                return ResourceManager.GetString("strUpdateSPGroup", resourceCulture);
            }
        }

        public static string strUpdateSPUser {
            get {
                return ResourceManager.GetString("strUpdateSPUser", resourceCulture);
            }
        }

        public static string strUpdateSubReseller {
            get {
                return ResourceManager.GetString("strUpdateSubReseller", resourceCulture);
            }
        }

        public static string StrUpdateUser {
            get {
                return ResourceManager.GetString("StrUpdateUser", resourceCulture);
            }
        }

        public static string StrUpdateUserCNOnUPNChange {
            get {
                return ResourceManager.GetString("StrUpdateUserCNOnUPNChange", resourceCulture);
            }
        }

        public static string strUpgraded {
            get {
                return ResourceManager.GetString("strUpgraded", resourceCulture);
            }
        }

        public static string strUpgradeTo {
            get {
                return ResourceManager.GetString("strUpgradeTo", resourceCulture);
            }
        }

        public static string strUpload {
            get {
                return ResourceManager.GetString("strUpload", resourceCulture);
            }
        }

        public static string StrUploadFavicon {
            get {
                return ResourceManager.GetString("StrUploadFavicon", resourceCulture);
            }
        }

        public static string strUPNEmailAlias {
            get {
                return ResourceManager.GetString("strUPNEmailAlias", resourceCulture);
            }
        }

        public static string strUPNPrefixIsRequired {
            get {
                return ResourceManager.GetString("strUPNPrefixIsRequired", resourceCulture);
            }
        }

        public static string strUptimeHours {
            get {
                return ResourceManager.GetString("strUptimeHours", resourceCulture);
            }
        }

        public static string StrUriDestination {
            get {
                return ResourceManager.GetString("StrUriDestination", resourceCulture);
            }
        }

        public static string strURL {
            get {
                return ResourceManager.GetString("strURL", resourceCulture);
            }
        }

        public static string StrUsage {
            get {
                return ResourceManager.GetString("StrUsage", resourceCulture);
            }
        }

        public static string strUsageBased {
            get {
                return ResourceManager.GetString("strUsageBased", resourceCulture);
            }
        }

        public static string StrUsagePerHour {
            get {
                return ResourceManager.GetString("StrUsagePerHour", resourceCulture);
            }
        }

        public static string strUsageServicesEstimate {
            get {
                return ResourceManager.GetString("strUsageServicesEstimate", resourceCulture);
            }
        }

        public static string strUseaPbxWithExistingUAcc {
            get {
                return ResourceManager.GetString("strUseaPbxWithExistingUAcc", resourceCulture);
            }
        }

        public static string strUseCompanyProfileData {
            get {
                return ResourceManager.GetString("strUseCompanyProfileData", resourceCulture);
            }
        }

        public static string strUseCustomerNameAsVMName {
            get {
                return ResourceManager.GetString("strUseCustomerNameAsVMName", resourceCulture);
            }
        }

        public static string StrUseCustomInvNo {
            get {
                return ResourceManager.GetString("StrUseCustomInvNo", resourceCulture);
            }
        }

        public static string StrUsedBundleUnAssignError {
            get {
                return ResourceManager.GetString("StrUsedBundleUnAssignError", resourceCulture);
            }
        }

        public static string strUsedCurrentMonth {
            get {
                return ResourceManager.GetString("strUsedCurrentMonth", resourceCulture);
            }
        }

        public static string StrUsedMinsMoreThanInNewBundleError {
            get {
                return ResourceManager.GetString("StrUsedMinsMoreThanInNewBundleError", resourceCulture);
            }
        }

        public static string strUseELicenseMsg {
            get {
                return ResourceManager.GetString("strUseELicenseMsg", resourceCulture);
            }
        }

        public static string strUseExternalDNSServersEnabled {
            get {
                return ResourceManager.GetString("strUseExternalDNSServersEnabled", resourceCulture);
            }
        }

        public static string strUseExtNoKnowPBX {
            get {
                return ResourceManager.GetString("strUseExtNoKnowPBX", resourceCulture);
            }
        }

        public static string strUseforsharedVPShosting {
            get {
                return ResourceManager.GetString("strUseforsharedVPShosting", resourceCulture);
            }
        }

        public static string strUseLogintoProceed {
            get {
                return ResourceManager.GetString("strUseLogintoProceed", resourceCulture);
            }
        }

        public static string StrUseMSGraphPowerShell {
            get {
                return ResourceManager.GetString("StrUseMSGraphPowerShell", resourceCulture);
            }
        }

        public static string strUser {
            get {
                return ResourceManager.GetString("strUser", resourceCulture);
            }
        }

        public static string strUserAssignment {
            get {
                return ResourceManager.GetString("strUserAssignment", resourceCulture);
            }
        }

        public static string strUserGroup {
            get {
                return ResourceManager.GetString("strUserGroup", resourceCulture);
            }
        }

        public static string strUserGroupNotFoundInOrg {
            get {
                return ResourceManager.GetString("strUserGroupNotFoundInOrg", resourceCulture);
            }
        }

        public static string StrUserGroupOperationAddEmailAliases {
            get {
                return ResourceManager.GetString("StrUserGroupOperationAddEmailAliases", resourceCulture);
            }
        }

        public static string StrUserGroupOperationArchiveSettings {
            get {
                return ResourceManager.GetString("StrUserGroupOperationArchiveSettings", resourceCulture);
            }
        }

        public static string StrUserGroupOperationAutoReplySettings {
            get {
                return ResourceManager.GetString("StrUserGroupOperationAutoReplySettings", resourceCulture);
            }
        }

        public static string StrUserGroupOperationCalendarPermissions {
            get {
                return ResourceManager.GetString("StrUserGroupOperationCalendarPermissions", resourceCulture);
            }
        }

        public static string StrUserGroupOperationGrantPermissions {
            get {
                return ResourceManager.GetString("StrUserGroupOperationGrantPermissions", resourceCulture);
            }
        }

        public static string StrUserGroupOperationMailboxGeneralSettings {
            get {
                return ResourceManager.GetString("StrUserGroupOperationMailboxGeneralSettings", resourceCulture);
            }
        }

        public static string StrUserGroupOperationRemovePermissions {
            get {
                return ResourceManager.GetString("StrUserGroupOperationRemovePermissions", resourceCulture);
            }
        }

        public static string StrUserGroupOperationSetEmailForwarding {
            get {
                return ResourceManager.GetString("StrUserGroupOperationSetEmailForwarding", resourceCulture);
            }
        }

        public static string StrUserGroupOperationSetGeneralInfo {
            get {
                return ResourceManager.GetString("StrUserGroupOperationSetGeneralInfo", resourceCulture);
            }
        }

        public static string StrUserGroupOperationSetGroupMembership {
            get {
                return ResourceManager.GetString("StrUserGroupOperationSetGroupMembership", resourceCulture);
            }
        }

        public static string StrUserGroupOperationSetLitigationHold {
            get {
                return ResourceManager.GetString("StrUserGroupOperationSetLitigationHold", resourceCulture);
            }
        }

        public static string StrUserGroupOperationSetPermissionsAndLicenses {
            get {
                return ResourceManager.GetString("StrUserGroupOperationSetPermissionsAndLicenses", resourceCulture);
            }
        }

        public static string StrUserGroupOperationUnifiedMessaging {
            get {
                return ResourceManager.GetString("StrUserGroupOperationUnifiedMessaging", resourceCulture);
            }
        }

        public static string strUserGroupOperationUpdatePassword {
            get {
                return ResourceManager.GetString("strUserGroupOperationUpdatePassword", resourceCulture);
            }
        }

        public static string strUserIsNotValid {
            get {
                return ResourceManager.GetString("strUserIsNotValid", resourceCulture);
            }
        }

        public static string strUserLicenseNotAvailabe {
            get {
                return ResourceManager.GetString("strUserLicenseNotAvailabe", resourceCulture);
            }
        }

        public static string strUserloginName {
            get {
                return ResourceManager.GetString("strUserloginName", resourceCulture);
            }
        }

        public static string strUserLoginO365Msg {
            get {
                return ResourceManager.GetString("strUserLoginO365Msg", resourceCulture);
            }
        }

        public static string strUserLoginO365Msg2 {
            get {
                return ResourceManager.GetString("strUserLoginO365Msg2", resourceCulture);
            }
        }

        public static string strUserNameExist {
            get {
                return ResourceManager.GetString("strUserNameExist", resourceCulture);
            }
        }

        public static string strUserNumberAssig {
            get {
                return ResourceManager.GetString("strUserNumberAssig", resourceCulture);
            }
        }

        public static string strUserPincipalName {
            get {
                return ResourceManager.GetString("strUserPincipalName", resourceCulture);
            }
        }

        public static string strUserPrincipalNameisnotvalid {
            get {
                return ResourceManager.GetString("strUserPrincipalNameisnotvalid", resourceCulture);
            }
        }

        public static string strUserPrincipalNameIsRequiredAndMissing {
            get {
                return ResourceManager.GetString("strUserPrincipalNameIsRequiredAndMissing", resourceCulture);
            }
        }

        public static string strUserProfile {
            get {
                return ResourceManager.GetString("strUserProfile", resourceCulture);
            }
        }

        public static string strUserResources {
            get {
                return ResourceManager.GetString("strUserResources", resourceCulture);
            }
        }

        public static string strUserRightsAccess {
            get {
                return ResourceManager.GetString("strUserRightsAccess", resourceCulture);
            }
        }

        public static string strUsers {
            get {
                return ResourceManager.GetString("strUsers", resourceCulture);
            }
        }

        public static string strUsers_Groups {
            get {
                return ResourceManager.GetString("strUsers/Groups", resourceCulture);
            }
        }

        public static string strUserSelectionIsMandatory {
            get {
                return ResourceManager.GetString("strUserSelectionIsMandatory", resourceCulture);
            }
        }

        public static string strUserSkipped {
            get {
                return ResourceManager.GetString("strUserSkipped", resourceCulture);
            }
        }

        public static string strUsersSyncSuccessMessage {
            get {
                return ResourceManager.GetString("strUsersSyncSuccessMessage", resourceCulture);
            }
        }

        public static string strUserSyncErrorMessage {
            get {
                return ResourceManager.GetString("strUserSyncErrorMessage", resourceCulture);
            }
        }

        public static string strUserWithSameUserPrincipalNameAlreadyExists {
            get {
                return ResourceManager.GetString("strUserWithSameUserPrincipalNameAlreadyExists", resourceCulture);
            }
        }

        public static string strValdatingPhoneNumber {
            get {
                return ResourceManager.GetString("strValdatingPhoneNumber", resourceCulture);
            }
        }

        public static string strValidate {
            get {
                return ResourceManager.GetString("strValidate", resourceCulture);
            }
        }

        public static string strValidationSipImportData {
            get {
                return ResourceManager.GetString("strValidationSipImportData", resourceCulture);
            }
        }

        public static string strValidRDSDomain {
            get {
                return ResourceManager.GetString("strValidRDSDomain", resourceCulture);
            }
        }

        public static string strValidSIPDomain {
            get {
                return ResourceManager.GetString("strValidSIPDomain", resourceCulture);
            }
        }

        public static string strValidTypeNameisRequired {
            get {
                return ResourceManager.GetString("strValidTypeNameisRequired", resourceCulture);
            }
        }

        public static string strValidWFHDomain {
            get {
                return ResourceManager.GetString("strValidWFHDomain", resourceCulture);
            }
        }

        public static string strValueMustBeNo {
            get {
                return ResourceManager.GetString("strValueMustBeNo", resourceCulture);
            }
        }

        public static string strValueOfMaximumRecievingSize {
            get {
                return ResourceManager.GetString("strValueOfMaximumRecievingSize", resourceCulture);
            }
        }

        public static string strValueofMaximumRecipients {
            get {
                return ResourceManager.GetString("strValueofMaximumRecipients", resourceCulture);
            }
        }

        public static string strValueofMaximumSendingMessage {
            get {
                return ResourceManager.GetString("strValueofMaximumSendingMessage", resourceCulture);
            }
        }

        public static string strValueOfProhibitSendAtShouldBeBetween0And2097151 {
            get {
                return ResourceManager.GetString("strValueOfProhibitSendAtShouldBeBetween0And2097151", resourceCulture);
            }
        }

        public static string strValueOfProhibitSendRecieveAtShouldBeBetween0and2097151 {
            get {
                return ResourceManager.GetString("strValueOfProhibitSendRecieveAtShouldBeBetween0and2097151", resourceCulture);
            }
        }

        public static string strVATNumber {
            get {
                return ResourceManager.GetString("strVATNumber", resourceCulture);
            }
        }

        public static string strVATNumberRequired {
            get {
                return ResourceManager.GetString("strVATNumberRequired", resourceCulture);
            }
        }

        public static string strVATRequired {
            get {
                return ResourceManager.GetString("strVATRequired", resourceCulture);
            }
        }

        public static string strVCPUsAssignedToVMs {
            get {
                return ResourceManager.GetString("strVCPUsAssignedToVMs", resourceCulture);
            }
        }

        public static string strVCPUsOnRunningVMs {
            get {
                return ResourceManager.GetString("strVCPUsOnRunningVMs", resourceCulture);
            }
        }

        public static string strVCPUsOnStoppedVMs {
            get {
                return ResourceManager.GetString("strVCPUsOnStoppedVMs", resourceCulture);
            }
        }

        public static string StrVendor {
            get {
                return ResourceManager.GetString("StrVendor", resourceCulture);
            }
        }

        public static string strVerify {
            get {
                return ResourceManager.GetString("strVerify", resourceCulture);
            }
        }

        public static string strVHDLocations {
            get {
                return ResourceManager.GetString("strVHDLocations", resourceCulture);
            }
        }

        public static string strVHDLocationSettings {
            get {
                return ResourceManager.GetString("strVHDLocationSettings", resourceCulture);
            }
        }

        public static string strVHDLocationSizeMessage {
            get {
                return ResourceManager.GetString("strVHDLocationSizeMessage", resourceCulture);
            }
        }

        public static string strVHDMovedSuccessfully {
            get {
                return ResourceManager.GetString("strVHDMovedSuccessfully", resourceCulture);
            }
        }

        public static string strVHDPath {
            get {
                return ResourceManager.GetString("strVHDPath", resourceCulture);
            }
        }

        public static string strVHDPathAlreadyExists {
            get {
                return ResourceManager.GetString("strVHDPathAlreadyExists", resourceCulture);
            }
        }

        public static string strVHDSettings {
            get {
                return ResourceManager.GetString("strVHDSettings", resourceCulture);
            }
        }

        public static string strVHDSizeMessageonEdit {
            get {
                return ResourceManager.GetString("strVHDSizeMessageonEdit", resourceCulture);
            }
        }

        public static string strVHDType {
            get {
                return ResourceManager.GetString("strVHDType", resourceCulture);
            }
        }

        public static string strVhdxCanNotBeGreaterThanMAXVHD {
            get {
                return ResourceManager.GetString("strVhdxCanNotBeGreaterThanMAXVHD", resourceCulture);
            }
        }

        public static string strVhdxCanNotBeGreaterThanMAXVHDX {
            get {
                return ResourceManager.GetString("strVhdxCanNotBeGreaterThanMAXVHDX", resourceCulture);
            }
        }

        public static string StrViewLogFile {
            get {
                return ResourceManager.GetString("StrViewLogFile", resourceCulture);
            }
        }

        public static string strViewProfile {
            get {
                return ResourceManager.GetString("strViewProfile", resourceCulture);
            }
        }

        public static string strVirtualDiskExpanded {
            get {
                return ResourceManager.GetString("strVirtualDiskExpanded", resourceCulture);
            }
        }

        public static string strVirtualMachine_s_ {
            get {
                return ResourceManager.GetString("strVirtualMachine(s)", resourceCulture);
            }
        }

        public static string strVirtualMachineProducts {
            get {
                return ResourceManager.GetString("strVirtualMachineProducts", resourceCulture);
            }
        }

        public static string strVirtualMachines {
            get {
                return ResourceManager.GetString("strVirtualMachines", resourceCulture);
            }
        }

        public static string strVirtualMachinesHosting {
            get {
                return ResourceManager.GetString("strVirtualMachinesHosting", resourceCulture);
            }
        }

        public static string strVirtualNIC {
            get {
                return ResourceManager.GetString("strVirtualNIC", resourceCulture);
            }
        }

        public static string strVirtualProcessorCantbeZero {
            get {
                return ResourceManager.GetString("strVirtualProcessorCantbeZero", resourceCulture);
            }
        }

        public static string strVirtualSwitchError {
            get {
                return ResourceManager.GetString("strVirtualSwitchError", resourceCulture);
            }
        }

        public static string strVMAdminRole {
            get {
                return ResourceManager.GetString("strVMAdminRole", resourceCulture);
            }
        }

        public static string strVMArchivePathAlreadyAdded {
            get {
                return ResourceManager.GetString("strVMArchivePathAlreadyAdded", resourceCulture);
            }
        }

        public static string strVMConsole {
            get {
                return ResourceManager.GetString("strVMConsole", resourceCulture);
            }
        }

        public static string strVMDeleteJobAddedSuccessfully {
            get {
                return ResourceManager.GetString("strVMDeleteJobAddedSuccessfully", resourceCulture);
            }
        }

        public static string strVMGeneration {
            get {
                return ResourceManager.GetString("strVMGeneration", resourceCulture);
            }
        }

        public static string strVMHostName {
            get {
                return ResourceManager.GetString("strVMHostName", resourceCulture);
            }
        }

        public static string strVmHostNameUpdatedSuccessfully {
            get {
                return ResourceManager.GetString("strVmHostNameUpdatedSuccessfully", resourceCulture);
            }
        }

        public static string strVmJobInQueue {
            get {
                return ResourceManager.GetString("strVmJobInQueue", resourceCulture);
            }
        }

        public static string strVMLocation {
            get {
                return ResourceManager.GetString("strVMLocation", resourceCulture);
            }
        }

        public static string strVMLocationSettings {
            get {
                return ResourceManager.GetString("strVMLocationSettings", resourceCulture);
            }
        }

        public static string strVMMovedToRecycleBin {
            get {
                return ResourceManager.GetString("strVMMovedToRecycleBin", resourceCulture);
            }
        }

        public static string strVMMoveinProcess {
            get {
                return ResourceManager.GetString("strVMMoveinProcess", resourceCulture);
            }
        }

        public static string strVMMustBeReborted {
            get {
                return ResourceManager.GetString("strVMMustBeReborted", resourceCulture);
            }
        }

        public static string strVMPathAlreadyAdded {
            get {
                return ResourceManager.GetString("strVMPathAlreadyAdded", resourceCulture);
            }
        }

        public static string strVMReaderRole {
            get {
                return ResourceManager.GetString("strVMReaderRole", resourceCulture);
            }
        }

        public static string StrVMRebootConfirmationMsg {
            get {
                return ResourceManager.GetString("StrVMRebootConfirmationMsg", resourceCulture);
            }
        }

        public static string strVMRestoredSuccessfully {
            get {
                return ResourceManager.GetString("strVMRestoredSuccessfully", resourceCulture);
            }
        }

        public static string strVMShouldbeOffwhileExpandingPrimaryDisk {
            get {
                return ResourceManager.GetString("strVMShouldbeOffwhileExpandingPrimaryDisk", resourceCulture);
            }
        }

        public static string strVMStorageLocation {
            get {
                return ResourceManager.GetString("strVMStorageLocation", resourceCulture);
            }
        }

        public static string strVMStorageLocations {
            get {
                return ResourceManager.GetString("strVMStorageLocations", resourceCulture);
            }
        }

        public static string strVMSuspendedSuccessfully {
            get {
                return ResourceManager.GetString("strVMSuspendedSuccessfully", resourceCulture);
            }
        }

        public static string strVNet {
            get {
                return ResourceManager.GetString("strVNet", resourceCulture);
            }
        }

        public static string strVNic {
            get {
                return ResourceManager.GetString("strVNic", resourceCulture);
            }
        }

        public static string strVoiceBillDetails {
            get {
                return ResourceManager.GetString("strVoiceBillDetails", resourceCulture);
            }
        }

        public static string strVoiceCompanyName {
            get {
                return ResourceManager.GetString("strVoiceCompanyName", resourceCulture);
            }
        }

        public static string strVoiceDetails {
            get {
                return ResourceManager.GetString("strVoiceDetails", resourceCulture);
            }
        }

        public static string StrVoiceDirectRoutingConsentRequired {
            get {
                return ResourceManager.GetString("StrVoiceDirectRoutingConsentRequired", resourceCulture);
            }
        }

        public static string strVoiceHosting {
            get {
                return ResourceManager.GetString("strVoiceHosting", resourceCulture);
            }
        }

        public static string strVoiceMailEnabledUsers {
            get {
                return ResourceManager.GetString("strVoiceMailEnabledUsers", resourceCulture);
            }
        }

        public static string strVoicePoliciesNotFoundForTheResellerSubscription {
            get {
                return ResourceManager.GetString("strVoicePoliciesNotFoundForTheResellerSubscription", resourceCulture);
            }
        }

        public static string strVoiceReport {
            get {
                return ResourceManager.GetString("strVoiceReport", resourceCulture);
            }
        }

        public static string strVoiceRoutingPolicy {
            get {
                return ResourceManager.GetString("strVoiceRoutingPolicy", resourceCulture);
            }
        }

        public static string strVPS {
            get {
                return ResourceManager.GetString("strVPS", resourceCulture);
            }
        }

        public static string strVPSBillingInfoImportExport {
            get {
                return ResourceManager.GetString("strVPSBillingInfoImportExport", resourceCulture);
            }
        }

        public static string strVPSHostingDescription {
            get {
                return ResourceManager.GetString("strVPSHostingDescription", resourceCulture);
            }
        }

        public static string strVPSHostingMenu {
            get {
                return ResourceManager.GetString("strVPSHostingMenu", resourceCulture);
            }
        }

        public static string strVPSHostingTitle {
            get {
                return ResourceManager.GetString("strVPSHostingTitle", resourceCulture);
            }
        }
    }
}
