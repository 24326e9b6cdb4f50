namespace Resources {
    public partial class Content {

        public static string Exch929 {
            get {
                return ResourceManager.GetString("Exch929", resourceCulture);
            }
        }
        
        public static string Exch930 {
            get {
                return ResourceManager.GetString("Exch930", resourceCulture);
            }
        }
        
        public static string Exch931 {
            get {
                return ResourceManager.GetString("Exch931", resourceCulture);
            }
        }
        
        public static string Exch932 {
            get {
                return ResourceManager.GetString("Exch932", resourceCulture);
            }
        }
        
        public static string Exch935 {
            get {
                return ResourceManager.GetString("Exch935", resourceCulture);
            }
        }
        
        public static string Exch997 {
            get {
                return ResourceManager.GetString("Exch997", resourceCulture);
            }
        }
        
        public static string ExchangeActiveSync {
            get {
                return ResourceManager.GetString("ExchangeActiveSync", resourceCulture);
            }
        }
        
        public static string ExchangeAlias {
            get {
                return ResourceManager.GetString("ExchangeAlias", resourceCulture);
            }
        }
        
        public static string ExchangeBuiltinSpamFilter {
            get {
                return ResourceManager.GetString("ExchangeBuiltinSpamFilter", resourceCulture);
            }
        }
        
        public static string ExchangeImportExportGroupPermissionNote {
            get {
                return ResourceManager.GetString("ExchangeImportExportGroupPermissionNote", resourceCulture);
            }
        }
        
        public static string ExchangeImportExportSvcAdminPermissionNote {
            get {
                return ResourceManager.GetString("ExchangeImportExportSvcAdminPermissionNote", resourceCulture);
            }
        }
        
        public static string ExchangeImportWizard {
            get {
                return ResourceManager.GetString("ExchangeImportWizard", resourceCulture);
            }
        }
        
        public static string ExchangeOnline {
            get {
                return ResourceManager.GetString("ExchangeOnline", resourceCulture);
            }
        }
        
        public static string ExchangeRBACManageAllowed {
            get {
                return ResourceManager.GetString("ExchangeRBACManageAllowed", resourceCulture);
            }
        }
        
        public static string ExchangeRBACManageNotAllowed {
            get {
                return ResourceManager.GetString("ExchangeRBACManageNotAllowed", resourceCulture);
            }
        }
        
        public static string ExchangeServerIPs {
            get {
                return ResourceManager.GetString("ExchangeServerIPs", resourceCulture);
            }
        }
        
        public static string ExchangeServers {
            get {
                return ResourceManager.GetString("ExchangeServers", resourceCulture);
            }
        }
        
        public static string ExchangeSubscribed {
            get {
                return ResourceManager.GetString("ExchangeSubscribed", resourceCulture);
            }
        }
        
        public static string ExchangeSyncDatabase {
            get {
                return ResourceManager.GetString("ExchangeSyncDatabase", resourceCulture);
            }
        }
        
        public static string ExchEnableDisableADUsersResourceMailbox {
            get {
                return ResourceManager.GetString("ExchEnableDisableADUsersResourceMailbox", resourceCulture);
            }
        }
        
        public static string ExchEnableDisableADUsersSharedMailbox {
            get {
                return ResourceManager.GetString("ExchEnableDisableADUsersSharedMailbox", resourceCulture);
            }
        }
        
        public static string ExchOO01 {
            get {
                return ResourceManager.GetString("ExchOO01", resourceCulture);
            }
        }
        
        public static string ExchOO02 {
            get {
                return ResourceManager.GetString("ExchOO02", resourceCulture);
            }
        }
        
        public static string ExchOO03 {
            get {
                return ResourceManager.GetString("ExchOO03", resourceCulture);
            }
        }
        
        public static string ExchOO04 {
            get {
                return ResourceManager.GetString("ExchOO04", resourceCulture);
            }
        }
        
        public static string ExchOO05 {
            get {
                return ResourceManager.GetString("ExchOO05", resourceCulture);
            }
        }
        
        public static string ExchOO06 {
            get {
                return ResourceManager.GetString("ExchOO06", resourceCulture);
            }
        }
        
        public static string ExchOO07 {
            get {
                return ResourceManager.GetString("ExchOO07", resourceCulture);
            }
        }
        
        public static string ExchOO08 {
            get {
                return ResourceManager.GetString("ExchOO08", resourceCulture);
            }
        }
        
        public static string ExchOO09 {
            get {
                return ResourceManager.GetString("ExchOO09", resourceCulture);
            }
        }
        
        public static string ExchProp {
            get {
                return ResourceManager.GetString("ExchProp", resourceCulture);
            }
        }
        
        public static string ExchSignatureManage {
            get {
                return ResourceManager.GetString("ExchSignatureManage", resourceCulture);
            }
        }
        
        public static string ExchTransportRulesManage {
            get {
                return ResourceManager.GetString("ExchTransportRulesManage", resourceCulture);
            }
        }
        
        public static string ExcludeDisabled {
            get {
                return ResourceManager.GetString("ExcludeDisabled", resourceCulture);
            }
        }
        
        public static string ExcludeNeverLoggedOn {
            get {
                return ResourceManager.GetString("ExcludeNeverLoggedOn", resourceCulture);
            }
        }
        
        public static string ExcludeUsers {
            get {
                return ResourceManager.GetString("ExcludeUsers", resourceCulture);
            }
        }
        
        public static string ExDB01 {
            get {
                return ResourceManager.GetString("ExDB01", resourceCulture);
            }
        }
        
        public static string ExDB02 {
            get {
                return ResourceManager.GetString("ExDB02", resourceCulture);
            }
        }
        
        public static string ExDB03 {
            get {
                return ResourceManager.GetString("ExDB03", resourceCulture);
            }
        }
        
        public static string ExDB04 {
            get {
                return ResourceManager.GetString("ExDB04", resourceCulture);
            }
        }
        
        public static string ExDB05 {
            get {
                return ResourceManager.GetString("ExDB05", resourceCulture);
            }
        }
        
        public static string ExDB07 {
            get {
                return ResourceManager.GetString("ExDB07", resourceCulture);
            }
        }
        
        public static string ExecutiveView {
            get {
                return ResourceManager.GetString("ExecutiveView", resourceCulture);
            }
        }
        
        public static string EXEr90 {
            get {
                return ResourceManager.GetString("EXEr90", resourceCulture);
            }
        }
        
        public static string ExFixSecurityJobMessage {
            get {
                return ResourceManager.GetString("ExFixSecurityJobMessage", resourceCulture);
            }
        }
        
        public static string Exh0037 {
            get {
                return ResourceManager.GetString("Exh0037", resourceCulture);
            }
        }
        
        public static string Exh0038 {
            get {
                return ResourceManager.GetString("Exh0038", resourceCulture);
            }
        }
        
        public static string Exh0039 {
            get {
                return ResourceManager.GetString("Exh0039", resourceCulture);
            }
        }
        
        public static string Exh009 {
            get {
                return ResourceManager.GetString("Exh009", resourceCulture);
            }
        }
        
        public static string Exh0090 {
            get {
                return ResourceManager.GetString("Exh0090", resourceCulture);
            }
        }
        
        public static string Exh009090 {
            get {
                return ResourceManager.GetString("Exh009090", resourceCulture);
            }
        }
        
        public static string Exh0091 {
            get {
                return ResourceManager.GetString("Exh0091", resourceCulture);
            }
        }
        
        public static string Exh0092 {
            get {
                return ResourceManager.GetString("Exh0092", resourceCulture);
            }
        }
        
        public static string Exh0093 {
            get {
                return ResourceManager.GetString("Exh0093", resourceCulture);
            }
        }
        
        public static string Exh0094 {
            get {
                return ResourceManager.GetString("Exh0094", resourceCulture);
            }
        }
        
        public static string Exh0095 {
            get {
                return ResourceManager.GetString("Exh0095", resourceCulture);
            }
        }
        
        public static string Exh0096 {
            get {
                return ResourceManager.GetString("Exh0096", resourceCulture);
            }
        }
        
        public static string Exh0097 {
            get {
                return ResourceManager.GetString("Exh0097", resourceCulture);
            }
        }
        
        public static string EXH028 {
            get {
                return ResourceManager.GetString("EXH028", resourceCulture);
            }
        }
        
        public static string EXH029 {
            get {
                return ResourceManager.GetString("EXH029", resourceCulture);
            }
        }
        
        public static string EXH030 {
            get {
                return ResourceManager.GetString("EXH030", resourceCulture);
            }
        }
        
        public static string EXH031 {
            get {
                return ResourceManager.GetString("EXH031", resourceCulture);
            }
        }
        
        public static string EXH032 {
            get {
                return ResourceManager.GetString("EXH032", resourceCulture);
            }
        }
        
        public static string EXH033 {
            get {
                return ResourceManager.GetString("EXH033", resourceCulture);
            }
        }
        
        public static string EXH034 {
            get {
                return ResourceManager.GetString("EXH034", resourceCulture);
            }
        }
        
        public static string EXH035 {
            get {
                return ResourceManager.GetString("EXH035", resourceCulture);
            }
        }
        
        public static string EXH036 {
            get {
                return ResourceManager.GetString("EXH036", resourceCulture);
            }
        }
        
        public static string EXH037 {
            get {
                return ResourceManager.GetString("EXH037", resourceCulture);
            }
        }
        
        public static string EXH038 {
            get {
                return ResourceManager.GetString("EXH038", resourceCulture);
            }
        }
        
        public static string ExH051 {
            get {
                return ResourceManager.GetString("ExH051", resourceCulture);
            }
        }
        
        public static string ExH213 {
            get {
                return ResourceManager.GetString("ExH213", resourceCulture);
            }
        }
        
        public static string ExH236 {
            get {
                return ResourceManager.GetString("ExH236", resourceCulture);
            }
        }
        
        public static string Exh500 {
            get {
                return ResourceManager.GetString("Exh500", resourceCulture);
            }
        }
        
        public static string Exh501 {
            get {
                return ResourceManager.GetString("Exh501", resourceCulture);
            }
        }
        
        public static string Exh502 {
            get {
                return ResourceManager.GetString("Exh502", resourceCulture);
            }
        }
        
        public static string Exh503 {
            get {
                return ResourceManager.GetString("Exh503", resourceCulture);
            }
        }
        
        public static string Exh504 {
            get {
                return ResourceManager.GetString("Exh504", resourceCulture);
            }
        }
        
        public static string Exh505 {
            get {
                return ResourceManager.GetString("Exh505", resourceCulture);
            }
        }
        
        public static string Exh506 {
            get {
                return ResourceManager.GetString("Exh506", resourceCulture);
            }
        }
        
        public static string Exh507 {
            get {
                return ResourceManager.GetString("Exh507", resourceCulture);
            }
        }
        
        public static string Exh508 {
            get {
                return ResourceManager.GetString("Exh508", resourceCulture);
            }
        }
        
        public static string Exh509 {
            get {
                return ResourceManager.GetString("Exh509", resourceCulture);
            }
        }
        
        public static string Exh510 {
            get {
                return ResourceManager.GetString("Exh510", resourceCulture);
            }
        }
        
        public static string Exh511 {
            get {
                return ResourceManager.GetString("Exh511", resourceCulture);
            }
        }
        
        public static string Exh512 {
            get {
                return ResourceManager.GetString("Exh512", resourceCulture);
            }
        }
        
        public static string Exh513 {
            get {
                return ResourceManager.GetString("Exh513", resourceCulture);
            }
        }
        
        public static string Exh514 {
            get {
                return ResourceManager.GetString("Exh514", resourceCulture);
            }
        }
        
        public static string Exh515 {
            get {
                return ResourceManager.GetString("Exh515", resourceCulture);
            }
        }
        
        public static string Exh516 {
            get {
                return ResourceManager.GetString("Exh516", resourceCulture);
            }
        }
        
        public static string Exh517 {
            get {
                return ResourceManager.GetString("Exh517", resourceCulture);
            }
        }
        
        public static string Exh518 {
            get {
                return ResourceManager.GetString("Exh518", resourceCulture);
            }
        }
        
        public static string Exh519 {
            get {
                return ResourceManager.GetString("Exh519", resourceCulture);
            }
        }
        
        public static string Exh520 {
            get {
                return ResourceManager.GetString("Exh520", resourceCulture);
            }
        }
        
        public static string Exh521 {
            get {
                return ResourceManager.GetString("Exh521", resourceCulture);
            }
        }
        
        public static string ExistingExternalUserSharingOnly {
            get {
                return ResourceManager.GetString("ExistingExternalUserSharingOnly", resourceCulture);
            }
        }
        
        public static string ExMailAdminSignatureNote1 {
            get {
                return ResourceManager.GetString("ExMailAdminSignatureNote1", resourceCulture);
            }
        }
        
        public static string ExMailAdminSignatureNote2 {
            get {
                return ResourceManager.GetString("ExMailAdminSignatureNote2", resourceCulture);
            }
        }
        
        public static string ExMailAdminSignatureNote3 {
            get {
                return ResourceManager.GetString("ExMailAdminSignatureNote3", resourceCulture);
            }
        }
        
        public static string EXMM001 {
            get {
                return ResourceManager.GetString("EXMM001", resourceCulture);
            }
        }
        
        public static string Expired {
            get {
                return ResourceManager.GetString("Expired", resourceCulture);
            }
        }
        
        public static string ExpiredAccounts {
            get {
                return ResourceManager.GetString("ExpiredAccounts", resourceCulture);
            }
        }
        
        public static string ExpiredCoupon {
            get {
                return ResourceManager.GetString("ExpiredCoupon", resourceCulture);
            }
        }
        
        public static string ExpiredLicenseMsg {
            get {
                return ResourceManager.GetString("ExpiredLicenseMsg", resourceCulture);
            }
        }
        
        public static string ExpiresIn {
            get {
                return ResourceManager.GetString("ExpiresIn", resourceCulture);
            }
        }
        
        public static string Expiring {
            get {
                return ResourceManager.GetString("Expiring", resourceCulture);
            }
        }
        
        public static string ExpiringDomains {
            get {
                return ResourceManager.GetString("ExpiringDomains", resourceCulture);
            }
        }
        
        public static string Expiry {
            get {
                return ResourceManager.GetString("Expiry", resourceCulture);
            }
        }
        
        public static string ExpiryDate {
            get {
                return ResourceManager.GetString("ExpiryDate", resourceCulture);
            }
        }
        
        public static string ExportAdminAuditLog {
            get {
                return ResourceManager.GetString("ExportAdminAuditLog", resourceCulture);
            }
        }
        
        public static string ExportCredentials {
            get {
                return ResourceManager.GetString("ExportCredentials", resourceCulture);
            }
        }
        
        public static string ExportDLToExcelAllowed {
            get {
                return ResourceManager.GetString("ExportDLToExcelAllowed", resourceCulture);
            }
        }
        
        public static string ExportDynamicDistributionList {
            get {
                return ResourceManager.GetString("ExportDynamicDistributionList", resourceCulture);
            }
        }
        
        public static string ExportDynamicDLAllowed {
            get {
                return ResourceManager.GetString("ExportDynamicDLAllowed", resourceCulture);
            }
        }
        
        public static string ExportExistingUsersCSV {
            get {
                return ResourceManager.GetString("ExportExistingUsersCSV", resourceCulture);
            }
        }
        
        public static string ExportFirst {
            get {
                return ResourceManager.GetString("ExportFirst", resourceCulture);
            }
        }
        
        public static string ExportJournaling {
            get {
                return ResourceManager.GetString("ExportJournaling", resourceCulture);
            }
        }
        
        public static string ExportLockedExpiredUsers {
            get {
                return ResourceManager.GetString("ExportLockedExpiredUsers", resourceCulture);
            }
        }
        
        public static string ExportMailboxAuditLog {
            get {
                return ResourceManager.GetString("ExportMailboxAuditLog", resourceCulture);
            }
        }
        
        public static string ExportMailboxForwarding {
            get {
                return ResourceManager.GetString("ExportMailboxForwarding", resourceCulture);
            }
        }
        
        public static string ExportMailboxForwardingAllowed {
            get {
                return ResourceManager.GetString("ExportMailboxForwardingAllowed", resourceCulture);
            }
        }
        
        public static string ExportMailboxPermissions {
            get {
                return ResourceManager.GetString("ExportMailboxPermissions", resourceCulture);
            }
        }
        
        public static string ExportMBPST {
            get {
                return ResourceManager.GetString("ExportMBPST", resourceCulture);
            }
        }
        
        public static string ExportMembersReportAllowed {
            get {
                return ResourceManager.GetString("ExportMembersReportAllowed", resourceCulture);
            }
        }
        
        public static string ExportPST {
            get {
                return ResourceManager.GetString("ExportPST", resourceCulture);
            }
        }
        
        public static string ExportPSTNote {
            get {
                return ResourceManager.GetString("ExportPSTNote", resourceCulture);
            }
        }
        
        public static string ExportPSTStatus {
            get {
                return ResourceManager.GetString("ExportPSTStatus", resourceCulture);
            }
        }
        
        public static string ExportReconciliationReport {
            get {
                return ResourceManager.GetString("ExportReconciliationReport", resourceCulture);
            }
        }
        
        public static string ExportSEPAPayments {
            get {
                return ResourceManager.GetString("ExportSEPAPayments", resourceCulture);
            }
        }
        
        public static string ExtensionExcept {
            get {
                return ResourceManager.GetString("ExtensionExcept", resourceCulture);
            }
        }
        
        public static string ExtensionInUse {
            get {
                return ResourceManager.GetString("ExtensionInUse", resourceCulture);
            }
        }
        
        public static string ExtensionNumberInUse {
            get {
                return ResourceManager.GetString("ExtensionNumberInUse", resourceCulture);
            }
        }
        
        public static string ExtenssionLength {
            get {
                return ResourceManager.GetString("ExtenssionLength", resourceCulture);
            }
        }
        
        public static string External {
            get {
                return ResourceManager.GetString("External", resourceCulture);
            }
        }
        
        public static string ExternalEmailAddress {
            get {
                return ResourceManager.GetString("ExternalEmailAddress", resourceCulture);
            }
        }
        
        public static string ExternalMailEnabled {
            get {
                return ResourceManager.GetString("ExternalMailEnabled", resourceCulture);
            }
        }
        
        public static string ExternalUserAndGuestSharing {
            get {
                return ResourceManager.GetString("ExternalUserAndGuestSharing", resourceCulture);
            }
        }
        
        public static string ExternalUsers {
            get {
                return ResourceManager.GetString("ExternalUsers", resourceCulture);
            }
        }
        
        public static string ExternalUserSharingOnly {
            get {
                return ResourceManager.GetString("ExternalUserSharingOnly", resourceCulture);
            }
        }
        
        public static string ExtraDomains {
            get {
                return ResourceManager.GetString("ExtraDomains", resourceCulture);
            }
        }
        
        public static string ExtraDomainsNote {
            get {
                return ResourceManager.GetString("ExtraDomainsNote", resourceCulture);
            }
        }
        
        public static string Failed {
            get {
                return ResourceManager.GetString("Failed", resourceCulture);
            }
        }
        
        public static string FailedBrandValidation {
            get {
                return ResourceManager.GetString("FailedBrandValidation", resourceCulture);
            }
        }
        
        public static string FailoverPartner {
            get {
                return ResourceManager.GetString("FailoverPartner", resourceCulture);
            }
        }
        
        public static string Failure {
            get {
                return ResourceManager.GetString("Failure", resourceCulture);
            }
        }
        
        public static string FailureAction1Type {
            get {
                return ResourceManager.GetString("FailureAction1Type", resourceCulture);
            }
        }
        
        public static string FailureAction2Type {
            get {
                return ResourceManager.GetString("FailureAction2Type", resourceCulture);
            }
        }
        
        public static string FailureAction3Type {
            get {
                return ResourceManager.GetString("FailureAction3Type", resourceCulture);
            }
        }
        
        public static string FAM0001 {
            get {
                return ResourceManager.GetString("FAM0001", resourceCulture);
            }
        }
        
        public static string FAM0002 {
            get {
                return ResourceManager.GetString("FAM0002", resourceCulture);
            }
        }
        
        public static string FAM0003 {
            get {
                return ResourceManager.GetString("FAM0003", resourceCulture);
            }
        }
        
        public static string FAM0004 {
            get {
                return ResourceManager.GetString("FAM0004", resourceCulture);
            }
        }
        
        public static string FAM0005 {
            get {
                return ResourceManager.GetString("FAM0005", resourceCulture);
            }
        }
        
        public static string FAM0006 {
            get {
                return ResourceManager.GetString("FAM0006", resourceCulture);
            }
        }
        
        public static string FAM0007 {
            get {
                return ResourceManager.GetString("FAM0007", resourceCulture);
            }
        }
        
        public static string FAM0008 {
            get {
                return ResourceManager.GetString("FAM0008", resourceCulture);
            }
        }
        
        public static string FAM0009 {
            get {
                return ResourceManager.GetString("FAM0009", resourceCulture);
            }
        }
        
        public static string FAM0010 {
            get {
                return ResourceManager.GetString("FAM0010", resourceCulture);
            }
        }
        
        public static string FAM00100 {
            get {
                return ResourceManager.GetString("FAM00100", resourceCulture);
            }
        }
        
        public static string FAM00101 {
            get {
                return ResourceManager.GetString("FAM00101", resourceCulture);
            }
        }
        
        public static string FAM00102 {
            get {
                return ResourceManager.GetString("FAM00102", resourceCulture);
            }
        }
        
        public static string FAM00103 {
            get {
                return ResourceManager.GetString("FAM00103", resourceCulture);
            }
        }
        
        public static string FAM00104 {
            get {
                return ResourceManager.GetString("FAM00104", resourceCulture);
            }
        }
        
        public static string FAM00105 {
            get {
                return ResourceManager.GetString("FAM00105", resourceCulture);
            }
        }
        
        public static string FAM00106 {
            get {
                return ResourceManager.GetString("FAM00106", resourceCulture);
            }
        }
        
        public static string FAM00107 {
            get {
                return ResourceManager.GetString("FAM00107", resourceCulture);
            }
        }
        
        public static string FAM00108 {
            get {
                return ResourceManager.GetString("FAM00108", resourceCulture);
            }
        }
        
        public static string FAM00109 {
            get {
                return ResourceManager.GetString("FAM00109", resourceCulture);
            }
        }
        
        public static string FAM0011 {
            get {
                return ResourceManager.GetString("FAM0011", resourceCulture);
            }
        }
        
        public static string FAM00110 {
            get {
                return ResourceManager.GetString("FAM00110", resourceCulture);
            }
        }
        
        public static string FAM00111 {
            get {
                return ResourceManager.GetString("FAM00111", resourceCulture);
            }
        }
        
        public static string FAM00112 {
            get {
                return ResourceManager.GetString("FAM00112", resourceCulture);
            }
        }
        
        public static string FAM00113 {
            get {
                return ResourceManager.GetString("FAM00113", resourceCulture);
            }
        }
        
        public static string FAM00114 {
            get {
                return ResourceManager.GetString("FAM00114", resourceCulture);
            }
        }
        
        public static string FAM00115 {
            get {
                return ResourceManager.GetString("FAM00115", resourceCulture);
            }
        }
        
        public static string FAM00116 {
            get {
                return ResourceManager.GetString("FAM00116", resourceCulture);
            }
        }
        
        public static string FAM00117 {
            get {
                return ResourceManager.GetString("FAM00117", resourceCulture);
            }
        }
        
        public static string FAM00118 {
            get {
                return ResourceManager.GetString("FAM00118", resourceCulture);
            }
        }
        
        public static string FAM00119 {
            get {
                return ResourceManager.GetString("FAM00119", resourceCulture);
            }
        }
        
        public static string FAM0012 {
            get {
                return ResourceManager.GetString("FAM0012", resourceCulture);
            }
        }
        
        public static string FAM00120 {
            get {
                return ResourceManager.GetString("FAM00120", resourceCulture);
            }
        }
        
        public static string FAM00121 {
            get {
                return ResourceManager.GetString("FAM00121", resourceCulture);
            }
        }
        
        public static string FAM00122 {
            get {
                return ResourceManager.GetString("FAM00122", resourceCulture);
            }
        }
        
        public static string FAM00123 {
            get {
                return ResourceManager.GetString("FAM00123", resourceCulture);
            }
        }
        
        public static string FAM00124 {
            get {
                return ResourceManager.GetString("FAM00124", resourceCulture);
            }
        }
        
        public static string FAM00125 {
            get {
                return ResourceManager.GetString("FAM00125", resourceCulture);
            }
        }
        
        public static string FAM00126 {
            get {
                return ResourceManager.GetString("FAM00126", resourceCulture);
            }
        }
        
        public static string FAM00127 {
            get {
                return ResourceManager.GetString("FAM00127", resourceCulture);
            }
        }
        
        public static string FAM00128 {
            get {
                return ResourceManager.GetString("FAM00128", resourceCulture);
            }
        }
        
        public static string FAM00129 {
            get {
                return ResourceManager.GetString("FAM00129", resourceCulture);
            }
        }
        
        public static string FAM0013 {
            get {
                return ResourceManager.GetString("FAM0013", resourceCulture);
            }
        }
        
        public static string FAM00130 {
            get {
                return ResourceManager.GetString("FAM00130", resourceCulture);
            }
        }
        
        public static string FAM00131 {
            get {
                return ResourceManager.GetString("FAM00131", resourceCulture);
            }
        }
        
        public static string FAM00132 {
            get {
                return ResourceManager.GetString("FAM00132", resourceCulture);
            }
        }
        
        public static string FAM00133 {
            get {
                return ResourceManager.GetString("FAM00133", resourceCulture);
            }
        }
        
        public static string FAM00134 {
            get {
                return ResourceManager.GetString("FAM00134", resourceCulture);
            }
        }
        
        public static string FAM00135 {
            get {
                return ResourceManager.GetString("FAM00135", resourceCulture);
            }
        }
        
        public static string FAM00136 {
            get {
                return ResourceManager.GetString("FAM00136", resourceCulture);
            }
        }
        
        public static string FAM00137 {
            get {
                return ResourceManager.GetString("FAM00137", resourceCulture);
            }
        }
        
        public static string FAM00138 {
            get {
                return ResourceManager.GetString("FAM00138", resourceCulture);
            }
        }
        
        public static string FAM00139 {
            get {
                return ResourceManager.GetString("FAM00139", resourceCulture);
            }
        }
        
        public static string FAM0014 {
            get {
                return ResourceManager.GetString("FAM0014", resourceCulture);
            }
        }
        
        public static string FAM00140 {
            get {
                return ResourceManager.GetString("FAM00140", resourceCulture);
            }
        }
        
        public static string FAM00141 {
            get {
                return ResourceManager.GetString("FAM00141", resourceCulture);
            }
        }
        
        public static string FAM00142 {
            get {
                return ResourceManager.GetString("FAM00142", resourceCulture);
            }
        }
        
        public static string FAM00143 {
            get {
                return ResourceManager.GetString("FAM00143", resourceCulture);
            }
        }
        
        public static string FAM00144 {
            get {
                return ResourceManager.GetString("FAM00144", resourceCulture);
            }
        }
        
        public static string FAM00145 {
            get {
                return ResourceManager.GetString("FAM00145", resourceCulture);
            }
        }
        
        public static string FAM00146 {
            get {
                return ResourceManager.GetString("FAM00146", resourceCulture);
            }
        }
        
        public static string FAM00147 {
            get {
                return ResourceManager.GetString("FAM00147", resourceCulture);
            }
        }
        
        public static string FAM00148 {
            get {
                return ResourceManager.GetString("FAM00148", resourceCulture);
            }
        }
        
        public static string FAM00149 {
            get {
                return ResourceManager.GetString("FAM00149", resourceCulture);
            }
        }
        
        public static string FAM0015 {
            get {
                return ResourceManager.GetString("FAM0015", resourceCulture);
            }
        }
        
        public static string FAM00150 {
            get {
                return ResourceManager.GetString("FAM00150", resourceCulture);
            }
        }
        
        public static string FAM00151 {
            get {
                return ResourceManager.GetString("FAM00151", resourceCulture);
            }
        }
        
        public static string FAM00152 {
            get {
                return ResourceManager.GetString("FAM00152", resourceCulture);
            }
        }
        
        public static string FAM00153 {
            get {
                return ResourceManager.GetString("FAM00153", resourceCulture);
            }
        }
        
        public static string FAM00154 {
            get {
                return ResourceManager.GetString("FAM00154", resourceCulture);
            }
        }
        
        public static string FAM00155 {
            get {
                return ResourceManager.GetString("FAM00155", resourceCulture);
            }
        }
        
        public static string FAM00156 {
            get {
                return ResourceManager.GetString("FAM00156", resourceCulture);
            }
        }
        
        public static string FAM00157 {
            get {
                return ResourceManager.GetString("FAM00157", resourceCulture);
            }
        }
        
        public static string FAM00158 {
            get {
                return ResourceManager.GetString("FAM00158", resourceCulture);
            }
        }
        
        public static string FAM00159 {
            get {
                return ResourceManager.GetString("FAM00159", resourceCulture);
            }
        }
        
        public static string FAM0016 {
            get {
                return ResourceManager.GetString("FAM0016", resourceCulture);
            }
        }
        
        public static string FAM00160 {
            get {
                return ResourceManager.GetString("FAM00160", resourceCulture);
            }
        }
        
        public static string FAM00161 {
            get {
                return ResourceManager.GetString("FAM00161", resourceCulture);
            }
        }
        
        public static string FAM00162 {
            get {
                return ResourceManager.GetString("FAM00162", resourceCulture);
            }
        }
        
        public static string FAM00163 {
            get {
                return ResourceManager.GetString("FAM00163", resourceCulture);
            }
        }
        
        public static string FAM00164 {
            get {
                return ResourceManager.GetString("FAM00164", resourceCulture);
            }
        }
        
        public static string FAM00165 {
            get {
                return ResourceManager.GetString("FAM00165", resourceCulture);
            }
        }
        
        public static string FAM00166 {
            get {
                return ResourceManager.GetString("FAM00166", resourceCulture);
            }
        }
        
        public static string FAM00167 {
            get {
                return ResourceManager.GetString("FAM00167", resourceCulture);
            }
        }
        
        public static string FAM00168 {
            get {
                return ResourceManager.GetString("FAM00168", resourceCulture);
            }
        }
        
        public static string FAM00169 {
            get {
                return ResourceManager.GetString("FAM00169", resourceCulture);
            }
        }
        
        public static string FAM0017 {
            get {
                return ResourceManager.GetString("FAM0017", resourceCulture);
            }
        }
        
        public static string FAM00170 {
            get {
                return ResourceManager.GetString("FAM00170", resourceCulture);
            }
        }
        
        public static string FAM00171 {
            get {
                return ResourceManager.GetString("FAM00171", resourceCulture);
            }
        }
        
        public static string FAM00172 {
            get {
                return ResourceManager.GetString("FAM00172", resourceCulture);
            }
        }
        
        public static string FAM00173 {
            get {
                return ResourceManager.GetString("FAM00173", resourceCulture);
            }
        }
        
        public static string FAM00174 {
            get {
                return ResourceManager.GetString("FAM00174", resourceCulture);
            }
        }
        
        public static string FAM00175 {
            get {
                return ResourceManager.GetString("FAM00175", resourceCulture);
            }
        }
        
        public static string FAM00176 {
            get {
                return ResourceManager.GetString("FAM00176", resourceCulture);
            }
        }
        
        public static string FAM00177 {
            get {
                return ResourceManager.GetString("FAM00177", resourceCulture);
            }
        }
        
        public static string FAM00178 {
            get {
                return ResourceManager.GetString("FAM00178", resourceCulture);
            }
        }
        
        public static string FAM00179 {
            get {
                return ResourceManager.GetString("FAM00179", resourceCulture);
            }
        }
        
        public static string FAM0018 {
            get {
                return ResourceManager.GetString("FAM0018", resourceCulture);
            }
        }
        
        public static string FAM00180 {
            get {
                return ResourceManager.GetString("FAM00180", resourceCulture);
            }
        }
        
        public static string FAM00181 {
            get {
                return ResourceManager.GetString("FAM00181", resourceCulture);
            }
        }
        
        public static string FAM00182 {
            get {
                return ResourceManager.GetString("FAM00182", resourceCulture);
            }
        }
        
        public static string FAM00183 {
            get {
                return ResourceManager.GetString("FAM00183", resourceCulture);
            }
        }
        
        public static string FAM00184 {
            get {
                return ResourceManager.GetString("FAM00184", resourceCulture);
            }
        }
        
        public static string FAM00185 {
            get {
                return ResourceManager.GetString("FAM00185", resourceCulture);
            }
        }
        
        public static string FAM00186 {
            get {
                return ResourceManager.GetString("FAM00186", resourceCulture);
            }
        }
        
        public static string FAM00187 {
            get {
                return ResourceManager.GetString("FAM00187", resourceCulture);
            }
        }
        
        public static string FAM00188 {
            get {
                return ResourceManager.GetString("FAM00188", resourceCulture);
            }
        }
        
        public static string FAM00189 {
            get {
                return ResourceManager.GetString("FAM00189", resourceCulture);
            }
        }
        
        public static string FAM0019 {
            get {
                return ResourceManager.GetString("FAM0019", resourceCulture);
            }
        }
    }
}
