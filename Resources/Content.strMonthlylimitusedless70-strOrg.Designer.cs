namespace Resources {
    public partial class Content {
        
        public static string strMonthlylimitusedless70 {
            get {
                return ResourceManager.GetString("strMonthlylimitusedless70", resourceCulture);
            }
        }
        
        public static string strMove {
            get {
                return ResourceManager.GetString("strMove", resourceCulture);
            }
        }
        
        public static string strMoveToRecAfter {
            get {
                return ResourceManager.GetString("strMoveToRecAfter", resourceCulture);
            }
        }
        
        public static string strMsgForNoPhoneNumber {
            get {
                return ResourceManager.GetString("strMsgForNoPhoneNumber", resourceCulture);
            }
        }
        
        public static string strMsgOffVMForPasswordChange {
            get {
                return ResourceManager.GetString("strMsgOffVMForPasswordChange", resourceCulture);
            }
        }
        
        public static string strMsgOnVMForPasswordChange {
            get {
                return ResourceManager.GetString("strMsgOnVMForPasswordChange", resourceCulture);
            }
        }
        
        public static string strMsgPasswordAndConfirmPasswordRequired {
            get {
                return ResourceManager.GetString("strMsgPasswordAndConfirmPasswordRequired", resourceCulture);
            }
        }
        
        public static string strMsgPasswordUpdatedSuccessfully {
            get {
                return ResourceManager.GetString("strMsgPasswordUpdatedSuccessfully", resourceCulture);
            }
        }
        
        public static string StrMSGraphAuthCodeLink {
            get {
                return ResourceManager.GetString("StrMSGraphAuthCodeLink", resourceCulture);
            }
        }
        
        public static string StrMSGraphAuthorization {
            get {
                return ResourceManager.GetString("StrMSGraphAuthorization", resourceCulture);
            }
        }
        
        public static string StrMSGraphShellAuthCode {
            get {
                return ResourceManager.GetString("StrMSGraphShellAuthCode", resourceCulture);
            }
        }
        
        public static string StrMSGraphShellAuthCodeRequired {
            get {
                return ResourceManager.GetString("StrMSGraphShellAuthCodeRequired", resourceCulture);
            }
        }
        
        public static string StrMSGraphShellCodeMandatoryMsg {
            get {
                return ResourceManager.GetString("StrMSGraphShellCodeMandatoryMsg", resourceCulture);
            }
        }
        
        public static string strMSO365AuthCode {
            get {
                return ResourceManager.GetString("strMSO365AuthCode", resourceCulture);
            }
        }
        
        public static string strMSO365Svc {
            get {
                return ResourceManager.GetString("strMSO365Svc", resourceCulture);
            }
        }
        
        public static string strMSOfferId {
            get {
                return ResourceManager.GetString("strMSOfferId", resourceCulture);
            }
        }
        
        public static string StrMSOLAuthCodeLink {
            get {
                return ResourceManager.GetString("StrMSOLAuthCodeLink", resourceCulture);
            }
        }
        
        public static string StrMSOLCodeMandatoryMsg {
            get {
                return ResourceManager.GetString("StrMSOLCodeMandatoryMsg", resourceCulture);
            }
        }
        
        public static string strMSSkypeForBCode {
            get {
                return ResourceManager.GetString("strMSSkypeForBCode", resourceCulture);
            }
        }
        
        public static string StrMSTeamsShellAuthCode {
            get {
                return ResourceManager.GetString("StrMSTeamsShellAuthCode", resourceCulture);
            }
        }
        
        public static string strMSWindowsServer2016 {
            get {
                return ResourceManager.GetString("strMSWindowsServer2016", resourceCulture);
            }
        }
        
        public static string strMultiFactorAuth {
            get {
                return ResourceManager.GetString("strMultiFactorAuth", resourceCulture);
            }
        }
        
        public static string strMultipleSmartHostValues {
            get {
                return ResourceManager.GetString("strMultipleSmartHostValues", resourceCulture);
            }
        }
        
        public static string strMunicipality {
            get {
                return ResourceManager.GetString("strMunicipality", resourceCulture);
            }
        }
        
        public static string strMustProvideCodeAndName {
            get {
                return ResourceManager.GetString("strMustProvideCodeAndName", resourceCulture);
            }
        }
        
        public static string strMXRecord {
            get {
                return ResourceManager.GetString("strMXRecord", resourceCulture);
            }
        }
        
        public static string strName {
            get {
                return ResourceManager.GetString("strName", resourceCulture);
            }
        }
        
        public static string strNatedIPQuoteExceeded {
            get {
                return ResourceManager.GetString("strNatedIPQuoteExceeded", resourceCulture);
            }
        }
        
        public static string strNatedIPs {
            get {
                return ResourceManager.GetString("strNatedIPs", resourceCulture);
            }
        }
        
        public static string strNativeAppId {
            get {
                return ResourceManager.GetString("strNativeAppId", resourceCulture);
            }
        }
        
        public static string strNatted {
            get {
                return ResourceManager.GetString("strNatted", resourceCulture);
            }
        }
        
        public static string strNattedIP {
            get {
                return ResourceManager.GetString("strNattedIP", resourceCulture);
            }
        }
        
        public static string strNestedOUStructure {
            get {
                return ResourceManager.GetString("strNestedOUStructure", resourceCulture);
            }
        }
        
        public static string strNestedOUStructureEnabled {
            get {
                return ResourceManager.GetString("strNestedOUStructureEnabled", resourceCulture);
            }
        }
        
        public static string strNetMask {
            get {
                return ResourceManager.GetString("strNetMask", resourceCulture);
            }
        }
        
        public static string strNew {
            get {
                return ResourceManager.GetString("strNew", resourceCulture);
            }
        }
        
        public static string strNewBrowserMsg {
            get {
                return ResourceManager.GetString("strNewBrowserMsg", resourceCulture);
            }
        }
        
        public static string strNewImportJob {
            get {
                return ResourceManager.GetString("strNewImportJob", resourceCulture);
            }
        }
        
        public static string strNewOrderSevenDays {
            get {
                return ResourceManager.GetString("strNewOrderSevenDays", resourceCulture);
            }
        }
        
        public static string strNewTenant {
            get {
                return ResourceManager.GetString("strNewTenant", resourceCulture);
            }
        }
        
        public static string strNext {
            get {
                return ResourceManager.GetString("strNext", resourceCulture);
            }
        }
        
        public static string strNICaddedsuccessfully {
            get {
                return ResourceManager.GetString("strNICaddedsuccessfully", resourceCulture);
            }
        }
        
        public static string strNICDeletedSuccessfully {
            get {
                return ResourceManager.GetString("strNICDeletedSuccessfully", resourceCulture);
            }
        }
        
        public static string strNICForHVN {
            get {
                return ResourceManager.GetString("strNICForHVN", resourceCulture);
            }
        }
        
        public static string strNICIP {
            get {
                return ResourceManager.GetString("strNICIP", resourceCulture);
            }
        }
        
        public static string strNICupdatedsuccessfully {
            get {
                return ResourceManager.GetString("strNICupdatedsuccessfully", resourceCulture);
            }
        }
        
        public static string strNielsenDistrict {
            get {
                return ResourceManager.GetString("strNielsenDistrict", resourceCulture);
            }
        }
        
        public static string strNo {
            get {
                return ResourceManager.GetString("strNo", resourceCulture);
            }
        }
        
        public static string strNoActivationUsed {
            get {
                return ResourceManager.GetString("strNoActivationUsed", resourceCulture);
            }
        }
        
        public static string strNoActiveServerGroupToProcess {
            get {
                return ResourceManager.GetString("strNoActiveServerGroupToProcess", resourceCulture);
            }
        }
        
        public static string strNoActiveServerIsAvailable {
            get {
                return ResourceManager.GetString("strNoActiveServerIsAvailable", resourceCulture);
            }
        }
        
        public static string strNoActiveServerToFetchVSwitch {
            get {
                return ResourceManager.GetString("strNoActiveServerToFetchVSwitch", resourceCulture);
            }
        }
        
        public static string strNoActiveWirelessServerGroupServerFound {
            get {
                return ResourceManager.GetString("strNoActiveWirelessServerGroupServerFound", resourceCulture);
            }
        }
        
        public static string strNoActiveWirelessServerGroupServerFoundOrNoITPolicyConfiguredForTheCustomer {
            get {
                return ResourceManager.GetString("strNoActiveWirelessServerGroupServerFoundOrNoITPolicyConfiguredForTheCustomer", resourceCulture);
            }
        }
        
        public static string strNoAdUserToAddMailbox {
            get {
                return ResourceManager.GetString("strNoAdUserToAddMailbox", resourceCulture);
            }
        }
        
        public static string strNoAdUserToAddMailUser {
            get {
                return ResourceManager.GetString("strNoAdUserToAddMailUser", resourceCulture);
            }
        }
        
        public static string strNoCallBundleMsg {
            get {
                return ResourceManager.GetString("strNoCallBundleMsg", resourceCulture);
            }
        }
        
        public static string strNoCallRatePlanError {
            get {
                return ResourceManager.GetString("strNoCallRatePlanError", resourceCulture);
            }
        }
        
        public static string strNoCallRatePlanSelected {
            get {
                return ResourceManager.GetString("strNoCallRatePlanSelected", resourceCulture);
            }
        }
        
        public static string strNoCloudISO {
            get {
                return ResourceManager.GetString("strNoCloudISO", resourceCulture);
            }
        }
        
        public static string strNoCPOfferSelected {
            get {
                return ResourceManager.GetString("strNoCPOfferSelected", resourceCulture);
            }
        }
        
        public static string strNoCPSubsSelectedQty {
            get {
                return ResourceManager.GetString("strNoCPSubsSelectedQty", resourceCulture);
            }
        }
        
        public static string strNoCSPSubsSelectedStatus {
            get {
                return ResourceManager.GetString("strNoCSPSubsSelectedStatus", resourceCulture);
            }
        }
        
        public static string strNoDataToExport {
            get {
                return ResourceManager.GetString("strNoDataToExport", resourceCulture);
            }
        }
        
        public static string StrNodeId {
            get {
                return ResourceManager.GetString("StrNodeId", resourceCulture);
            }
        }
        
        public static string StrNoDestinationToAssign {
            get {
                return ResourceManager.GetString("StrNoDestinationToAssign", resourceCulture);
            }
        }
        
        public static string strNoEnoughRAMIsAvailableinPlan {
            get {
                return ResourceManager.GetString("strNoEnoughRAMIsAvailableinPlan", resourceCulture);
            }
        }
        
        public static string strNoEnoughRAMisfreeonserver {
            get {
                return ResourceManager.GetString("strNoEnoughRAMisfreeonserver", resourceCulture);
            }
        }
        
        public static string strNoEnoughRAMtoProvisionVPS {
            get {
                return ResourceManager.GetString("strNoEnoughRAMtoProvisionVPS", resourceCulture);
            }
        }
        
        public static string strNoEnoughVHDSapceisfreeonserver {
            get {
                return ResourceManager.GetString("strNoEnoughVHDSapceisfreeonserver", resourceCulture);
            }
        }
        
        public static string strNoEnoughVirtualProcessorAreAvailbleonServer {
            get {
                return ResourceManager.GetString("strNoEnoughVirtualProcessorAreAvailbleonServer", resourceCulture);
            }
        }
        
        public static string strNoFollowUpPlanFound {
            get {
                return ResourceManager.GetString("strNoFollowUpPlanFound", resourceCulture);
            }
        }
        
        public static string strNoFollowUpPlanofCountry {
            get {
                return ResourceManager.GetString("strNoFollowUpPlanofCountry", resourceCulture);
            }
        }
        
        public static string strNoFreeSpaceIsAvailableInVHDLocations {
            get {
                return ResourceManager.GetString("strNoFreeSpaceIsAvailableInVHDLocations", resourceCulture);
            }
        }
        
        public static string strNoItemInBatch {
            get {
                return ResourceManager.GetString("strNoItemInBatch", resourceCulture);
            }
        }
        
        public static string strNoLicenseToAssign {
            get {
                return ResourceManager.GetString("strNoLicenseToAssign", resourceCulture);
            }
        }
        
        public static string strNoNatedPublicAddresses {
            get {
                return ResourceManager.GetString("strNoNatedPublicAddresses", resourceCulture);
            }
        }
        
        public static string strNone {
            get {
                return ResourceManager.GetString("strNone", resourceCulture);
            }
        }
        
        public static string strNoNICFoundOnVirtualMachine {
            get {
                return ResourceManager.GetString("strNoNICFoundOnVirtualMachine", resourceCulture);
            }
        }
        
        public static string strNonMailing {
            get {
                return ResourceManager.GetString("strNonMailing", resourceCulture);
            }
        }
        
        public static string StrNonRenewable {
            get {
                return ResourceManager.GetString("StrNonRenewable", resourceCulture);
            }
        }
        
        public static string strNoO365PhoneAvailable {
            get {
                return ResourceManager.GetString("strNoO365PhoneAvailable", resourceCulture);
            }
        }
        
        public static string strNoO365UserAvailable {
            get {
                return ResourceManager.GetString("strNoO365UserAvailable", resourceCulture);
            }
        }
        
        public static string strNoOfAllowedPoliciesExceed {
            get {
                return ResourceManager.GetString("strNoOfAllowedPoliciesExceed", resourceCulture);
            }
        }
        
        public static string strNoofAllowedVMsarefullonServer {
            get {
                return ResourceManager.GetString("strNoofAllowedVMsarefullonServer", resourceCulture);
            }
        }
        
        public static string strNoOfBranches {
            get {
                return ResourceManager.GetString("strNoOfBranches", resourceCulture);
            }
        }
        
        public static string strNoofDisks {
            get {
                return ResourceManager.GetString("strNoofDisks", resourceCulture);
            }
        }
        
        public static string strNoOfExportPSTAllowed {
            get {
                return ResourceManager.GetString("strNoOfExportPSTAllowed", resourceCulture);
            }
        }
        
        public static string strNoOfImportPSTAllowed {
            get {
                return ResourceManager.GetString("strNoOfImportPSTAllowed", resourceCulture);
            }
        }
        
        public static string strNoOfkilledSessions {
            get {
                return ResourceManager.GetString("strNoOfkilledSessions", resourceCulture);
            }
        }
        
        public static string strNoOfSelectedPrivateIPsCheckMessage {
            get {
                return ResourceManager.GetString("strNoOfSelectedPrivateIPsCheckMessage", resourceCulture);
            }
        }
        
        public static string strNoOfSelectedPublicIPsCheckMessage {
            get {
                return ResourceManager.GetString("strNoOfSelectedPublicIPsCheckMessage", resourceCulture);
            }
        }
        
        public static string strNoOfSessiondeleted {
            get {
                return ResourceManager.GetString("strNoOfSessiondeleted", resourceCulture);
            }
        }
        
        public static string strNoofSubscribersPhoneNumbers {
            get {
                return ResourceManager.GetString("strNoofSubscribersPhoneNumbers", resourceCulture);
            }
        }
        
        public static string strNoofUsers {
            get {
                return ResourceManager.GetString("strNoofUsers", resourceCulture);
            }
        }
        
        public static string strNoofVMsallowedonthisserver {
            get {
                return ResourceManager.GetString("strNoofVMsallowedonthisserver", resourceCulture);
            }
        }
        
        public static string strNoOrgAvailble {
            get {
                return ResourceManager.GetString("strNoOrgAvailble", resourceCulture);
            }
        }
        
        public static string strNoPackageAddonInDB {
            get {
                return ResourceManager.GetString("strNoPackageAddonInDB", resourceCulture);
            }
        }
        
        public static string strNoPackageFoundOfO365 {
            get {
                return ResourceManager.GetString("strNoPackageFoundOfO365", resourceCulture);
            }
        }
        
        public static string strNoPackageHostedVoice {
            get {
                return ResourceManager.GetString("strNoPackageHostedVoice", resourceCulture);
            }
        }
        
        public static string strNoPhoneAddOn {
            get {
                return ResourceManager.GetString("strNoPhoneAddOn", resourceCulture);
            }
        }
        
        public static string strNoPolicy {
            get {
                return ResourceManager.GetString("strNoPolicy", resourceCulture);
            }
        }
        
        public static string strNoProfileTenantInfoVerificationError {
            get {
                return ResourceManager.GetString("strNoProfileTenantInfoVerificationError", resourceCulture);
            }
        }
        
        public static string strNoRDSHPlanFound {
            get {
                return ResourceManager.GetString("strNoRDSHPlanFound", resourceCulture);
            }
        }
        
        public static string strNoRDSPlanFound {
            get {
                return ResourceManager.GetString("strNoRDSPlanFound", resourceCulture);
            }
        }
        
        public static string strNoRecord {
            get {
                return ResourceManager.GetString("strNoRecord", resourceCulture);
            }
        }
        
        public static string strNoResourceToAssign {
            get {
                return ResourceManager.GetString("strNoResourceToAssign", resourceCulture);
            }
        }
        
        public static string strNormalization {
            get {
                return ResourceManager.GetString("strNormalization", resourceCulture);
            }
        }
        
        public static string strNormalizationRule {
            get {
                return ResourceManager.GetString("strNormalizationRule", resourceCulture);
            }
        }
        
        public static string strNoSessionSelectedToDelete {
            get {
                return ResourceManager.GetString("strNoSessionSelectedToDelete", resourceCulture);
            }
        }
        
        public static string strNoSessionSelectedToKill {
            get {
                return ResourceManager.GetString("strNoSessionSelectedToKill", resourceCulture);
            }
        }
        
        public static string strNoSettingchanged {
            get {
                return ResourceManager.GetString("strNoSettingchanged", resourceCulture);
            }
        }
        
        public static string strNoSIPPlanFound {
            get {
                return ResourceManager.GetString("strNoSIPPlanFound", resourceCulture);
            }
        }
        
        public static string strNoStorageLocationForCustomer {
            get {
                return ResourceManager.GetString("strNoStorageLocationForCustomer", resourceCulture);
            }
        }
        
        public static string strNoSuchUserExist {
            get {
                return ResourceManager.GetString("strNoSuchUserExist", resourceCulture);
            }
        }
        
        public static string strNotAllowed {
            get {
                return ResourceManager.GetString("strNotAllowed", resourceCulture);
            }
        }
        
        public static string strNotApplied {
            get {
                return ResourceManager.GetString("strNotApplied", resourceCulture);
            }
        }
        
        public static string strNotAvailabeFor {
            get {
                return ResourceManager.GetString("strNotAvailabeFor", resourceCulture);
            }
        }
        
        public static string strNotConfigured {
            get {
                return ResourceManager.GetString("strNotConfigured", resourceCulture);
            }
        }
        
        public static string strNotDeleted {
            get {
                return ResourceManager.GetString("strNotDeleted", resourceCulture);
            }
        }
        
        public static string strNote {
            get {
                return ResourceManager.GetString("strNote", resourceCulture);
            }
        }
        
        public static string strNoteForDBChangeinPublicFolderMailbox {
            get {
                return ResourceManager.GetString("strNoteForDBChangeinPublicFolderMailbox", resourceCulture);
            }
        }
        
        public static string strNoteForUsermandatoryFields {
            get {
                return ResourceManager.GetString("strNoteForUsermandatoryFields", resourceCulture);
            }
        }
        
        public static string strNoteForUsermandatoryFieldsDeem {
            get {
                return ResourceManager.GetString("strNoteForUsermandatoryFieldsDeem", resourceCulture);
            }
        }
        
        public static string strNoteForUsermandatoryFieldsDeemUpdateCase {
            get {
                return ResourceManager.GetString("strNoteForUsermandatoryFieldsDeemUpdateCase", resourceCulture);
            }
        }
        
        public static string strNoteForUsermandatoryFieldsUpdateCase {
            get {
                return ResourceManager.GetString("strNoteForUsermandatoryFieldsUpdateCase", resourceCulture);
            }
        }
        
        public static string strNoteToInactiveSubscriber {
            get {
                return ResourceManager.GetString("strNoteToInactiveSubscriber", resourceCulture);
            }
        }
        
        public static string strNotExist {
            get {
                return ResourceManager.GetString("strNotExist", resourceCulture);
            }
        }
        
        public static string strNotFound {
            get {
                return ResourceManager.GetString("strNotFound", resourceCulture);
            }
        }
        
        public static string strNotice4NestedOU {
            get {
                return ResourceManager.GetString("strNotice4NestedOU", resourceCulture);
            }
        }
        
        public static string strNotResent {
            get {
                return ResourceManager.GetString("strNotResent", resourceCulture);
            }
        }
        
        public static string strNotValidUserOrLicense {
            get {
                return ResourceManager.GetString("strNotValidUserOrLicense", resourceCulture);
            }
        }
        
        public static string strNoUserMatchFound {
            get {
                return ResourceManager.GetString("strNoUserMatchFound", resourceCulture);
            }
        }
        
        public static string strNoUserToAssign {
            get {
                return ResourceManager.GetString("strNoUserToAssign", resourceCulture);
            }
        }
        
        public static string strNoUserWithPhoneLic {
            get {
                return ResourceManager.GetString("strNoUserWithPhoneLic", resourceCulture);
            }
        }
        
        public static string strNoVHDLocationsFoundInServerGroup {
            get {
                return ResourceManager.GetString("strNoVHDLocationsFoundInServerGroup", resourceCulture);
            }
        }
        
        public static string strNoVirtualSwitchAvailable {
            get {
                return ResourceManager.GetString("strNoVirtualSwitchAvailable", resourceCulture);
            }
        }
        
        public static string strNoVlanAvailableProvisionVlansFirst {
            get {
                return ResourceManager.GetString("strNoVlanAvailableProvisionVlansFirst", resourceCulture);
            }
        }
        
        public static string strNoVoicePolicyAvailable {
            get {
                return ResourceManager.GetString("strNoVoicePolicyAvailable", resourceCulture);
            }
        }
        
        public static string strNoVSwitchFoundOnServer {
            get {
                return ResourceManager.GetString("strNoVSwitchFoundOnServer", resourceCulture);
            }
        }
        
        public static string strNoWFHPlanFound {
            get {
                return ResourceManager.GetString("strNoWFHPlanFound", resourceCulture);
            }
        }
        
        public static string strNoWorkFlowForEnabledModule {
            get {
                return ResourceManager.GetString("strNoWorkFlowForEnabledModule", resourceCulture);
            }
        }
        
        public static string strNowstartingprocessingeachmailbox {
            get {
                return ResourceManager.GetString("strNowstartingprocessingeachmailbox", resourceCulture);
            }
        }
        
        public static string strNumber {
            get {
                return ResourceManager.GetString("strNumber", resourceCulture);
            }
        }
        
        public static string strNumberAssignment {
            get {
                return ResourceManager.GetString("strNumberAssignment", resourceCulture);
            }
        }
        
        public static string strNumberMaskingatThirdParties {
            get {
                return ResourceManager.GetString("strNumberMaskingatThirdParties", resourceCulture);
            }
        }
        
        public static string strNumberNotValid {
            get {
                return ResourceManager.GetString("strNumberNotValid", resourceCulture);
            }
        }
        
        public static string strNumberofActivationsPossible {
            get {
                return ResourceManager.GetString("strNumberofActivationsPossible", resourceCulture);
            }
        }
        
        public static string strNumberofActivationsReadOnly {
            get {
                return ResourceManager.GetString("strNumberofActivationsReadOnly", resourceCulture);
            }
        }
        
        public static string strNumberofActivationsReadOnlyUsed {
            get {
                return ResourceManager.GetString("strNumberofActivationsReadOnlyUsed", resourceCulture);
            }
        }
        
        public static string strNumberofDomainsAllowed {
            get {
                return ResourceManager.GetString("strNumberofDomainsAllowed", resourceCulture);
            }
        }
        
        public static string strNumberOfHost {
            get {
                return ResourceManager.GetString("strNumberOfHost", resourceCulture);
            }
        }
        
        public static string strNumberOfResourceUsersAllowed {
            get {
                return ResourceManager.GetString("strNumberOfResourceUsersAllowed", resourceCulture);
            }
        }
        
        public static string strNumberofresourceVoicePolicy {
            get {
                return ResourceManager.GetString("strNumberofresourceVoicePolicy", resourceCulture);
            }
        }
        
        public static string strNumberOfThreadsToRunSimultaneously {
            get {
                return ResourceManager.GetString("strNumberOfThreadsToRunSimultaneously", resourceCulture);
            }
        }
        
        public static string strNumberofUsersAllowed {
            get {
                return ResourceManager.GetString("strNumberofUsersAllowed", resourceCulture);
            }
        }
        
        public static string strO365AddSubsNoOfferMsg {
            get {
                return ResourceManager.GetString("strO365AddSubsNoOfferMsg", resourceCulture);
            }
        }
        
        public static string StrO365ConsentHelpContent {
            get {
                return ResourceManager.GetString("StrO365ConsentHelpContent", resourceCulture);
            }
        }
        
        public static string StrO365ConsentHelpTitle {
            get {
                return ResourceManager.GetString("StrO365ConsentHelpTitle", resourceCulture);
            }
        }
        
        public static string strO365CreditToAccountOption {
            get {
                return ResourceManager.GetString("strO365CreditToAccountOption", resourceCulture);
            }
        }
        
        public static string strO365Domain {
            get {
                return ResourceManager.GetString("strO365Domain", resourceCulture);
            }
        }
        
        public static string strO365DomainAddJobMsg {
            get {
                return ResourceManager.GetString("strO365DomainAddJobMsg", resourceCulture);
            }
        }
        
        public static string strO365DomainAddQuotaError {
            get {
                return ResourceManager.GetString("strO365DomainAddQuotaError", resourceCulture);
            }
        }
        
        public static string strO365Domainalreadyexist {
            get {
                return ResourceManager.GetString("strO365Domainalreadyexist", resourceCulture);
            }
        }
        
        public static string strO365DRRemovingConfirmation {
            get {
                return ResourceManager.GetString("strO365DRRemovingConfirmation", resourceCulture);
            }
        }
        
        public static string strO365Hosting {
            get {
                return ResourceManager.GetString("strO365Hosting", resourceCulture);
            }
        }
        
        public static string strO365HostingDescription {
            get {
                return ResourceManager.GetString("strO365HostingDescription", resourceCulture);
            }
        }
        
        public static string strO365HostingMenu {
            get {
                return ResourceManager.GetString("strO365HostingMenu", resourceCulture);
            }
        }
        
        public static string strO365HostingTitle {
            get {
                return ResourceManager.GetString("strO365HostingTitle", resourceCulture);
            }
        }
        
        public static string strO365LinkedADUserVerificationError {
            get {
                return ResourceManager.GetString("strO365LinkedADUserVerificationError", resourceCulture);
            }
        }
        
        public static string strO365PartnerProfile {
            get {
                return ResourceManager.GetString("strO365PartnerProfile", resourceCulture);
            }
        }
        
        public static string strO365Products {
            get {
                return ResourceManager.GetString("strO365Products", resourceCulture);
            }
        }
        
        public static string strO365RemovedFromMS {
            get {
                return ResourceManager.GetString("strO365RemovedFromMS", resourceCulture);
            }
        }
        
        public static string strO365SubscriptionUpgradeTypeOnlyNote {
            get {
                return ResourceManager.GetString("strO365SubscriptionUpgradeTypeOnlyNote", resourceCulture);
            }
        }
        
        public static string strO365SubscriptionUpgradeTypeWithLicenses {
            get {
                return ResourceManager.GetString("strO365SubscriptionUpgradeTypeWithLicenses", resourceCulture);
            }
        }
        
        public static string strO365SubsUsageRpt {
            get {
                return ResourceManager.GetString("strO365SubsUsageRpt", resourceCulture);
            }
        }
        
        public static string strO365SvcCancelConfirmation {
            get {
                return ResourceManager.GetString("strO365SvcCancelConfirmation", resourceCulture);
            }
        }
        
        public static string strO365SvcCancelWarning {
            get {
                return ResourceManager.GetString("strO365SvcCancelWarning", resourceCulture);
            }
        }
        
        public static string strO365UserNoTeamLicense {
            get {
                return ResourceManager.GetString("strO365UserNoTeamLicense", resourceCulture);
            }
        }
        
        public static string strOAuth2 {
            get {
                return ResourceManager.GetString("strOAuth2", resourceCulture);
            }
        }
        
        public static string strOfferAddons {
            get {
                return ResourceManager.GetString("strOfferAddons", resourceCulture);
            }
        }
        
        public static string strOfferCustomDescription {
            get {
                return ResourceManager.GetString("strOfferCustomDescription", resourceCulture);
            }
        }
        
        public static string strOfferCustomName {
            get {
                return ResourceManager.GetString("strOfferCustomName", resourceCulture);
            }
        }
        
        public static string strOfferID {
            get {
                return ResourceManager.GetString("strOfferID", resourceCulture);
            }
        }
        
        public static string strOfferImportMissingFileError {
            get {
                return ResourceManager.GetString("strOfferImportMissingFileError", resourceCulture);
            }
        }
        
        public static string strOfferName {
            get {
                return ResourceManager.GetString("strOfferName", resourceCulture);
            }
        }
        
        public static string strOffers {
            get {
                return ResourceManager.GetString("strOffers", resourceCulture);
            }
        }
        
        public static string strOffersFoundForCurrencies {
            get {
                return ResourceManager.GetString("strOffersFoundForCurrencies", resourceCulture);
            }
        }
        
        public static string strOffersPricesImportMissingFileError {
            get {
                return ResourceManager.GetString("strOffersPricesImportMissingFileError", resourceCulture);
            }
        }
        
        public static string strOffice {
            get {
                return ResourceManager.GetString("strOffice", resourceCulture);
            }
        }
        
        public static string strOffice365HostingAccountForm {
            get {
                return ResourceManager.GetString("strOffice365HostingAccountForm", resourceCulture);
            }
        }
        
        public static string strOffice365HostingProducts {
            get {
                return ResourceManager.GetString("strOffice365HostingProducts", resourceCulture);
            }
        }
        
        public static string strOffice365HostingServicepackagesThatYouCanRelyMessage {
            get {
                return ResourceManager.GetString("strOffice365HostingServicepackagesThatYouCanRelyMessage", resourceCulture);
            }
        }
        
        public static string strOffice365Pro {
            get {
                return ResourceManager.GetString("strOffice365Pro", resourceCulture);
            }
        }
        
        public static string StrOffice365TXTrecordnotificationEmail {
            get {
                return ResourceManager.GetString("StrOffice365TXTrecordnotificationEmail", resourceCulture);
            }
        }
        
        public static string strOfficeLocation {
            get {
                return ResourceManager.GetString("strOfficeLocation", resourceCulture);
            }
        }
        
        public static string strOfflinePayment {
            get {
                return ResourceManager.GetString("strOfflinePayment", resourceCulture);
            }
        }
        
        public static string strOK {
            get {
                return ResourceManager.GetString("strOK", resourceCulture);
            }
        }
        
        public static string strOldPassword {
            get {
                return ResourceManager.GetString("strOldPassword", resourceCulture);
            }
        }
        
        public static string strOldPasswordIsIncorrect {
            get {
                return ResourceManager.GetString("strOldPasswordIsIncorrect", resourceCulture);
            }
        }
        
        public static string strOnCancelationRemoveVM {
            get {
                return ResourceManager.GetString("strOnCancelationRemoveVM", resourceCulture);
            }
        }
        
        public static string strOnHold {
            get {
                return ResourceManager.GetString("strOnHold", resourceCulture);
            }
        }
        
        public static string strOnlinePayment {
            get {
                return ResourceManager.GetString("strOnlinePayment", resourceCulture);
            }
        }
        
        public static string strOnlyAvailableStandAloneServerSetup {
            get {
                return ResourceManager.GetString("strOnlyAvailableStandAloneServerSetup", resourceCulture);
            }
        }
        
        public static string strOnlyNumbersAllowed {
            get {
                return ResourceManager.GetString("strOnlyNumbersAllowed", resourceCulture);
            }
        }
        
        public static string strOnlyWindowsServersAndMachinescanbeaddedformonitoring {
            get {
                return ResourceManager.GetString("strOnlyWindowsServersAndMachinescanbeaddedformonitoring", resourceCulture);
            }
        }
        
        public static string strOperations {
            get {
                return ResourceManager.GetString("strOperations", resourceCulture);
            }
        }
        
        public static string strOperationSuccessfullBackendWillTakeTimeToUpdate {
            get {
                return ResourceManager.GetString("strOperationSuccessfullBackendWillTakeTimeToUpdate", resourceCulture);
            }
        }
        
        public static string strOrderForm {
            get {
                return ResourceManager.GetString("strOrderForm", resourceCulture);
            }
        }
        
        public static string strOrderFormCustomText {
            get {
                return ResourceManager.GetString("strOrderFormCustomText", resourceCulture);
            }
        }
        
        public static string strOREnterNumber {
            get {
                return ResourceManager.GetString("strOREnterNumber", resourceCulture);
            }
        }
        
        public static string strOrfurtherDetails {
            get {
                return ResourceManager.GetString("strOrfurtherDetails", resourceCulture);
            }
        }
        
        public static string strOrg {
            get {
                return ResourceManager.GetString("strOrg", resourceCulture);
            }
        }
    }
}
