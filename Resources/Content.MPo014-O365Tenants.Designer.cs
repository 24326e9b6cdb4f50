namespace Resources {
    public partial class Content {
        
        public static string MPo014 {
            get {
                return ResourceManager.GetString("MPo014", resourceCulture);
            }
        }
        
        public static string MPUpdateDate {
            get {
                return ResourceManager.GetString("MPUpdateDate", resourceCulture);
            }
        }
        
        public static string MPVersion {
            get {
                return ResourceManager.GetString("MPVersion", resourceCulture);
            }
        }
        
        public static string MSFSP2022 {
            get {
                return ResourceManager.GetString("MSFSP2022", resourceCulture);
            }
        }
        
        public static string MSFTSP16MT {
            get {
                return ResourceManager.GetString("MSFTSP16MT", resourceCulture);
            }
        }
        
        public static string MSFTSP2016 {
            get {
                return ResourceManager.GetString("MSFTSP2016", resourceCulture);
            }
        }
        
        public static string MSFTSP2019 {
            get {
                return ResourceManager.GetString("MSFTSP2019", resourceCulture);
            }
        }
        
        public static string MSRDS16 {
            get {
                return ResourceManager.GetString("MSRDS16", resourceCulture);
            }
        }
        
        public static string MSSQLDatabaseOnly {
            get {
                return ResourceManager.GetString("MSSQLDatabaseOnly", resourceCulture);
            }
        }
        
        public static string MSSQLDBNameLength64 {
            get {
                return ResourceManager.GetString("MSSQLDBNameLength64", resourceCulture);
            }
        }
        
        public static string MSSQLDBNameRegex {
            get {
                return ResourceManager.GetString("MSSQLDBNameRegex", resourceCulture);
            }
        }
        
        public static string MSSQLServr {
            get {
                return ResourceManager.GetString("MSSQLServr", resourceCulture);
            }
        }
        
        public static string MultipleCanBeSpecifiedSeperatedByComma {
            get {
                return ResourceManager.GetString("MultipleCanBeSpecifiedSeperatedByComma", resourceCulture);
            }
        }
        
        public static string MultipleValueNoteForCSVColumn {
            get {
                return ResourceManager.GetString("MultipleValueNoteForCSVColumn", resourceCulture);
            }
        }
        
        public static string multipleWHMCSIdsSpecifiedError {
            get {
                return ResourceManager.GetString("multipleWHMCSIdsSpecifiedError", resourceCulture);
            }
        }
        
        public static string multipleWHMCSIdsSpecifiedError2 {
            get {
                return ResourceManager.GetString("multipleWHMCSIdsSpecifiedError2", resourceCulture);
            }
        }
        
        public static string MultiSelect_NoItemsAvailable {
            get {
                return ResourceManager.GetString("MultiSelect_NoItemsAvailable", resourceCulture);
            }
        }
        
        public static string MultiSelect_QuickDelete {
            get {
                return ResourceManager.GetString("MultiSelect_QuickDelete", resourceCulture);
            }
        }
        
        public static string MultiSelect_SearchPlaceholder {
            get {
                return ResourceManager.GetString("MultiSelect_SearchPlaceholder", resourceCulture);
            }
        }
        
        public static string MultiSelect_SelectAll {
            get {
                return ResourceManager.GetString("MultiSelect_SelectAll", resourceCulture);
            }
        }
        
        public static string MultiSelect_SelectNone {
            get {
                return ResourceManager.GetString("MultiSelect_SelectNone", resourceCulture);
            }
        }
        
        public static string MUNotAllowed {
            get {
                return ResourceManager.GetString("MUNotAllowed", resourceCulture);
            }
        }
        
        public static string MUQuotaReached {
            get {
                return ResourceManager.GetString("MUQuotaReached", resourceCulture);
            }
        }
        
        public static string MUSettingsFor {
            get {
                return ResourceManager.GetString("MUSettingsFor", resourceCulture);
            }
        }
        
        public static string MustContainPST {
            get {
                return ResourceManager.GetString("MustContainPST", resourceCulture);
            }
        }
        
        public static string MXRecords {
            get {
                return ResourceManager.GetString("MXRecords", resourceCulture);
            }
        }
        
        public static string MYSQLDatabaseOnly {
            get {
                return ResourceManager.GetString("MYSQLDatabaseOnly", resourceCulture);
            }
        }
        
        public static string MYSQLDBNameLength64 {
            get {
                return ResourceManager.GetString("MYSQLDBNameLength64", resourceCulture);
            }
        }
        
        public static string MYSQLDBNameRegex {
            get {
                return ResourceManager.GetString("MYSQLDBNameRegex", resourceCulture);
            }
        }
        
        public static string Naicscode {
            get {
                return ResourceManager.GetString("Naicscode", resourceCulture);
            }
        }
        
        public static string Name {
            get {
                return ResourceManager.GetString("Name", resourceCulture);
            }
        }
        
        public static string NameRequired {
            get {
                return ResourceManager.GetString("NameRequired", resourceCulture);
            }
        }
        
        public static string NamesOfChatCategories {
            get {
                return ResourceManager.GetString("NamesOfChatCategories", resourceCulture);
            }
        }
        
        public static string NATEnabled {
            get {
                return ResourceManager.GetString("NATEnabled", resourceCulture);
            }
        }
        
        public static string NatIdOrIqama {
            get {
                return ResourceManager.GetString("NatIdOrIqama", resourceCulture);
            }
        }
        
        public static string NATIP {
            get {
                return ResourceManager.GetString("NATIP", resourceCulture);
            }
        }
        
        public static string NATRules {
            get {
                return ResourceManager.GetString("NATRules", resourceCulture);
            }
        }
        
        public static string NATSettings {
            get {
                return ResourceManager.GetString("NATSettings", resourceCulture);
            }
        }
        
        public static string NeedAnotherType {
            get {
                return ResourceManager.GetString("NeedAnotherType", resourceCulture);
            }
        }
        
        public static string NetBIOS {
            get {
                return ResourceManager.GetString("NetBIOS", resourceCulture);
            }
        }
        
        public static string NetworkCompressionOverride {
            get {
                return ResourceManager.GetString("NetworkCompressionOverride", resourceCulture);
            }
        }
        
        public static string NetworkControlList {
            get {
                return ResourceManager.GetString("NetworkControlList", resourceCulture);
            }
        }
        
        public static string NetworkEncryptionOverride {
            get {
                return ResourceManager.GetString("NetworkEncryptionOverride", resourceCulture);
            }
        }
        
        public static string NetworkIPRangeNotAllowed {
            get {
                return ResourceManager.GetString("NetworkIPRangeNotAllowed", resourceCulture);
            }
        }
        
        public static string NetworkOrFQDN {
            get {
                return ResourceManager.GetString("NetworkOrFQDN", resourceCulture);
            }
        }
        
        public static string Networks {
            get {
                return ResourceManager.GetString("Networks", resourceCulture);
            }
        }
        
        public static string NetworksHint {
            get {
                return ResourceManager.GetString("NetworksHint", resourceCulture);
            }
        }
        
        public static string Never {
            get {
                return ResourceManager.GetString("Never", resourceCulture);
            }
        }
        
        public static string NeverLoggedIn {
            get {
                return ResourceManager.GetString("NeverLoggedIn", resourceCulture);
            }
        }
        
        public static string New100Block {
            get {
                return ResourceManager.GetString("New100Block", resourceCulture);
            }
        }
        
        public static string NewAccRegCustomer {
            get {
                return ResourceManager.GetString("NewAccRegCustomer", resourceCulture);
            }
        }
        
        public static string Newappointment {
            get {
                return ResourceManager.GetString("Newappointment", resourceCulture);
            }
        }
        
        public static string NewCommerceExperience {
            get {
                return ResourceManager.GetString("NewCommerceExperience", resourceCulture);
            }
        }
        
        public static string Newemail {
            get {
                return ResourceManager.GetString("Newemail", resourceCulture);
            }
        }
        
        public static string Newlead {
            get {
                return ResourceManager.GetString("Newlead", resourceCulture);
            }
        }
        
        public static string newLeadNotice {
            get {
                return ResourceManager.GetString("newLeadNotice", resourceCulture);
            }
        }
        
        public static string NewOrganization {
            get {
                return ResourceManager.GetString("NewOrganization", resourceCulture);
            }
        }
        
        public static string NewPasswordRequired {
            get {
                return ResourceManager.GetString("NewPasswordRequired", resourceCulture);
            }
        }
        
        public static string Newphonecall {
            get {
                return ResourceManager.GetString("Newphonecall", resourceCulture);
            }
        }
        
        public static string NewPleskAccount {
            get {
                return ResourceManager.GetString("NewPleskAccount", resourceCulture);
            }
        }
        
        public static string NewPSTImport {
            get {
                return ResourceManager.GetString("NewPSTImport", resourceCulture);
            }
        }
        
        public static string NewSignUp {
            get {
                return ResourceManager.GetString("NewSignUp", resourceCulture);
            }
        }
        
        public static string Newtask {
            get {
                return ResourceManager.GetString("Newtask", resourceCulture);
            }
        }
        
        public static string NewUPNHelpNote {
            get {
                return ResourceManager.GetString("NewUPNHelpNote", resourceCulture);
            }
        }
        
        public static string NewUser {
            get {
                return ResourceManager.GetString("NewUser", resourceCulture);
            }
        }
        
        public static string NewUserPrincipalName {
            get {
                return ResourceManager.GetString("NewUserPrincipalName", resourceCulture);
            }
        }
        
        public static string No {
            get {
                return ResourceManager.GetString("No", resourceCulture);
            }
        }
        
        public static string noActionTaken {
            get {
                return ResourceManager.GetString("noActionTaken", resourceCulture);
            }
        }
        
        public static string NoActiveADUsersInOrg {
            get {
                return ResourceManager.GetString("NoActiveADUsersInOrg", resourceCulture);
            }
        }
        
        public static string NoActiveSDNServer {
            get {
                return ResourceManager.GetString("NoActiveSDNServer", resourceCulture);
            }
        }
        
        public static string NoActiveServer {
            get {
                return ResourceManager.GetString("NoActiveServer", resourceCulture);
            }
        }
        
        public static string NoActiveServerGroup {
            get {
                return ResourceManager.GetString("NoActiveServerGroup", resourceCulture);
            }
        }
        
        public static string noADPackageFound {
            get {
                return ResourceManager.GetString("noADPackageFound", resourceCulture);
            }
        }
        
        public static string NoChange {
            get {
                return ResourceManager.GetString("NoChange", resourceCulture);
            }
        }
        
        public static string NoChangeFound {
            get {
                return ResourceManager.GetString("NoChangeFound", resourceCulture);
            }
        }
        
        public static string NoClientInOwner {
            get {
                return ResourceManager.GetString("NoClientInOwner", resourceCulture);
            }
        }
        
        public static string NoDataFoundOnRDS {
            get {
                return ResourceManager.GetString("NoDataFoundOnRDS", resourceCulture);
            }
        }
        
        public static string NoDataToExport {
            get {
                return ResourceManager.GetString("NoDataToExport", resourceCulture);
            }
        }
        
        public static string NoDataToImport {
            get {
                return ResourceManager.GetString("NoDataToImport", resourceCulture);
            }
        }
        
        public static string NoDBSelectedToImport {
            get {
                return ResourceManager.GetString("NoDBSelectedToImport", resourceCulture);
            }
        }
        
        public static string NoDBToImport {
            get {
                return ResourceManager.GetString("NoDBToImport", resourceCulture);
            }
        }
        
        public static string NodeAlreadyExist {
            get {
                return ResourceManager.GetString("NodeAlreadyExist", resourceCulture);
            }
        }
        
        public static string NodeId {
            get {
                return ResourceManager.GetString("NodeId", resourceCulture);
            }
        }
        
        public static string NoDestinationIP {
            get {
                return ResourceManager.GetString("NoDestinationIP", resourceCulture);
            }
        }
        
        public static string NoDIDSets {
            get {
                return ResourceManager.GetString("NoDIDSets", resourceCulture);
            }
        }
        
        public static string NoDNSZoneGiven {
            get {
                return ResourceManager.GetString("NoDNSZoneGiven", resourceCulture);
            }
        }
        
        public static string NoGroupSelectedFor {
            get {
                return ResourceManager.GetString("NoGroupSelectedFor", resourceCulture);
            }
        }
        
        public static string NoGroupToAddSelectedFor {
            get {
                return ResourceManager.GetString("NoGroupToAddSelectedFor", resourceCulture);
            }
        }
        
        public static string NoGroupToRemoveSelectedFor {
            get {
                return ResourceManager.GetString("NoGroupToRemoveSelectedFor", resourceCulture);
            }
        }
        
        public static string NoHostingRecords {
            get {
                return ResourceManager.GetString("NoHostingRecords", resourceCulture);
            }
        }
        
        public static string NoInterfaceForSDNServer {
            get {
                return ResourceManager.GetString("NoInterfaceForSDNServer", resourceCulture);
            }
        }
        
        public static string NoIPAssigned {
            get {
                return ResourceManager.GetString("NoIPAssigned", resourceCulture);
            }
        }
        
        public static string NoListToSubscribe {
            get {
                return ResourceManager.GetString("NoListToSubscribe", resourceCulture);
            }
        }
        
        public static string NoLongerActive {
            get {
                return ResourceManager.GetString("NoLongerActive", resourceCulture);
            }
        }
        
        public static string Nomailboxorgroupfoundtoaddpermissions {
            get {
                return ResourceManager.GetString("Nomailboxorgroupfoundtoaddpermissions", resourceCulture);
            }
        }
        
        public static string NoMailboxOrGroupInOrg {
            get {
                return ResourceManager.GetString("NoMailboxOrGroupInOrg", resourceCulture);
            }
        }
        
        public static string NoMailUsers {
            get {
                return ResourceManager.GetString("NoMailUsers", resourceCulture);
            }
        }
        
        public static string NoMasterServersAvailableForHighAvailability {
            get {
                return ResourceManager.GetString("NoMasterServersAvailableForHighAvailability", resourceCulture);
            }
        }
        
        public static string noMatchingPGIdUnderReseller {
            get {
                return ResourceManager.GetString("noMatchingPGIdUnderReseller", resourceCulture);
            }
        }
        
        public static string NoMatchingVSwitchForInterface {
            get {
                return ResourceManager.GetString("NoMatchingVSwitchForInterface", resourceCulture);
            }
        }
        
        public static string noMathingSubsExistsUnderReseller {
            get {
                return ResourceManager.GetString("noMathingSubsExistsUnderReseller", resourceCulture);
            }
        }
        
        public static string NoMBFoundForPST {
            get {
                return ResourceManager.GetString("NoMBFoundForPST", resourceCulture);
            }
        }
        
        public static string NoMoreCerts {
            get {
                return ResourceManager.GetString("NoMoreCerts", resourceCulture);
            }
        }
        
        public static string NoMoreThan1000Domains {
            get {
                return ResourceManager.GetString("NoMoreThan1000Domains", resourceCulture);
            }
        }
        
        public static string NoNATIP {
            get {
                return ResourceManager.GetString("NoNATIP", resourceCulture);
            }
        }
        
        public static string NonCompliant {
            get {
                return ResourceManager.GetString("NonCompliant", resourceCulture);
            }
        }
        
        public static string None {
            get {
                return ResourceManager.GetString("None", resourceCulture);
            }
        }
        
        public static string NoNeedAliasWildCard {
            get {
                return ResourceManager.GetString("NoNeedAliasWildCard", resourceCulture);
            }
        }
        
        public static string NoOfArchiveMailboxes {
            get {
                return ResourceManager.GetString("NoOfArchiveMailboxes", resourceCulture);
            }
        }
        
        public static string NoOfEvents {
            get {
                return ResourceManager.GetString("NoOfEvents", resourceCulture);
            }
        }
        
        public static string noOfferFoundAsPerPG {
            get {
                return ResourceManager.GetString("noOfferFoundAsPerPG", resourceCulture);
            }
        }
        
        public static string NoOfLogicalProcessorsAllocated {
            get {
                return ResourceManager.GetString("NoOfLogicalProcessorsAllocated", resourceCulture);
            }
        }
        
        public static string NoOfMailboxes {
            get {
                return ResourceManager.GetString("NoOfMailboxes", resourceCulture);
            }
        }
        
        public static string NoOfMailUserAllowed {
            get {
                return ResourceManager.GetString("NoOfMailUserAllowed", resourceCulture);
            }
        }
        
        public static string NoOfNIcs {
            get {
                return ResourceManager.GetString("NoOfNIcs", resourceCulture);
            }
        }
        
        public static string NoOfPoliciesForResources {
            get {
                return ResourceManager.GetString("NoOfPoliciesForResources", resourceCulture);
            }
        }
        
        public static string NoOfQuestion {
            get {
                return ResourceManager.GetString("NoOfQuestion", resourceCulture);
            }
        }
        
        public static string NoOfResourcesallowedtoenablevoicePolicy {
            get {
                return ResourceManager.GetString("NoOfResourcesallowedtoenablevoicePolicy", resourceCulture);
            }
        }
        
        public static string NoOfResourcesForDirectRouting {
            get {
                return ResourceManager.GetString("NoOfResourcesForDirectRouting", resourceCulture);
            }
        }
        
        public static string NoOfResourceUser {
            get {
                return ResourceManager.GetString("NoOfResourceUser", resourceCulture);
            }
        }
        
        public static string NoOfSGroups {
            get {
                return ResourceManager.GetString("NoOfSGroups", resourceCulture);
            }
        }
        
        public static string NoOfTeams {
            get {
                return ResourceManager.GetString("NoOfTeams", resourceCulture);
            }
        }
        
        public static string NoOfUserOrLinkedMailboxes {
            get {
                return ResourceManager.GetString("NoOfUserOrLinkedMailboxes", resourceCulture);
            }
        }
        
        public static string NoOfUsers {
            get {
                return ResourceManager.GetString("NoOfUsers", resourceCulture);
            }
        }
        
        public static string NoOfUsersForDirectRouting {
            get {
                return ResourceManager.GetString("NoOfUsersForDirectRouting", resourceCulture);
            }
        }
        
        public static string NoOfUsersImported {
            get {
                return ResourceManager.GetString("NoOfUsersImported", resourceCulture);
            }
        }
        
        public static string NoOfVMsOff {
            get {
                return ResourceManager.GetString("NoOfVMsOff", resourceCulture);
            }
        }
        
        public static string NoOfVMsResiding {
            get {
                return ResourceManager.GetString("NoOfVMsResiding", resourceCulture);
            }
        }
        
        public static string NoOfVMsRunning {
            get {
                return ResourceManager.GetString("NoOfVMsRunning", resourceCulture);
            }
        }
        
        public static string NoOfVSwitches {
            get {
                return ResourceManager.GetString("NoOfVSwitches", resourceCulture);
            }
        }
        
        public static string NoOfWorkfolders {
            get {
                return ResourceManager.GetString("NoOfWorkfolders", resourceCulture);
            }
        }
        
        public static string noPackageOfADPGCycle {
            get {
                return ResourceManager.GetString("noPackageOfADPGCycle", resourceCulture);
            }
        }
        
        public static string NoPermissionsApplied {
            get {
                return ResourceManager.GetString("NoPermissionsApplied", resourceCulture);
            }
        }
        
        public static string NoPermissionSelected {
            get {
                return ResourceManager.GetString("NoPermissionSelected", resourceCulture);
            }
        }
        
        public static string NoPermissionSelectedFor {
            get {
                return ResourceManager.GetString("NoPermissionSelectedFor", resourceCulture);
            }
        }
        
        public static string NoPermissionToAddSelectedFor {
            get {
                return ResourceManager.GetString("NoPermissionToAddSelectedFor", resourceCulture);
            }
        }
        
        public static string NoPermissionToRemoveSelectedFor {
            get {
                return ResourceManager.GetString("NoPermissionToRemoveSelectedFor", resourceCulture);
            }
        }
        
        public static string NoPlanMatch {
            get {
                return ResourceManager.GetString("NoPlanMatch", resourceCulture);
            }
        }
        
        public static string NoPleskDataToImport {
            get {
                return ResourceManager.GetString("NoPleskDataToImport", resourceCulture);
            }
        }
        
        public static string NoPolicy {
            get {
                return ResourceManager.GetString("NoPolicy", resourceCulture);
            }
        }
        
        public static string NoPrimaryDNSServerExists {
            get {
                return ResourceManager.GetString("NoPrimaryDNSServerExists", resourceCulture);
            }
        }
        
        public static string noProdFoundAsPerPG {
            get {
                return ResourceManager.GetString("noProdFoundAsPerPG", resourceCulture);
            }
        }
        
        public static string NoProfile {
            get {
                return ResourceManager.GetString("NoProfile", resourceCulture);
            }
        }
        
        public static string NoPSTFound {
            get {
                return ResourceManager.GetString("NoPSTFound", resourceCulture);
            }
        }
        
        public static string NoRecordToUpdate {
            get {
                return ResourceManager.GetString("NoRecordToUpdate", resourceCulture);
            }
        }
        
        public static string NoRecoveryOption {
            get {
                return ResourceManager.GetString("NoRecoveryOption", resourceCulture);
            }
        }
        
        public static string NoRemoteMailboxes {
            get {
                return ResourceManager.GetString("NoRemoteMailboxes", resourceCulture);
            }
        }
        
        public static string NormalAccount {
            get {
                return ResourceManager.GetString("NormalAccount", resourceCulture);
            }
        }
        
        public static string NoServerFound {
            get {
                return ResourceManager.GetString("NoServerFound", resourceCulture);
            }
        }
        
        public static string NoSPLAType {
            get {
                return ResourceManager.GetString("NoSPLAType", resourceCulture);
            }
        }
        
        public static string NoSubject {
            get {
                return ResourceManager.GetString("NoSubject", resourceCulture);
            }
        }
        
        public static string NotActive {
            get {
                return ResourceManager.GetString("NotActive", resourceCulture);
            }
        }
        
        public static string NotAvailableCheckLater {
            get {
                return ResourceManager.GetString("NotAvailableCheckLater", resourceCulture);
            }
        }
        
        public static string Note {
            get {
                return ResourceManager.GetString("Note", resourceCulture);
            }
        }
        
        public static string NoteInputMemberEmailsSeperatedByComma {
            get {
                return ResourceManager.GetString("NoteInputMemberEmailsSeperatedByComma", resourceCulture);
            }
        }
        
        public static string NoThrottle {
            get {
                return ResourceManager.GetString("NoThrottle", resourceCulture);
            }
        }
        
        public static string noticeAgreement {
            get {
                return ResourceManager.GetString("noticeAgreement", resourceCulture);
            }
        }
        
        public static string NoticeDaysExpire {
            get {
                return ResourceManager.GetString("NoticeDaysExpire", resourceCulture);
            }
        }
        
        public static string NoticeExpiryPeriod {
            get {
                return ResourceManager.GetString("NoticeExpiryPeriod", resourceCulture);
            }
        }
        
        public static string NotificationMessages {
            get {
                return ResourceManager.GetString("NotificationMessages", resourceCulture);
            }
        }
        
        public static string NotificationSubscriptions {
            get {
                return ResourceManager.GetString("NotificationSubscriptions", resourceCulture);
            }
        }
        
        public static string NotifyAlways {
            get {
                return ResourceManager.GetString("NotifyAlways", resourceCulture);
            }
        }
        
        public static string NotifyInternalOnly {
            get {
                return ResourceManager.GetString("NotifyInternalOnly", resourceCulture);
            }
        }
        
        public static string NotifyNever {
            get {
                return ResourceManager.GetString("NotifyNever", resourceCulture);
            }
        }
        
        public static string NotifyUsersEveryDayDuringLast {
            get {
                return ResourceManager.GetString("NotifyUsersEveryDayDuringLast", resourceCulture);
            }
        }
        
        public static string NotInScope {
            get {
                return ResourceManager.GetString("NotInScope", resourceCulture);
            }
        }
        
        public static string NotRemove {
            get {
                return ResourceManager.GetString("NotRemove", resourceCulture);
            }
        }
        
        public static string NotSelectedAsExempted {
            get {
                return ResourceManager.GetString("NotSelectedAsExempted", resourceCulture);
            }
        }
        
        public static string NotSelectedToRemove {
            get {
                return ResourceManager.GetString("NotSelectedToRemove", resourceCulture);
            }
        }
        
        public static string NotSelectedToVerify {
            get {
                return ResourceManager.GetString("NotSelectedToVerify", resourceCulture);
            }
        }
        
        public static string NotSET {
            get {
                return ResourceManager.GetString("NotSET", resourceCulture);
            }
        }
        
        public static string NoUserMbxes {
            get {
                return ResourceManager.GetString("NoUserMbxes", resourceCulture);
            }
        }
        
        public static string NoVerifiedDomain {
            get {
                return ResourceManager.GetString("NoVerifiedDomain", resourceCulture);
            }
        }
        
        public static string NoVirtualSwitch {
            get {
                return ResourceManager.GetString("NoVirtualSwitch", resourceCulture);
            }
        }
        
        public static string NoWebHostingInReseller {
            get {
                return ResourceManager.GetString("NoWebHostingInReseller", resourceCulture);
            }
        }
        
        public static string NumberBlocks100 {
            get {
                return ResourceManager.GetString("NumberBlocks100", resourceCulture);
            }
        }
        
        public static string NumberInfo {
            get {
                return ResourceManager.GetString("NumberInfo", resourceCulture);
            }
        }
        
        public static string NumberNotUpdated {
            get {
                return ResourceManager.GetString("NumberNotUpdated", resourceCulture);
            }
        }
        
        public static string NumberofFailedLogonAttemptsAllowed {
            get {
                return ResourceManager.GetString("NumberofFailedLogonAttemptsAllowed", resourceCulture);
            }
        }
        
        public static string NumberOfFoldersSynced {
            get {
                return ResourceManager.GetString("NumberOfFoldersSynced", resourceCulture);
            }
        }
        
        public static string NumberOfLinkedMbxs {
            get {
                return ResourceManager.GetString("NumberOfLinkedMbxs", resourceCulture);
            }
        }
        
        public static string NumberofPasswordsRemembered {
            get {
                return ResourceManager.GetString("NumberofPasswordsRemembered", resourceCulture);
            }
        }
        
        public static string NumberOfResourceMbxs {
            get {
                return ResourceManager.GetString("NumberOfResourceMbxs", resourceCulture);
            }
        }
        
        public static string NumberOfSharedMbxs {
            get {
                return ResourceManager.GetString("NumberOfSharedMbxs", resourceCulture);
            }
        }
        
        public static string NumberRanges {
            get {
                return ResourceManager.GetString("NumberRanges", resourceCulture);
            }
        }
        
        public static string Numbers {
            get {
                return ResourceManager.GetString("Numbers", resourceCulture);
            }
        }
        
        public static string Numbers1000ToN {
            get {
                return ResourceManager.GetString("Numbers1000ToN", resourceCulture);
            }
        }
        
        public static string Numbers100To999 {
            get {
                return ResourceManager.GetString("Numbers100To999", resourceCulture);
            }
        }
        
        public static string Numbers100ToN {
            get {
                return ResourceManager.GetString("Numbers100ToN", resourceCulture);
            }
        }
        
        public static string Numbers10To99 {
            get {
                return ResourceManager.GetString("Numbers10To99", resourceCulture);
            }
        }
        
        public static string Numbers11To50 {
            get {
                return ResourceManager.GetString("Numbers11To50", resourceCulture);
            }
        }
        
        public static string Numbers11ToN {
            get {
                return ResourceManager.GetString("Numbers11ToN", resourceCulture);
            }
        }
        
        public static string Numbers1To2 {
            get {
                return ResourceManager.GetString("Numbers1To2", resourceCulture);
            }
        }
        
        public static string Numbers1To9 {
            get {
                return ResourceManager.GetString("Numbers1To9", resourceCulture);
            }
        }
        
        public static string Numbers3To5 {
            get {
                return ResourceManager.GetString("Numbers3To5", resourceCulture);
            }
        }
        
        public static string Numbers5001ToN {
            get {
                return ResourceManager.GetString("Numbers5001ToN", resourceCulture);
            }
        }
        
        public static string Numbers501To5000 {
            get {
                return ResourceManager.GetString("Numbers501To5000", resourceCulture);
            }
        }
        
        public static string Numbers51To100 {
            get {
                return ResourceManager.GetString("Numbers51To100", resourceCulture);
            }
        }
        
        public static string Numbers51To500 {
            get {
                return ResourceManager.GetString("Numbers51To500", resourceCulture);
            }
        }
        
        public static string Numbers6To10 {
            get {
                return ResourceManager.GetString("Numbers6To10", resourceCulture);
            }
        }
        
        public static string NumbersCount {
            get {
                return ResourceManager.GetString("NumbersCount", resourceCulture);
            }
        }
        
        public static string NumbersPorting {
            get {
                return ResourceManager.GetString("NumbersPorting", resourceCulture);
            }
        }
        
        public static string NumberType {
            get {
                return ResourceManager.GetString("NumberType", resourceCulture);
            }
        }
        
        public static string NumberUsedInForwarding {
            get {
                return ResourceManager.GetString("NumberUsedInForwarding", resourceCulture);
            }
        }
        
        public static string numOfADSyn {
            get {
                return ResourceManager.GetString("numOfADSyn", resourceCulture);
            }
        }
        
        public static string numOfADU {
            get {
                return ResourceManager.GetString("numOfADU", resourceCulture);
            }
        }
        
        public static string numOfOU {
            get {
                return ResourceManager.GetString("numOfOU", resourceCulture);
            }
        }
        
        public static string numOfSG {
            get {
                return ResourceManager.GetString("numOfSG", resourceCulture);
            }
        }
        
        public static string NV {
            get {
                return ResourceManager.GetString("NV", resourceCulture);
            }
        }
        
        public static string O365_Group_Members_Reports {
            get {
                return ResourceManager.GetString("O365_Group_Members_Reports", resourceCulture);
            }
        }
        
        public static string O365_Group_Reports {
            get {
                return ResourceManager.GetString("O365_Group_Reports", resourceCulture);
            }
        }
        
        public static string O365_Group_Size_Reports {
            get {
                return ResourceManager.GetString("O365_Group_Size_Reports", resourceCulture);
            }
        }
        
        public static string O365_Mailbox_Features_Reports {
            get {
                return ResourceManager.GetString("O365_Mailbox_Features_Reports", resourceCulture);
            }
        }
        
        public static string O365_Mailbox_Permissions_Reports {
            get {
                return ResourceManager.GetString("O365_Mailbox_Permissions_Reports", resourceCulture);
            }
        }
        
        public static string O365_User_Reports {
            get {
                return ResourceManager.GetString("O365_User_Reports", resourceCulture);
            }
        }
        
        public static string O365Accnt {
            get {
                return ResourceManager.GetString("O365Accnt", resourceCulture);
            }
        }
        
        public static string O365Account {
            get {
                return ResourceManager.GetString("O365Account", resourceCulture);
            }
        }
        
        public static string O365Acct {
            get {
                return ResourceManager.GetString("O365Acct", resourceCulture);
            }
        }
        
        public static string O365AddNewJobForGroupError {
            get {
                return ResourceManager.GetString("O365AddNewJobForGroupError", resourceCulture);
            }
        }
        
        public static string O365AddUpdateJobForGroupError {
            get {
                return ResourceManager.GetString("O365AddUpdateJobForGroupError", resourceCulture);
            }
        }
        
        public static string O365CSPDomainNamOptionNote {
            get {
                return ResourceManager.GetString("O365CSPDomainNamOptionNote", resourceCulture);
            }
        }
        
        public static string O365CSPProfileCountryLocaleExists {
            get {
                return ResourceManager.GetString("O365CSPProfileCountryLocaleExists", resourceCulture);
            }
        }
        
        public static string O365DuplicateLicensePlan {
            get {
                return ResourceManager.GetString("O365DuplicateLicensePlan", resourceCulture);
            }
        }
        
        public static string O365Mailbox {
            get {
                return ResourceManager.GetString("O365Mailbox", resourceCulture);
            }
        }
        
        public static string O365Menu {
            get {
                return ResourceManager.GetString("O365Menu", resourceCulture);
            }
        }
        
        public static string O365Offer {
            get {
                return ResourceManager.GetString("O365Offer", resourceCulture);
            }
        }
        
        public static string O365Prod {
            get {
                return ResourceManager.GetString("O365Prod", resourceCulture);
            }
        }
        
        public static string O365Prof {
            get {
                return ResourceManager.GetString("O365Prof", resourceCulture);
            }
        }
        
        public static string O365SPManagementAllowed {
            get {
                return ResourceManager.GetString("O365SPManagementAllowed", resourceCulture);
            }
        }
        
        public static string O365SvcAccountNoteInSetupEmail {
            get {
                return ResourceManager.GetString("O365SvcAccountNoteInSetupEmail", resourceCulture);
            }
        }
        
        public static string O365SvcEnabled {
            get {
                return ResourceManager.GetString("O365SvcEnabled", resourceCulture);
            }
        }
        
        public static string O365TenantActivated {
            get {
                return ResourceManager.GetString("O365TenantActivated", resourceCulture);
            }
        }
        
        public static string O365Tenants {
            get {
                return ResourceManager.GetString("O365Tenants", resourceCulture);
            }
        }
    }
}
