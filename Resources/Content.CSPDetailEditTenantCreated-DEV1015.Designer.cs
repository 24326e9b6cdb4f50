namespace Resources {
    using System;
    
    
    public partial class Content {
        
        public static string CSPDetailEditTenantCreated {
            get {
                return ResourceManager.GetString("CSPDetailEditTenantCreated", resourceCulture);
            }
        }
        
        public static string CSPDistributor {
            get {
                return ResourceManager.GetString("CSPDistributor", resourceCulture);
            }
        }
        
        public static string CSPDistributors {
            get {
                return ResourceManager.GetString("CSPDistributors", resourceCulture);
            }
        }
        
        public static string CSPDomainAddPopupNotice {
            get {
                return ResourceManager.GetString("CSPDomainAddPopupNotice", resourceCulture);
            }
        }
        
        public static string CSPMFAShellErrorMsg {
            get {
                return ResourceManager.GetString("CSPMFAShellErrorMsg", resourceCulture);
            }
        }
        
        public static string CSPOffersPrice {
            get {
                return ResourceManager.GetString("CSPOffersPrice", resourceCulture);
            }
        }
        
        public static string CSPPlanMarginFormatError {
            get {
                return ResourceManager.GetString("CSPPlanMarginFormatError", resourceCulture);
            }
        }
        
        public static string CSPProductsSyncJobs {
            get {
                return ResourceManager.GetString("CSPProductsSyncJobs", resourceCulture);
            }
        }
        
        public static string CSPProfile {
            get {
                return ResourceManager.GetString("CSPProfile", resourceCulture);
            }
        }
        
        public static string CSPProfileManageHelpLink {
            get {
                return ResourceManager.GetString("CSPProfileManageHelpLink", resourceCulture);
            }
        }
        
        public static string CSPSubsConvertToPaidNowMsg {
            get {
                return ResourceManager.GetString("CSPSubsConvertToPaidNowMsg", resourceCulture);
            }
        }
        
        public static string CSPSubsConvertToPaidNowMsgExpiring {
            get {
                return ResourceManager.GetString("CSPSubsConvertToPaidNowMsgExpiring", resourceCulture);
            }
        }
        
        public static string CSPSupported {
            get {
                return ResourceManager.GetString("CSPSupported", resourceCulture);
            }
        }
        
        public static string CSRInformation {
            get {
                return ResourceManager.GetString("CSRInformation", resourceCulture);
            }
        }
        
        public static string CSRMissing {
            get {
                return ResourceManager.GetString("CSRMissing", resourceCulture);
            }
        }
        
        public static string CSRValidated {
            get {
                return ResourceManager.GetString("CSRValidated", resourceCulture);
            }
        }
        
        public static string CSVDuplicateOfferNameError {
            get {
                return ResourceManager.GetString("CSVDuplicateOfferNameError", resourceCulture);
            }
        }
        
        public static string CSVMissingColError {
            get {
                return ResourceManager.GetString("CSVMissingColError", resourceCulture);
            }
        }
        
        public static string Cur1 {
            get {
                return ResourceManager.GetString("Cur1", resourceCulture);
            }
        }
        
        public static string Cur10 {
            get {
                return ResourceManager.GetString("Cur10", resourceCulture);
            }
        }
        
        public static string Cur11 {
            get {
                return ResourceManager.GetString("Cur11", resourceCulture);
            }
        }
        
        public static string Cur12 {
            get {
                return ResourceManager.GetString("Cur12", resourceCulture);
            }
        }
        
        public static string Cur13 {
            get {
                return ResourceManager.GetString("Cur13", resourceCulture);
            }
        }
        
        public static string Cur14 {
            get {
                return ResourceManager.GetString("Cur14", resourceCulture);
            }
        }
        
        public static string Cur15 {
            get {
                return ResourceManager.GetString("Cur15", resourceCulture);
            }
        }
        
        public static string Cur16 {
            get {
                return ResourceManager.GetString("Cur16", resourceCulture);
            }
        }
        
        public static string Cur17 {
            get {
                return ResourceManager.GetString("Cur17", resourceCulture);
            }
        }
        
        public static string Cur18 {
            get {
                return ResourceManager.GetString("Cur18", resourceCulture);
            }
        }
        
        public static string Cur19 {
            get {
                return ResourceManager.GetString("Cur19", resourceCulture);
            }
        }
        
        public static string Cur2 {
            get {
                return ResourceManager.GetString("Cur2", resourceCulture);
            }
        }
        
        public static string Cur20 {
            get {
                return ResourceManager.GetString("Cur20", resourceCulture);
            }
        }
        
        public static string Cur21 {
            get {
                return ResourceManager.GetString("Cur21", resourceCulture);
            }
        }
        
        public static string Cur22 {
            get {
                return ResourceManager.GetString("Cur22", resourceCulture);
            }
        }
        
        public static string Cur23 {
            get {
                return ResourceManager.GetString("Cur23", resourceCulture);
            }
        }
        
        public static string Cur24 {
            get {
                return ResourceManager.GetString("Cur24", resourceCulture);
            }
        }
        
        public static string Cur25 {
            get {
                return ResourceManager.GetString("Cur25", resourceCulture);
            }
        }
        
        public static string Cur26 {
            get {
                return ResourceManager.GetString("Cur26", resourceCulture);
            }
        }
        
        public static string Cur27 {
            get {
                return ResourceManager.GetString("Cur27", resourceCulture);
            }
        }
        
        public static string Cur28 {
            get {
                return ResourceManager.GetString("Cur28", resourceCulture);
            }
        }
        
        public static string Cur29 {
            get {
                return ResourceManager.GetString("Cur29", resourceCulture);
            }
        }
        
        public static string Cur3 {
            get {
                return ResourceManager.GetString("Cur3", resourceCulture);
            }
        }
        
        public static string Cur30 {
            get {
                return ResourceManager.GetString("Cur30", resourceCulture);
            }
        }
        
        public static string Cur31 {
            get {
                return ResourceManager.GetString("Cur31", resourceCulture);
            }
        }
        
        public static string Cur32 {
            get {
                return ResourceManager.GetString("Cur32", resourceCulture);
            }
        }
        
        public static string Cur33 {
            get {
                return ResourceManager.GetString("Cur33", resourceCulture);
            }
        }
        
        public static string Cur34 {
            get {
                return ResourceManager.GetString("Cur34", resourceCulture);
            }
        }
        
        public static string Cur35 {
            get {
                return ResourceManager.GetString("Cur35", resourceCulture);
            }
        }
        
        public static string Cur36 {
            get {
                return ResourceManager.GetString("Cur36", resourceCulture);
            }
        }
        
        public static string Cur37 {
            get {
                return ResourceManager.GetString("Cur37", resourceCulture);
            }
        }
        
        public static string Cur38 {
            get {
                return ResourceManager.GetString("Cur38", resourceCulture);
            }
        }
        
        public static string Cur39 {
            get {
                return ResourceManager.GetString("Cur39", resourceCulture);
            }
        }
        
        public static string Cur4 {
            get {
                return ResourceManager.GetString("Cur4", resourceCulture);
            }
        }
        
        public static string Cur40 {
            get {
                return ResourceManager.GetString("Cur40", resourceCulture);
            }
        }
        
        public static string Cur41 {
            get {
                return ResourceManager.GetString("Cur41", resourceCulture);
            }
        }
        
        public static string Cur42 {
            get {
                return ResourceManager.GetString("Cur42", resourceCulture);
            }
        }
        
        public static string Cur43 {
            get {
                return ResourceManager.GetString("Cur43", resourceCulture);
            }
        }
        
        public static string Cur44 {
            get {
                return ResourceManager.GetString("Cur44", resourceCulture);
            }
        }
        
        public static string Cur45 {
            get {
                return ResourceManager.GetString("Cur45", resourceCulture);
            }
        }
        
        public static string Cur46 {
            get {
                return ResourceManager.GetString("Cur46", resourceCulture);
            }
        }
        
        public static string Cur47 {
            get {
                return ResourceManager.GetString("Cur47", resourceCulture);
            }
        }
        
        public static string Cur48 {
            get {
                return ResourceManager.GetString("Cur48", resourceCulture);
            }
        }
        
        public static string Cur49 {
            get {
                return ResourceManager.GetString("Cur49", resourceCulture);
            }
        }
        
        public static string Cur5 {
            get {
                return ResourceManager.GetString("Cur5", resourceCulture);
            }
        }
        
        public static string Cur50 {
            get {
                return ResourceManager.GetString("Cur50", resourceCulture);
            }
        }
        
        public static string Cur51 {
            get {
                return ResourceManager.GetString("Cur51", resourceCulture);
            }
        }
        
        public static string Cur52 {
            get {
                return ResourceManager.GetString("Cur52", resourceCulture);
            }
        }
        
        public static string Cur53 {
            get {
                return ResourceManager.GetString("Cur53", resourceCulture);
            }
        }
        
        public static string Cur54 {
            get {
                return ResourceManager.GetString("Cur54", resourceCulture);
            }
        }
        
        public static string Cur55 {
            get {
                return ResourceManager.GetString("Cur55", resourceCulture);
            }
        }
        
        public static string Cur56 {
            get {
                return ResourceManager.GetString("Cur56", resourceCulture);
            }
        }
        
        public static string Cur57 {
            get {
                return ResourceManager.GetString("Cur57", resourceCulture);
            }
        }
        
        public static string Cur58 {
            get {
                return ResourceManager.GetString("Cur58", resourceCulture);
            }
        }
        
        public static string Cur59 {
            get {
                return ResourceManager.GetString("Cur59", resourceCulture);
            }
        }
        
        public static string Cur6 {
            get {
                return ResourceManager.GetString("Cur6", resourceCulture);
            }
        }
        
        public static string Cur60 {
            get {
                return ResourceManager.GetString("Cur60", resourceCulture);
            }
        }
        
        public static string Cur61 {
            get {
                return ResourceManager.GetString("Cur61", resourceCulture);
            }
        }
        
        public static string Cur7 {
            get {
                return ResourceManager.GetString("Cur7", resourceCulture);
            }
        }
        
        public static string Cur8 {
            get {
                return ResourceManager.GetString("Cur8", resourceCulture);
            }
        }
        
        public static string Cur9 {
            get {
                return ResourceManager.GetString("Cur9", resourceCulture);
            }
        }
        
        public static string CurrentConfigDomainControllers {
            get {
                return ResourceManager.GetString("CurrentConfigDomainControllers", resourceCulture);
            }
        }
        
        public static string CurrentDomainControllers {
            get {
                return ResourceManager.GetString("CurrentDomainControllers", resourceCulture);
            }
        }
        
        public static string CurrentGlobalCatalogs {
            get {
                return ResourceManager.GetString("CurrentGlobalCatalogs", resourceCulture);
            }
        }
        
        public static string CurrentSize {
            get {
                return ResourceManager.GetString("CurrentSize", resourceCulture);
            }
        }
        
        public static string CurrentSizeInMB {
            get {
                return ResourceManager.GetString("CurrentSizeInMB", resourceCulture);
            }
        }
        
        public static string Currentstatus {
            get {
                return ResourceManager.GetString("Currentstatus", resourceCulture);
            }
        }
        
        public static string CurrentWebLoad {
            get {
                return ResourceManager.GetString("CurrentWebLoad", resourceCulture);
            }
        }
        
        public static string CurrentWFStorageStatus {
            get {
                return ResourceManager.GetString("CurrentWFStorageStatus", resourceCulture);
            }
        }
        
        public static string CustExchServicePlan {
            get {
                return ResourceManager.GetString("CustExchServicePlan", resourceCulture);
            }
        }
        
        public static string CustomAddressType {
            get {
                return ResourceManager.GetString("CustomAddressType", resourceCulture);
            }
        }
        
        public static string CustomAddressTypeNote {
            get {
                return ResourceManager.GetString("CustomAddressTypeNote", resourceCulture);
            }
        }
        
        public static string CustomAttribute {
            get {
                return ResourceManager.GetString("CustomAttribute", resourceCulture);
            }
        }
        
        public static string CustomAttributes {
            get {
                return ResourceManager.GetString("CustomAttributes", resourceCulture);
            }
        }
        
        public static string Customer {
            get {
                return ResourceManager.GetString("Customer", resourceCulture);
            }
        }
        
        public static string CustomerAccountShould {
            get {
                return ResourceManager.GetString("CustomerAccountShould", resourceCulture);
            }
        }
        
        public static string CustomerCompanyName {
            get {
                return ResourceManager.GetString("CustomerCompanyName", resourceCulture);
            }
        }
        
        public static string CustomerDataShould {
            get {
                return ResourceManager.GetString("CustomerDataShould", resourceCulture);
            }
        }
        
        public static string CustomerExportAllowed {
            get {
                return ResourceManager.GetString("CustomerExportAllowed", resourceCulture);
            }
        }
        
        public static string CustomerImportAllowed {
            get {
                return ResourceManager.GetString("CustomerImportAllowed", resourceCulture);
            }
        }
        
        public static string CustomerNumber {
            get {
                return ResourceManager.GetString("CustomerNumber", resourceCulture);
            }
        }
        
        public static string CustomerPackage {
            get {
                return ResourceManager.GetString("CustomerPackage", resourceCulture);
            }
        }
        
        public static string Customers {
            get {
                return ResourceManager.GetString("Customers", resourceCulture);
            }
        }
        
        public static string CustomerServerMappings {
            get {
                return ResourceManager.GetString("CustomerServerMappings", resourceCulture);
            }
        }
        
        public static string CustomerSubsCount {
            get {
                return ResourceManager.GetString("CustomerSubsCount", resourceCulture);
            }
        }
        
        public static string CustomerTarrifs {
            get {
                return ResourceManager.GetString("CustomerTarrifs", resourceCulture);
            }
        }
        
        public static string CustomizeMiscProductCategoryNames {
            get {
                return ResourceManager.GetString("CustomizeMiscProductCategoryNames", resourceCulture);
            }
        }
        
        public static string CustomLabel {
            get {
                return ResourceManager.GetString("CustomLabel", resourceCulture);
            }
        }
        
        public static string CustomNameServerManageAllowed {
            get {
                return ResourceManager.GetString("CustomNameServerManageAllowed", resourceCulture);
            }
        }
        
        public static string CustomNodeLangTitle {
            get {
                return ResourceManager.GetString("CustomNodeLangTitle", resourceCulture);
            }
        }
        
        public static string CustomNodeMergeError {
            get {
                return ResourceManager.GetString("CustomNodeMergeError", resourceCulture);
            }
        }
        
        public static string CustomOfferName {
            get {
                return ResourceManager.GetString("CustomOfferName", resourceCulture);
            }
        }
        
        public static string CustomPricing {
            get {
                return ResourceManager.GetString("CustomPricing", resourceCulture);
            }
        }
        
        public static string CustPermenantDelConfigOptionStr {
            get {
                return ResourceManager.GetString("CustPermenantDelConfigOptionStr", resourceCulture);
            }
        }
        
        public static string CV {
            get {
                return ResourceManager.GetString("CV", resourceCulture);
            }
        }
        
        public static string DAG {
            get {
                return ResourceManager.GetString("DAG", resourceCulture);
            }
        }
        
        public static string DashboardStatsReport {
            get {
                return ResourceManager.GetString("DashboardStatsReport", resourceCulture);
            }
        }
        
        public static string DatabaseAvailabilityGroup {
            get {
                return ResourceManager.GetString("DatabaseAvailabilityGroup", resourceCulture);
            }
        }
        
        public static string DatabaseBackupsManager {
            get {
                return ResourceManager.GetString("DatabaseBackupsManager", resourceCulture);
            }
        }
        
        public static string DatabaseHostingUsageReport {
            get {
                return ResourceManager.GetString("DatabaseHostingUsageReport", resourceCulture);
            }
        }
        
        public static string DatabaseLogs {
            get {
                return ResourceManager.GetString("DatabaseLogs", resourceCulture);
            }
        }
        
        public static string DatabaseOnly {
            get {
                return ResourceManager.GetString("DatabaseOnly", resourceCulture);
            }
        }
        
        public static string DatabaseOnlySubscription {
            get {
                return ResourceManager.GetString("DatabaseOnlySubscription", resourceCulture);
            }
        }
        
        public static string DatabasePath {
            get {
                return ResourceManager.GetString("DatabasePath", resourceCulture);
            }
        }
        
        public static string databaseQuotaIsMust {
            get {
                return ResourceManager.GetString("databaseQuotaIsMust", resourceCulture);
            }
        }
        
        public static string DatabaseSizeInMB {
            get {
                return ResourceManager.GetString("DatabaseSizeInMB", resourceCulture);
            }
        }
        
        public static string DatabaseUsageGB {
            get {
                return ResourceManager.GetString("DatabaseUsageGB", resourceCulture);
            }
        }
        
        public static string DatabaseUsageHistory {
            get {
                return ResourceManager.GetString("DatabaseUsageHistory", resourceCulture);
            }
        }
        
        public static string DataFile {
            get {
                return ResourceManager.GetString("DataFile", resourceCulture);
            }
        }
        
        public static string DataFilePath {
            get {
                return ResourceManager.GetString("DataFilePath", resourceCulture);
            }
        }
        
        public static string DataWriteTimeStamp {
            get {
                return ResourceManager.GetString("DataWriteTimeStamp", resourceCulture);
            }
        }
        
        public static string DateAccepted {
            get {
                return ResourceManager.GetString("DateAccepted", resourceCulture);
            }
        }
        
        public static string DateCreated {
            get {
                return ResourceManager.GetString("DateCreated", resourceCulture);
            }
        }
        
        public static string DateDeleted {
            get {
                return ResourceManager.GetString("DateDeleted", resourceCulture);
            }
        }
        
        public static string DateFromTo {
            get {
                return ResourceManager.GetString("DateFromTo", resourceCulture);
            }
        }
        
        public static string DateTime {
            get {
                return ResourceManager.GetString("DateTime", resourceCulture);
            }
        }
        
        public static string DaysBeforeExpiration {
            get {
                return ResourceManager.GetString("DaysBeforeExpiration", resourceCulture);
            }
        }
        
        public static string DaysBeforePasswordsExpire {
            get {
                return ResourceManager.GetString("DaysBeforePasswordsExpire", resourceCulture);
            }
        }
        
        public static string daysExpireRequired {
            get {
                return ResourceManager.GetString("daysExpireRequired", resourceCulture);
            }
        }
        
        public static string DaysNotifiedAboutExpiration {
            get {
                return ResourceManager.GetString("DaysNotifiedAboutExpiration", resourceCulture);
            }
        }
        
        public static string DaysOfDeletion {
            get {
                return ResourceManager.GetString("DaysOfDeletion", resourceCulture);
            }
        }
        
        public static string DaysSinceFirstSync {
            get {
                return ResourceManager.GetString("DaysSinceFirstSync", resourceCulture);
            }
        }
        
        public static string DaysSinceLastSync {
            get {
                return ResourceManager.GetString("DaysSinceLastSync", resourceCulture);
            }
        }
        
        public static string DaystoKeepMF {
            get {
                return ResourceManager.GetString("DaystoKeepMF", resourceCulture);
            }
        }
        
        public static string DaysWhenDiskIsOverUsed {
            get {
                return ResourceManager.GetString("DaysWhenDiskIsOverUsed", resourceCulture);
            }
        }
        
        public static string DB0001 {
            get {
                return ResourceManager.GetString("DB0001", resourceCulture);
            }
        }
        
        public static string DB0002 {
            get {
                return ResourceManager.GetString("DB0002", resourceCulture);
            }
        }
        
        public static string DB0004 {
            get {
                return ResourceManager.GetString("DB0004", resourceCulture);
            }
        }
        
        public static string DB0010 {
            get {
                return ResourceManager.GetString("DB0010", resourceCulture);
            }
        }
        
        public static string DB003 {
            get {
                return ResourceManager.GetString("DB003", resourceCulture);
            }
        }
        
        public static string DB005 {
            get {
                return ResourceManager.GetString("DB005", resourceCulture);
            }
        }
        
        public static string DB006 {
            get {
                return ResourceManager.GetString("DB006", resourceCulture);
            }
        }
        
        public static string DB007 {
            get {
                return ResourceManager.GetString("DB007", resourceCulture);
            }
        }
        
        public static string DB008 {
            get {
                return ResourceManager.GetString("DB008", resourceCulture);
            }
        }
        
        public static string DB009 {
            get {
                return ResourceManager.GetString("DB009", resourceCulture);
            }
        }
        
        public static string DB010 {
            get {
                return ResourceManager.GetString("DB010", resourceCulture);
            }
        }
        
        public static string DB011 {
            get {
                return ResourceManager.GetString("DB011", resourceCulture);
            }
        }
        
        public static string DB012 {
            get {
                return ResourceManager.GetString("DB012", resourceCulture);
            }
        }
        
        public static string DB013 {
            get {
                return ResourceManager.GetString("DB013", resourceCulture);
            }
        }
        
        public static string DB014 {
            get {
                return ResourceManager.GetString("DB014", resourceCulture);
            }
        }
        
        public static string DB015 {
            get {
                return ResourceManager.GetString("DB015", resourceCulture);
            }
        }
        
        public static string DBAutoShrinkEnabled {
            get {
                return ResourceManager.GetString("DBAutoShrinkEnabled", resourceCulture);
            }
        }
        
        public static string DBCollation {
            get {
                return ResourceManager.GetString("DBCollation", resourceCulture);
            }
        }
        
        public static string DBNameCannotBeEmpty {
            get {
                return ResourceManager.GetString("DBNameCannotBeEmpty", resourceCulture);
            }
        }
        
        public static string DBNameCannotHaveSpace {
            get {
                return ResourceManager.GetString("DBNameCannotHaveSpace", resourceCulture);
            }
        }
        
        public static string DBOnlyHostingAccounts {
            get {
                return ResourceManager.GetString("DBOnlyHostingAccounts", resourceCulture);
            }
        }
        
        public static string DBOwner {
            get {
                return ResourceManager.GetString("DBOwner", resourceCulture);
            }
        }
        
        public static string dbOwnerError {
            get {
                return ResourceManager.GetString("dbOwnerError", resourceCulture);
            }
        }
        
        public static string DBStatus {
            get {
                return ResourceManager.GetString("DBStatus", resourceCulture);
            }
        }
        
        public static string DBSubscribed {
            get {
                return ResourceManager.GetString("DBSubscribed", resourceCulture);
            }
        }
        
        public static string DbUpdateTimeStamp {
            get {
                return ResourceManager.GetString("DbUpdateTimeStamp", resourceCulture);
            }
        }
        
        public static string DBUsageReport {
            get {
                return ResourceManager.GetString("DBUsageReport", resourceCulture);
            }
        }
        
        public static string DC {
            get {
                return ResourceManager.GetString("DC", resourceCulture);
            }
        }
        
        public static string DcAccounts {
            get {
                return ResourceManager.GetString("DcAccounts", resourceCulture);
            }
        }
        
        public static string De336 {
            get {
                return ResourceManager.GetString("De336", resourceCulture);
            }
        }
        
        public static string DeActivateRuleOnFollowingDate {
            get {
                return ResourceManager.GetString("DeActivateRuleOnFollowingDate", resourceCulture);
            }
        }
        
        public static string DebtorAccountName {
            get {
                return ResourceManager.GetString("DebtorAccountName", resourceCulture);
            }
        }
        
        public static string DebtorBankId {
            get {
                return ResourceManager.GetString("DebtorBankId", resourceCulture);
            }
        }
        
        public static string DebtorBankName {
            get {
                return ResourceManager.GetString("DebtorBankName", resourceCulture);
            }
        }
        
        public static string DebtorBIC {
            get {
                return ResourceManager.GetString("DebtorBIC", resourceCulture);
            }
        }
        
        public static string DebtorCity {
            get {
                return ResourceManager.GetString("DebtorCity", resourceCulture);
            }
        }
        
        public static string DebtorCompanyName {
            get {
                return ResourceManager.GetString("DebtorCompanyName", resourceCulture);
            }
        }
        
        public static string DebtorCountry {
            get {
                return ResourceManager.GetString("DebtorCountry", resourceCulture);
            }
        }
        
        public static string DebtorDetails {
            get {
                return ResourceManager.GetString("DebtorDetails", resourceCulture);
            }
        }
        
        public static string DebtorIBAN {
            get {
                return ResourceManager.GetString("DebtorIBAN", resourceCulture);
            }
        }
        
        public static string DebtorReference {
            get {
                return ResourceManager.GetString("DebtorReference", resourceCulture);
            }
        }
        
        public static string DebtorSignerName {
            get {
                return ResourceManager.GetString("DebtorSignerName", resourceCulture);
            }
        }
        
        public static string DebtorStreetAddress {
            get {
                return ResourceManager.GetString("DebtorStreetAddress", resourceCulture);
            }
        }
        
        public static string DebtorZip {
            get {
                return ResourceManager.GetString("DebtorZip", resourceCulture);
            }
        }
        
        public static string DedicatedIPManageAllowed {
            get {
                return ResourceManager.GetString("DedicatedIPManageAllowed", resourceCulture);
            }
        }
        
        public static string DefaultCallRates {
            get {
                return ResourceManager.GetString("DefaultCallRates", resourceCulture);
            }
        }
        
        public static string DefaultCurrency {
            get {
                return ResourceManager.GetString("DefaultCurrency", resourceCulture);
            }
        }
        
        public static string DefaultDomain {
            get {
                return ResourceManager.GetString("DefaultDomain", resourceCulture);
            }
        }
        
        public static string DefaultGlobalCatalog {
            get {
                return ResourceManager.GetString("DefaultGlobalCatalog", resourceCulture);
            }
        }
        
        public static string DefaultInstrumentationEnabled {
            get {
                return ResourceManager.GetString("DefaultInstrumentationEnabled", resourceCulture);
            }
        }
        
        public static string DefaultOrganizationsSettings {
            get {
                return ResourceManager.GetString("DefaultOrganizationsSettings", resourceCulture);
            }
        }
        
        public static string DefaultPFM {
            get {
                return ResourceManager.GetString("DefaultPFM", resourceCulture);
            }
        }
        
        public static string DefaultPreferredDomainControllers {
            get {
                return ResourceManager.GetString("DefaultPreferredDomainControllers", resourceCulture);
            }
        }
        
        public static string DefaultRules {
            get {
                return ResourceManager.GetString("DefaultRules", resourceCulture);
            }
        }
        
        public static string Defaults {
            get {
                return ResourceManager.GetString("Defaults", resourceCulture);
            }
        }
        
        public static string DefaultSettings {
            get {
                return ResourceManager.GetString("DefaultSettings", resourceCulture);
            }
        }
        
        public static string DefaultSkin {
            get {
                return ResourceManager.GetString("DefaultSkin", resourceCulture);
            }
        }
        
        public static string DefaultToMainClientPrinter {
            get {
                return ResourceManager.GetString("DefaultToMainClientPrinter", resourceCulture);
            }
        }
        
        public static string DeferMessageIfRuleProcessingNotComplete {
            get {
                return ResourceManager.GetString("DeferMessageIfRuleProcessingNotComplete", resourceCulture);
            }
        }
        
        public static string DelAddNewDNSZone {
            get {
                return ResourceManager.GetString("DelAddNewDNSZone", resourceCulture);
            }
        }
        
        public static string DelayedAutoStart {
            get {
                return ResourceManager.GetString("DelayedAutoStart", resourceCulture);
            }
        }
        
        public static string DeleteAttachments {
            get {
                return ResourceManager.GetString("DeleteAttachments", resourceCulture);
            }
        }
        
        public static string DeleteBulkDNSZoneJobAdded {
            get {
                return ResourceManager.GetString("DeleteBulkDNSZoneJobAdded", resourceCulture);
            }
        }
        
        public static string DeleteComments {
            get {
                return ResourceManager.GetString("DeleteComments", resourceCulture);
            }
        }
        
        public static string DeletedCount {
            get {
                return ResourceManager.GetString("DeletedCount", resourceCulture);
            }
        }
        
        public static string DeleteDomainSPAMExperts {
            get {
                return ResourceManager.GetString("DeleteDomainSPAMExperts", resourceCulture);
            }
        }
        
        public static string DeletedUsers {
            get {
                return ResourceManager.GetString("DeletedUsers", resourceCulture);
            }
        }
        
        public static string DeletedVHDspath {
            get {
                return ResourceManager.GetString("DeletedVHDspath", resourceCulture);
            }
        }
        
        public static string DeleteExistingFiles {
            get {
                return ResourceManager.GetString("DeleteExistingFiles", resourceCulture);
            }
        }
        
        public static string DeleteSelected {
            get {
                return ResourceManager.GetString("DeleteSelected", resourceCulture);
            }
        }
        
        public static string DeleteSelectedLocale {
            get {
                return ResourceManager.GetString("DeleteSelectedLocale", resourceCulture);
            }
        }
        
        public static string DeleteSelectedMailboxes {
            get {
                return ResourceManager.GetString("DeleteSelectedMailboxes", resourceCulture);
            }
        }
        
        public static string DeleteSelectedVMs {
            get {
                return ResourceManager.GetString("DeleteSelectedVMs", resourceCulture);
            }
        }
        
        public static string DeleteSubject {
            get {
                return ResourceManager.GetString("DeleteSubject", resourceCulture);
            }
        }
        
        public static string DeliverAndForward {
            get {
                return ResourceManager.GetString("DeliverAndForward", resourceCulture);
            }
        }
        
        public static string DeliveryManagement {
            get {
                return ResourceManager.GetString("DeliveryManagement", resourceCulture);
            }
        }
        
        public static string Denythisuserpermissionstologonto {
            get {
                return ResourceManager.GetString("Denythisuserpermissionstologonto", resourceCulture);
            }
        }
        
        public static string Description {
            get {
                return ResourceManager.GetString("Description", resourceCulture);
            }
        }
        
        public static string DescriptionValidation {
            get {
                return ResourceManager.GetString("DescriptionValidation", resourceCulture);
            }
        }
        
        public static string DestinationCountries {
            get {
                return ResourceManager.GetString("DestinationCountries", resourceCulture);
            }
        }
        
        public static string DestinationCountryCode {
            get {
                return ResourceManager.GetString("DestinationCountryCode", resourceCulture);
            }
        }
        
        public static string DestinationIP {
            get {
                return ResourceManager.GetString("DestinationIP", resourceCulture);
            }
        }
        
        public static string DestinationPort {
            get {
                return ResourceManager.GetString("DestinationPort", resourceCulture);
            }
        }
        
        public static string DestinationPortRange {
            get {
                return ResourceManager.GetString("DestinationPortRange", resourceCulture);
            }
        }
        
        public static string DestinationPortRangeNotice {
            get {
                return ResourceManager.GetString("DestinationPortRangeNotice", resourceCulture);
            }
        }
        
        public static string Detail {
            get {
                return ResourceManager.GetString("Detail", resourceCulture);
            }
        }
        
        public static string DetailedUsageReport {
            get {
                return ResourceManager.GetString("DetailedUsageReport", resourceCulture);
            }
        }
        
        public static string DEV1000 {
            get {
                return ResourceManager.GetString("DEV1000", resourceCulture);
            }
        }
        
        public static string DEV1001 {
            get {
                return ResourceManager.GetString("DEV1001", resourceCulture);
            }
        }
        
        public static string DEV10011 {
            get {
                return ResourceManager.GetString("DEV10011", resourceCulture);
            }
        }
        
        public static string DEV1002 {
            get {
                return ResourceManager.GetString("DEV1002", resourceCulture);
            }
        }
        
        public static string DEV1003 {
            get {
                return ResourceManager.GetString("DEV1003", resourceCulture);
            }
        }
        
        public static string DEV1004 {
            get {
                return ResourceManager.GetString("DEV1004", resourceCulture);
            }
        }
        
        public static string DEV10041 {
            get {
                return ResourceManager.GetString("DEV10041", resourceCulture);
            }
        }
        
        public static string DEV1005 {
            get {
                return ResourceManager.GetString("DEV1005", resourceCulture);
            }
        }
        
        public static string DEV1006 {
            get {
                return ResourceManager.GetString("DEV1006", resourceCulture);
            }
        }
        
        public static string DEV10061 {
            get {
                return ResourceManager.GetString("DEV10061", resourceCulture);
            }
        }
        
        public static string DEV1007 {
            get {
                return ResourceManager.GetString("DEV1007", resourceCulture);
            }
        }
        
        public static string DEV1008 {
            get {
                return ResourceManager.GetString("DEV1008", resourceCulture);
            }
        }
        
        public static string DEV1009 {
            get {
                return ResourceManager.GetString("DEV1009", resourceCulture);
            }
        }
        
        public static string DEV1010 {
            get {
                return ResourceManager.GetString("DEV1010", resourceCulture);
            }
        }
        
        public static string DEV1011 {
            get {
                return ResourceManager.GetString("DEV1011", resourceCulture);
            }
        }
        
        public static string DEV1012 {
            get {
                return ResourceManager.GetString("DEV1012", resourceCulture);
            }
        }
        
        public static string DEV1013 {
            get {
                return ResourceManager.GetString("DEV1013", resourceCulture);
            }
        }
        
        public static string DEV1014 {
            get {
                return ResourceManager.GetString("DEV1014", resourceCulture);
            }
        }
        
        public static string DEV1015 {
            get {
                return ResourceManager.GetString("DEV1015", resourceCulture);
            }
        }
    }
}
