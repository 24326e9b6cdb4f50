namespace Resources {
    public partial class Content {
        
        public static string strAllocationType {
            get {
                return ResourceManager.GetString("strAllocationType", resourceCulture);
            }
        }
        
        public static string strAllowAccessToProvider {
            get {
                return ResourceManager.GetString("strAllowAccessToProvider", resourceCulture);
            }
        }
        
        public static string strAllowActivityListing {
            get {
                return ResourceManager.GetString("strAllowActivityListing", resourceCulture);
            }
        }
        
        public static string strAllowActivityTemplateManagement {
            get {
                return ResourceManager.GetString("strAllowActivityTemplateManagement", resourceCulture);
            }
        }
        
        public static string strAllowAddLead {
            get {
                return ResourceManager.GetString("strAllowAddLead", resourceCulture);
            }
        }
        
        public static string strAllowAddListmember {
            get {
                return ResourceManager.GetString("strAllowAddListmember", resourceCulture);
            }
        }
        
        public static string strAllowAddRemoveApps {
            get {
                return ResourceManager.GetString("strAllowAddRemoveApps", resourceCulture);
            }
        }
        
        public static string strAllowADTempMgt {
            get {
                return ResourceManager.GetString("strAllowADTempMgt", resourceCulture);
            }
        }
        
        public static string strAllowAuditing {
            get {
                return ResourceManager.GetString("strAllowAuditing", resourceCulture);
            }
        }
        
        public static string strAllowCaching {
            get {
                return ResourceManager.GetString("strAllowCaching", resourceCulture);
            }
        }
        
        public static string strAllowChannelMentions {
            get {
                return ResourceManager.GetString("strAllowChannelMentions", resourceCulture);
            }
        }
        
        public static string strAllowComplianceManagement {
            get {
                return ResourceManager.GetString("strAllowComplianceManagement", resourceCulture);
            }
        }
        
        public static string strAllowConflictingMeetingRequests {
            get {
                return ResourceManager.GetString("strAllowConflictingMeetingRequests", resourceCulture);
            }
        }
        
        public static string strAllowContactToChangePassword {
            get {
                return ResourceManager.GetString("strAllowContactToChangePassword", resourceCulture);
            }
        }
        
        public static string strAllowCreateUpdateChannels {
            get {
                return ResourceManager.GetString("strAllowCreateUpdateChannels", resourceCulture);
            }
        }
        
        public static string strAllowCreateUpdateRemoveConnectors {
            get {
                return ResourceManager.GetString("strAllowCreateUpdateRemoveConnectors", resourceCulture);
            }
        }
        
        public static string strAllowCreateUpdateRemoveTabs {
            get {
                return ResourceManager.GetString("strAllowCreateUpdateRemoveTabs", resourceCulture);
            }
        }
        
        public static string strAllowCustomerToChangePassword {
            get {
                return ResourceManager.GetString("strAllowCustomerToChangePassword", resourceCulture);
            }
        }
        
        public static string strAllowCustomMemes {
            get {
                return ResourceManager.GetString("strAllowCustomMemes", resourceCulture);
            }
        }
        
        public static string strAllowDeleteChannels {
            get {
                return ResourceManager.GetString("strAllowDeleteChannels", resourceCulture);
            }
        }
        
        public static string strAllowDistributionListAdd {
            get {
                return ResourceManager.GetString("strAllowDistributionListAdd", resourceCulture);
            }
        }
        
        public static string strAllowDistributionListEdit {
            get {
                return ResourceManager.GetString("strAllowDistributionListEdit", resourceCulture);
            }
        }
        
        public static string strAllowDistributionListRemove {
            get {
                return ResourceManager.GetString("strAllowDistributionListRemove", resourceCulture);
            }
        }
        
        public static string strAllowDLEmaillAddressAdd {
            get {
                return ResourceManager.GetString("strAllowDLEmaillAddressAdd", resourceCulture);
            }
        }
        
        public static string strAllowDLEmaillAddressEdit {
            get {
                return ResourceManager.GetString("strAllowDLEmaillAddressEdit", resourceCulture);
            }
        }
        
        public static string strAllowDLEmaillAddressRemove {
            get {
                return ResourceManager.GetString("strAllowDLEmaillAddressRemove", resourceCulture);
            }
        }
        
        public static string strAllowed {
            get {
                return ResourceManager.GetString("strAllowed", resourceCulture);
            }
        }
        
        public static string strAllowEditLead {
            get {
                return ResourceManager.GetString("strAllowEditLead", resourceCulture);
            }
        }
        
        public static string strAllowedPerMonth {
            get {
                return ResourceManager.GetString("strAllowedPerMonth", resourceCulture);
            }
        }
        
        public static string strAllowEmailAddress {
            get {
                return ResourceManager.GetString("strAllowEmailAddress", resourceCulture);
            }
        }
        
        public static string strAllowExportDistributionListToExcel {
            get {
                return ResourceManager.GetString("strAllowExportDistributionListToExcel", resourceCulture);
            }
        }
        
        public static string strAllowExportDynamicDistributionList {
            get {
                return ResourceManager.GetString("strAllowExportDynamicDistributionList", resourceCulture);
            }
        }
        
        public static string strAllowExportMailboxForwarding {
            get {
                return ResourceManager.GetString("strAllowExportMailboxForwarding", resourceCulture);
            }
        }
        
        public static string strAllowExportMailboxPermissions {
            get {
                return ResourceManager.GetString("strAllowExportMailboxPermissions", resourceCulture);
            }
        }
        
        public static string strAllowExportMembersReport {
            get {
                return ResourceManager.GetString("strAllowExportMembersReport", resourceCulture);
            }
        }
        
        public static string strAllowGiphy {
            get {
                return ResourceManager.GetString("strAllowGiphy", resourceCulture);
            }
        }
        
        public static string strAllowInPlaceHold {
            get {
                return ResourceManager.GetString("strAllowInPlaceHold", resourceCulture);
            }
        }
        
        public static string strAllowLeadViewsManagement {
            get {
                return ResourceManager.GetString("strAllowLeadViewsManagement", resourceCulture);
            }
        }
        
        public static string strAllowMailContactAdd {
            get {
                return ResourceManager.GetString("strAllowMailContactAdd", resourceCulture);
            }
        }
        
        public static string strAllowMailContactEdit {
            get {
                return ResourceManager.GetString("strAllowMailContactEdit", resourceCulture);
            }
        }
        
        public static string strAllowMailContactRemove {
            get {
                return ResourceManager.GetString("strAllowMailContactRemove", resourceCulture);
            }
        }
        
        public static string strAllowMessageApprovalEdit {
            get {
                return ResourceManager.GetString("strAllowMessageApprovalEdit", resourceCulture);
            }
        }
        
        public static string strAllowMobileDevicesListing {
            get {
                return ResourceManager.GetString("strAllowMobileDevicesListing", resourceCulture);
            }
        }
        
        public static string strAllowNumberPorting {
            get {
                return ResourceManager.GetString("strAllowNumberPorting", resourceCulture);
            }
        }
        
        public static string strAllowOwnerDeleteMessages {
            get {
                return ResourceManager.GetString("strAllowOwnerDeleteMessages", resourceCulture);
            }
        }
        
        public static string strAllowPSTExport {
            get {
                return ResourceManager.GetString("strAllowPSTExport", resourceCulture);
            }
        }
        
        public static string strAllowPSTImport {
            get {
                return ResourceManager.GetString("strAllowPSTImport", resourceCulture);
            }
        }
        
        public static string strAllowPublicFolderAdd {
            get {
                return ResourceManager.GetString("strAllowPublicFolderAdd", resourceCulture);
            }
        }
        
        public static string strAllowPublicFolderEdit {
            get {
                return ResourceManager.GetString("strAllowPublicFolderEdit", resourceCulture);
            }
        }
        
        public static string strAllowPublicFolderRemove {
            get {
                return ResourceManager.GetString("strAllowPublicFolderRemove", resourceCulture);
            }
        }
        
        public static string strAllowRemoveLead {
            get {
                return ResourceManager.GetString("strAllowRemoveLead", resourceCulture);
            }
        }
        
        public static string strAllowRemoveListMember {
            get {
                return ResourceManager.GetString("strAllowRemoveListMember", resourceCulture);
            }
        }
        
        public static string strAllowSaleMangement {
            get {
                return ResourceManager.GetString("strAllowSaleMangement", resourceCulture);
            }
        }
        
        public static string strAllowServiceDirectorGeneralSection {
            get {
                return ResourceManager.GetString("strAllowServiceDirectorGeneralSection", resourceCulture);
            }
        }
        
        public static string strAllowSharePointGroupActions {
            get {
                return ResourceManager.GetString("strAllowSharePointGroupActions", resourceCulture);
            }
        }
        
        public static string strAllowSharePointImport {
            get {
                return ResourceManager.GetString("strAllowSharePointImport", resourceCulture);
            }
        }
        
        public static string strAllowStickersAndMemes {
            get {
                return ResourceManager.GetString("strAllowStickersAndMemes", resourceCulture);
            }
        }
        
        public static string strAllowTeamMentions {
            get {
                return ResourceManager.GetString("strAllowTeamMentions", resourceCulture);
            }
        }
        
        public static string strAllowToAddActivity {
            get {
                return ResourceManager.GetString("strAllowToAddActivity", resourceCulture);
            }
        }
        
        public static string strAllowToAddPhoneNumbers {
            get {
                return ResourceManager.GetString("strAllowToAddPhoneNumbers", resourceCulture);
            }
        }
        
        public static string strAllowtoDistributionListMembership {
            get {
                return ResourceManager.GetString("strAllowtoDistributionListMembership", resourceCulture);
            }
        }
        
        public static string StrAllowToManageADUserCertificates {
            get {
                return ResourceManager.GetString("StrAllowToManageADUserCertificates", resourceCulture);
            }
        }
        
        public static string strAllowToManageDL {
            get {
                return ResourceManager.GetString("strAllowToManageDL", resourceCulture);
            }
        }
        
        public static string strAllowToManageDLEmailAddress {
            get {
                return ResourceManager.GetString("strAllowToManageDLEmailAddress", resourceCulture);
            }
        }
        
        public static string strAllowToManageMailUser {
            get {
                return ResourceManager.GetString("strAllowToManageMailUser", resourceCulture);
            }
        }
        
        public static string strAllowToMoveVM {
            get {
                return ResourceManager.GetString("strAllowToMoveVM", resourceCulture);
            }
        }
        
        public static string strAllowToRemoveActivity {
            get {
                return ResourceManager.GetString("strAllowToRemoveActivity", resourceCulture);
            }
        }
        
        public static string strAllowToRunGroupJob {
            get {
                return ResourceManager.GetString("strAllowToRunGroupJob", resourceCulture);
            }
        }
        
        public static string strAllowToSetPassword {
            get {
                return ResourceManager.GetString("strAllowToSetPassword", resourceCulture);
            }
        }
        
        public static string strAllowToUpdateReceiptSetting {
            get {
                return ResourceManager.GetString("strAllowToUpdateReceiptSetting", resourceCulture);
            }
        }
        
        public static string strAllowToUpdateSignature {
            get {
                return ResourceManager.GetString("strAllowToUpdateSignature", resourceCulture);
            }
        }
        
        public static string strAllowtoviewVMdetails {
            get {
                return ResourceManager.GetString("strAllowtoviewVMdetails", resourceCulture);
            }
        }
        
        public static string strAllowUserDeleteMessages {
            get {
                return ResourceManager.GetString("strAllowUserDeleteMessages", resourceCulture);
            }
        }
        
        public static string strAllowUserEditMessages {
            get {
                return ResourceManager.GetString("strAllowUserEditMessages", resourceCulture);
            }
        }
        
        public static string strAllowVoiceMgt {
            get {
                return ResourceManager.GetString("strAllowVoiceMgt", resourceCulture);
            }
        }
        
        public static string strAllowVPSGroupActions {
            get {
                return ResourceManager.GetString("strAllowVPSGroupActions", resourceCulture);
            }
        }
        
        public static string strAllowVPSImport {
            get {
                return ResourceManager.GetString("strAllowVPSImport", resourceCulture);
            }
        }
        
        public static string StrAllPayments {
            get {
                return ResourceManager.GetString("StrAllPayments", resourceCulture);
            }
        }
        
        public static string strAllSessions {
            get {
                return ResourceManager.GetString("strAllSessions", resourceCulture);
            }
        }
        
        public static string strAlreadyExists {
            get {
                return ResourceManager.GetString("strAlreadyExists", resourceCulture);
            }
        }
        
        public static string strAlternateEmailisnotvalid {
            get {
                return ResourceManager.GetString("strAlternateEmailisnotvalid", resourceCulture);
            }
        }
        
        public static string strAlternateEmailNotAvailble {
            get {
                return ResourceManager.GetString("strAlternateEmailNotAvailble", resourceCulture);
            }
        }
        
        public static string strAmount {
            get {
                return ResourceManager.GetString("strAmount", resourceCulture);
            }
        }
        
        public static string strAnonymityCLIR {
            get {
                return ResourceManager.GetString("strAnonymityCLIR", resourceCulture);
            }
        }
        
        public static string strAnonymous {
            get {
                return ResourceManager.GetString("strAnonymous", resourceCulture);
            }
        }
        
        public static string strAnswer {
            get {
                return ResourceManager.GetString("strAnswer", resourceCulture);
            }
        }
        
        public static string strAnswerInvalid {
            get {
                return ResourceManager.GetString("strAnswerInvalid", resourceCulture);
            }
        }
        
        public static string strAnswerRequired {
            get {
                return ResourceManager.GetString("strAnswerRequired", resourceCulture);
            }
        }
        
        public static string strAnswerTheQ {
            get {
                return ResourceManager.GetString("strAnswerTheQ", resourceCulture);
            }
        }
        
        public static string strAny {
            get {
                return ResourceManager.GetString("strAny", resourceCulture);
            }
        }
        
        public static string StrAnyCategory {
            get {
                return ResourceManager.GetString("StrAnyCategory", resourceCulture);
            }
        }
        
        public static string StrAnyLevel {
            get {
                return ResourceManager.GetString("StrAnyLevel", resourceCulture);
            }
        }
        
        public static string StrAnyProductType {
            get {
                return ResourceManager.GetString("StrAnyProductType", resourceCulture);
            }
        }
        
        public static string StrAnyPublisher {
            get {
                return ResourceManager.GetString("StrAnyPublisher", resourceCulture);
            }
        }
        
        public static string StrAnyRenewal {
            get {
                return ResourceManager.GetString("StrAnyRenewal", resourceCulture);
            }
        }
        
        public static string strApplicationID {
            get {
                return ResourceManager.GetString("strApplicationID", resourceCulture);
            }
        }
        
        public static string strApplicationKey {
            get {
                return ResourceManager.GetString("strApplicationKey", resourceCulture);
            }
        }
        
        public static string strAppliedTo {
            get {
                return ResourceManager.GetString("strAppliedTo", resourceCulture);
            }
        }
        
        public static string strApply {
            get {
                return ResourceManager.GetString("strApply", resourceCulture);
            }
        }
        
        public static string strApplyDNSTemplate {
            get {
                return ResourceManager.GetString("strApplyDNSTemplate", resourceCulture);
            }
        }
        
        public static string strApplyKey {
            get {
                return ResourceManager.GetString("strApplyKey", resourceCulture);
            }
        }
        
        public static string strApplyThisRule {
            get {
                return ResourceManager.GetString("strApplyThisRule", resourceCulture);
            }
        }
        
        public static string strApplyTo {
            get {
                return ResourceManager.GetString("strApplyTo", resourceCulture);
            }
        }
        
        public static string strApplyWindowsProductKey {
            get {
                return ResourceManager.GetString("strApplyWindowsProductKey", resourceCulture);
            }
        }
        
        public static string StrAppPassword {
            get {
                return ResourceManager.GetString("StrAppPassword", resourceCulture);
            }
        }
        
        public static string strApproveOutporting {
            get {
                return ResourceManager.GetString("strApproveOutporting", resourceCulture);
            }
        }
        
        public static string strArchiveMailboxes {
            get {
                return ResourceManager.GetString("strArchiveMailboxes", resourceCulture);
            }
        }
        
        public static string strArchiveWarningSize {
            get {
                return ResourceManager.GetString("strArchiveWarningSize", resourceCulture);
            }
        }
        
        public static string strAreYouSureToDeleteAccountMsg {
            get {
                return ResourceManager.GetString("strAreYouSureToDeleteAccountMsg", resourceCulture);
            }
        }
        
        public static string strAreyousuretodeleteVHDLocation {
            get {
                return ResourceManager.GetString("strAreyousuretodeleteVHDLocation", resourceCulture);
            }
        }
        
        public static string strAreyousuretodeleteVMLocation {
            get {
                return ResourceManager.GetString("strAreyousuretodeleteVMLocation", resourceCulture);
            }
        }
        
        public static string strAscending {
            get {
                return ResourceManager.GetString("strAscending", resourceCulture);
            }
        }
        
        public static string strAskYourProviderForConnector {
            get {
                return ResourceManager.GetString("strAskYourProviderForConnector", resourceCulture);
            }
        }
        
        public static string strAssign {
            get {
                return ResourceManager.GetString("strAssign", resourceCulture);
            }
        }
        
        public static string StrAssignCustomNoToExistingInvoices {
            get {
                return ResourceManager.GetString("StrAssignCustomNoToExistingInvoices", resourceCulture);
            }
        }
        
        public static string StrAssignCustomNoToExistingInvoicesNote {
            get {
                return ResourceManager.GetString("StrAssignCustomNoToExistingInvoicesNote", resourceCulture);
            }
        }
        
        public static string strAssignDirectRouting {
            get {
                return ResourceManager.GetString("strAssignDirectRouting", resourceCulture);
            }
        }
        
        public static string strAssignedPhoneNumbers {
            get {
                return ResourceManager.GetString("strAssignedPhoneNumbers", resourceCulture);
            }
        }
        
        public static string strAssignIPPoolToResellers {
            get {
                return ResourceManager.GetString("strAssignIPPoolToResellers", resourceCulture);
            }
        }
        
        public static string strAssignLicense {
            get {
                return ResourceManager.GetString("strAssignLicense", resourceCulture);
            }
        }
        
        public static string strAssignLicenseMsg {
            get {
                return ResourceManager.GetString("strAssignLicenseMsg", resourceCulture);
            }
        }
        
        public static string strAssignments {
            get {
                return ResourceManager.GetString("strAssignments", resourceCulture);
            }
        }
        
        public static string strAssignnumberorExtension {
            get {
                return ResourceManager.GetString("strAssignnumberorExtension", resourceCulture);
            }
        }
        
        public static string strAssignPhoneExtension {
            get {
                return ResourceManager.GetString("strAssignPhoneExtension", resourceCulture);
            }
        }
        
        public static string StrAssignRolesToEXOApp {
            get {
                return ResourceManager.GetString("StrAssignRolesToEXOApp", resourceCulture);
            }
        }
        
        public static string strAssignSub {
            get {
                return ResourceManager.GetString("strAssignSub", resourceCulture);
            }
        }
        
        public static string strAssociatedPhoneNumbers {
            get {
                return ResourceManager.GetString("strAssociatedPhoneNumbers", resourceCulture);
            }
        }
        
        public static string strAssociateRDSDomain {
            get {
                return ResourceManager.GetString("strAssociateRDSDomain", resourceCulture);
            }
        }
        
        public static string strAssociateSIPDomain {
            get {
                return ResourceManager.GetString("strAssociateSIPDomain", resourceCulture);
            }
        }
        
        public static string strAssociateWFHDomain {
            get {
                return ResourceManager.GetString("strAssociateWFHDomain", resourceCulture);
            }
        }
        
        public static string strAtleastE1E3E5 {
            get {
                return ResourceManager.GetString("strAtleastE1E3E5", resourceCulture);
            }
        }
        
        public static string strAtleastOneVHDLocation {
            get {
                return ResourceManager.GetString("strAtleastOneVHDLocation", resourceCulture);
            }
        }
        
        public static string strAtleastOneVMLocation {
            get {
                return ResourceManager.GetString("strAtleastOneVMLocation", resourceCulture);
            }
        }
        
        public static string strAttach {
            get {
                return ResourceManager.GetString("strAttach", resourceCulture);
            }
        }
        
        public static string strAttachISO {
            get {
                return ResourceManager.GetString("strAttachISO", resourceCulture);
            }
        }
        
        public static string strAttachto {
            get {
                return ResourceManager.GetString("strAttachto", resourceCulture);
            }
        }
        
        public static string strAuditlogentriesremovedays {
            get {
                return ResourceManager.GetString("strAuditlogentriesremovedays", resourceCulture);
            }
        }
        
        public static string strAuditLogsConfig {
            get {
                return ResourceManager.GetString("strAuditLogsConfig", resourceCulture);
            }
        }
        
        public static string strAuthenticationAuthorityEndpoint {
            get {
                return ResourceManager.GetString("strAuthenticationAuthorityEndpoint", resourceCulture);
            }
        }
        
        public static string strAuthFailed {
            get {
                return ResourceManager.GetString("strAuthFailed", resourceCulture);
            }
        }
        
        public static string strAuthFailedByAD {
            get {
                return ResourceManager.GetString("strAuthFailedByAD", resourceCulture);
            }
        }
        
        public static string strAuthorizationRealm {
            get {
                return ResourceManager.GetString("strAuthorizationRealm", resourceCulture);
            }
        }
        
        public static string strAuthorizationUserName {
            get {
                return ResourceManager.GetString("strAuthorizationUserName", resourceCulture);
            }
        }
        
        public static string strAuthViaADAccount {
            get {
                return ResourceManager.GetString("strAuthViaADAccount", resourceCulture);
            }
        }
        
        public static string strAutoAdjustQuotaPackageAddon {
            get {
                return ResourceManager.GetString("strAutoAdjustQuotaPackageAddon", resourceCulture);
            }
        }
        
        public static string strAutoAssignToPrimary {
            get {
                return ResourceManager.GetString("strAutoAssignToPrimary", resourceCulture);
            }
        }
        
        public static string strAutoAttendant {
            get {
                return ResourceManager.GetString("strAutoAttendant", resourceCulture);
            }
        }
        
        public static string strAutocreateadditionaldisks {
            get {
                return ResourceManager.GetString("strAutocreateadditionaldisks", resourceCulture);
            }
        }
        
        public static string StrAutoCreateNew {
            get {
                return ResourceManager.GetString("StrAutoCreateNew", resourceCulture);
            }
        }
        
        public static string StrAutoCreateNewRecipientWhenNotFound {
            get {
                return ResourceManager.GetString("StrAutoCreateNewRecipientWhenNotFound", resourceCulture);
            }
        }
        
        public static string strAutodiscoverFQDN {
            get {
                return ResourceManager.GetString("strAutodiscoverFQDN", resourceCulture);
            }
        }
        
        public static string StrAutoRenewDisabled {
            get {
                return ResourceManager.GetString("StrAutoRenewDisabled", resourceCulture);
            }
        }
        
        public static string StrAutoRenewEnabled {
            get {
                return ResourceManager.GetString("StrAutoRenewEnabled", resourceCulture);
            }
        }
        
        public static string strAutoSelectDatabase {
            get {
                return ResourceManager.GetString("strAutoSelectDatabase", resourceCulture);
            }
        }
        
        public static string StrAutoSignoutADFSOnPanelSignout {
            get {
                return ResourceManager.GetString("StrAutoSignoutADFSOnPanelSignout", resourceCulture);
            }
        }
        
        public static string strAutoStartBatchInstantly {
            get {
                return ResourceManager.GetString("strAutoStartBatchInstantly", resourceCulture);
            }
        }
        
        public static string strAvailableAddons {
            get {
                return ResourceManager.GetString("strAvailableAddons", resourceCulture);
            }
        }
        
        public static string strAvailableResellers {
            get {
                return ResourceManager.GetString("strAvailableResellers", resourceCulture);
            }
        }
        
        public static string strAvailableTo {
            get {
                return ResourceManager.GetString("strAvailableTo", resourceCulture);
            }
        }
        
        public static string strAvailableToAll {
            get {
                return ResourceManager.GetString("strAvailableToAll", resourceCulture);
            }
        }
        
        public static string strAvalaraTax {
            get {
                return ResourceManager.GetString("strAvalaraTax", resourceCulture);
            }
        }
        
        public static string strAverageCPUUsage {
            get {
                return ResourceManager.GetString("strAverageCPUUsage", resourceCulture);
            }
        }
        
        public static string strAverageDiskUsage {
            get {
                return ResourceManager.GetString("strAverageDiskUsage", resourceCulture);
            }
        }
        
        public static string strAverageMailboxSize {
            get {
                return ResourceManager.GetString("strAverageMailboxSize", resourceCulture);
            }
        }
        
        public static string strAverageRAMUsage {
            get {
                return ResourceManager.GetString("strAverageRAMUsage", resourceCulture);
            }
        }
        
        public static string strAvtivePhoneNumbers {
            get {
                return ResourceManager.GetString("strAvtivePhoneNumbers", resourceCulture);
            }
        }
        
        public static string strAvtiveTrunks {
            get {
                return ResourceManager.GetString("strAvtiveTrunks", resourceCulture);
            }
        }
        
        public static string StrAzureADSyncEnabled {
            get {
                return ResourceManager.GetString("StrAzureADSyncEnabled", resourceCulture);
            }
        }
        
        public static string strAzureBillDetail {
            get {
                return ResourceManager.GetString("strAzureBillDetail", resourceCulture);
            }
        }
        
        public static string strAzureEnvironment {
            get {
                return ResourceManager.GetString("strAzureEnvironment", resourceCulture);
            }
        }
        
        public static string strAzureUsageReport {
            get {
                return ResourceManager.GetString("strAzureUsageReport", resourceCulture);
            }
        }
        
        public static string strBadItemsLimit {
            get {
                return ResourceManager.GetString("strBadItemsLimit", resourceCulture);
            }
        }
        
        public static string strBandwidth {
            get {
                return ResourceManager.GetString("strBandwidth", resourceCulture);
            }
        }
        
        public static string strBandWidthAllowed {
            get {
                return ResourceManager.GetString("strBandWidthAllowed", resourceCulture);
            }
        }
        
        public static string strBandwidthAllowedPerMonth {
            get {
                return ResourceManager.GetString("strBandwidthAllowedPerMonth", resourceCulture);
            }
        }
        
        public static string strBandwidthDetail {
            get {
                return ResourceManager.GetString("strBandwidthDetail", resourceCulture);
            }
        }
        
        public static string strBandWidthFor {
            get {
                return ResourceManager.GetString("strBandWidthFor", resourceCulture);
            }
        }
        
        public static string strBandWidthGB {
            get {
                return ResourceManager.GetString("strBandWidthGB", resourceCulture);
            }
        }
        
        public static string strBandWidthNameExists {
            get {
                return ResourceManager.GetString("strBandWidthNameExists", resourceCulture);
            }
        }
        
        public static string strBandWidthOverUsed {
            get {
                return ResourceManager.GetString("strBandWidthOverUsed", resourceCulture);
            }
        }
        
        public static string strBandwidthPercentUsed {
            get {
                return ResourceManager.GetString("strBandwidthPercentUsed", resourceCulture);
            }
        }
        
        public static string strBandwidthQuotaCanBeSet {
            get {
                return ResourceManager.GetString("strBandwidthQuotaCanBeSet", resourceCulture);
            }
        }
        
        public static string strBandWidthTiers {
            get {
                return ResourceManager.GetString("strBandWidthTiers", resourceCulture);
            }
        }
        
        public static string strBandwidthUsage {
            get {
                return ResourceManager.GetString("strBandwidthUsage", resourceCulture);
            }
        }
        
        public static string strBandwidthUsageGB {
            get {
                return ResourceManager.GetString("strBandwidthUsageGB", resourceCulture);
            }
        }
        
        public static string strBandwidthUsageReport {
            get {
                return ResourceManager.GetString("strBandwidthUsageReport", resourceCulture);
            }
        }
        
        public static string strBandwidthUsed {
            get {
                return ResourceManager.GetString("strBandwidthUsed", resourceCulture);
            }
        }
        
        public static string strBandwidthUsedCurrentMonth {
            get {
                return ResourceManager.GetString("strBandwidthUsedCurrentMonth", resourceCulture);
            }
        }
        
        public static string strBandWithtier {
            get {
                return ResourceManager.GetString("strBandWithtier", resourceCulture);
            }
        }
        
        public static string strBankruptcyAnnulled {
            get {
                return ResourceManager.GetString("strBankruptcyAnnulled", resourceCulture);
            }
        }
        
        public static string strBaseFQDNOfProviderSBC {
            get {
                return ResourceManager.GetString("strBaseFQDNOfProviderSBC", resourceCulture);
            }
        }
        
        public static string strBaseFQDNOfProviderSBCMsg {
            get {
                return ResourceManager.GetString("strBaseFQDNOfProviderSBCMsg", resourceCulture);
            }
        }
        
        public static string strBatch {
            get {
                return ResourceManager.GetString("strBatch", resourceCulture);
            }
        }
        
        public static string StrBatches {
            get {
                return ResourceManager.GetString("StrBatches", resourceCulture);
            }
        }
        
        public static string strBCC {
            get {
                return ResourceManager.GetString("strBCC", resourceCulture);
            }
        }
        
        public static string strBeforeWeBegin {
            get {
                return ResourceManager.GetString("strBeforeWeBegin", resourceCulture);
            }
        }
        
        public static string strBilledPerMonth {
            get {
                return ResourceManager.GetString("strBilledPerMonth", resourceCulture);
            }
        }
        
        public static string StrBillEvent {
            get {
                return ResourceManager.GetString("StrBillEvent", resourceCulture);
            }
        }
        
        public static string strBillingAddress {
            get {
                return ResourceManager.GetString("strBillingAddress", resourceCulture);
            }
        }
        
        public static string StrBillingDetails {
            get {
                return ResourceManager.GetString("StrBillingDetails", resourceCulture);
            }
        }
        
        public static string strBillingServiceLoggingEnabled {
            get {
                return ResourceManager.GetString("strBillingServiceLoggingEnabled", resourceCulture);
            }
        }
        
        public static string strBillingSubscriptionReport {
            get {
                return ResourceManager.GetString("strBillingSubscriptionReport", resourceCulture);
            }
        }
        
        public static string StrBillingType {
            get {
                return ResourceManager.GetString("StrBillingType", resourceCulture);
            }
        }
        
        public static string StrBillInterval {
            get {
                return ResourceManager.GetString("StrBillInterval", resourceCulture);
            }
        }
        
        public static string StrBillType {
            get {
                return ResourceManager.GetString("StrBillType", resourceCulture);
            }
        }
        
        public static string strBlackBerryActivationSuccessfullyPerformedButTheEmailCouldNotBeSentDueToFollowingError {
            get {
                return ResourceManager.GetString("strBlackBerryActivationSuccessfullyPerformedButTheEmailCouldNotBeSentDueToFollowingError", resourceCulture);
            }
        }
        
        public static string strBlock {
            get {
                return ResourceManager.GetString("strBlock", resourceCulture);
            }
        }
        
        public static string strBookingRequests {
            get {
                return ResourceManager.GetString("strBookingRequests", resourceCulture);
            }
        }
        
        public static string strBoorOrderMoveMsg {
            get {
                return ResourceManager.GetString("strBoorOrderMoveMsg", resourceCulture);
            }
        }
        
        public static string strBoorOrderSuccess {
            get {
                return ResourceManager.GetString("strBoorOrderSuccess", resourceCulture);
            }
        }
        
        public static string strBootOrder {
            get {
                return ResourceManager.GetString("strBootOrder", resourceCulture);
            }
        }
        
        public static string strBoth {
            get {
                return ResourceManager.GetString("strBoth", resourceCulture);
            }
        }
        
        public static string strBothTheNumberOfDomainsAndUserscantbe0 {
            get {
                return ResourceManager.GetString("strBothTheNumberOfDomainsAndUserscantbe0", resourceCulture);
            }
        }
        
        public static string strBranchIndication {
            get {
                return ResourceManager.GetString("strBranchIndication", resourceCulture);
            }
        }
        
        public static string strBrowserAndOs {
            get {
                return ResourceManager.GetString("strBrowserAndOs", resourceCulture);
            }
        }
        
        public static string StrBuffer {
            get {
                return ResourceManager.GetString("StrBuffer", resourceCulture);
            }
        }
        
        public static string strBuiltinTax {
            get {
                return ResourceManager.GetString("strBuiltinTax", resourceCulture);
            }
        }
        
        public static string strBulkAddDLNote {
            get {
                return ResourceManager.GetString("strBulkAddDLNote", resourceCulture);
            }
        }
        
        public static string strBulkAssignNumberOrExtension {
            get {
                return ResourceManager.GetString("strBulkAssignNumberOrExtension", resourceCulture);
            }
        }
        
        public static string strBulkDisable {
            get {
                return ResourceManager.GetString("strBulkDisable", resourceCulture);
            }
        }
        
        public static string strBulkDNSAdd {
            get {
                return ResourceManager.GetString("strBulkDNSAdd", resourceCulture);
            }
        }
    }
}
