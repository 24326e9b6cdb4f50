#pragma warning disable 1591

namespace Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    public partial class Content {
        
        public static string CN1100007 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN1100007", resourceCulture);
            }
        }
        
        public static string CN11000070 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000070", resourceCulture);
            }
        }
        
        public static string CN11000071 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000071", resourceCulture);
            }
        }
        
        public static string CN11000072 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000072", resourceCulture);
            }
        }
        
        public static string CN11000073 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000073", resourceCulture);
            }
        }
        
        public static string CN11000074 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000074", resourceCulture);
            }
        }
        
        public static string CN11000075 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000075", resourceCulture);
            }
        }
        
        public static string CN11000076 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000076", resourceCulture);
            }
        }
        
        public static string CN11000077 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000077", resourceCulture);
            }
        }
        
        public static string CN11000078 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000078", resourceCulture);
            }
        }
        
        public static string CN11000079 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000079", resourceCulture);
            }
        }
        
        public static string CN1100008 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN1100008", resourceCulture);
            }
        }
        
        public static string CN11000080 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000080", resourceCulture);
            }
        }
        
        public static string CN11000081 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000081", resourceCulture);
            }
        }
        
        public static string CN11000082 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000082", resourceCulture);
            }
        }
        
        public static string CN11000083 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000083", resourceCulture);
            }
        }

        public static string CN11000084 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000084", resourceCulture);
            }
        }
        
        public static string CN11000085 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000085", resourceCulture);
            }
        }
        
        public static string CN11000086 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000086", resourceCulture);
            }
        }
        
        public static string CN11000087 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000087", resourceCulture);
            }
        }
        
        public static string CN11000088 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000088", resourceCulture);
            }
        }
        
        public static string CN11000089 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000089", resourceCulture);
            }
        }
        
        public static string CN1100009 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN1100009", resourceCulture);
            }
        }
        
        public static string CN11000090 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000090", resourceCulture);
            }
        }
        
        public static string CN11000091 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000091", resourceCulture);
            }
        }
        
        public static string CN11000092 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000092", resourceCulture);
            }
        }
        
        public static string CN11000093 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000093", resourceCulture);
            }
        }
        
        public static string CN11000094 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000094", resourceCulture);
            }
        }
        
        public static string CN11000095 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000095", resourceCulture);
            }
        }
        
        public static string CN11000096 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000096", resourceCulture);
            }
        }
        
        public static string CN11000097 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000097", resourceCulture);
            }
        }
        
        public static string CN11000098 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000098", resourceCulture);
            }
        }
        
        public static string CN11000099 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000099", resourceCulture);
            }
        }
        
        public static string CN11000100 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000100", resourceCulture);
            }
        }
        
        public static string CN11000101 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000101", resourceCulture);
            }
        }
        
        public static string CN11000102 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000102", resourceCulture);
            }
        }
        
        public static string CN11000103 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000103", resourceCulture);
            }
        }
        
        public static string CN11000104 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000104", resourceCulture);
            }
        }
        
        public static string CN11000105 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000105", resourceCulture);
            }
        }
        
        public static string CN11000106 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000106", resourceCulture);
            }
        }
        
        public static string CN11000107 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000107", resourceCulture);
            }
        }
        
        public static string CN11000108 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000108", resourceCulture);
            }
        }
        
        public static string CN11000109 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000109", resourceCulture);
            }
        }
        
        public static string CN11000110 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000110", resourceCulture);
            }
        }
        
        public static string CN11000111 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000111", resourceCulture);
            }
        }
        
        public static string CN11000112 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000112", resourceCulture);
            }
        }
        
        public static string CN11000113 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000113", resourceCulture);
            }
        }
        
        public static string CN11000114 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000114", resourceCulture);
            }
        }
        
        public static string CN11000115 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000115", resourceCulture);
            }
        }
        
        public static string CN11000116 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000116", resourceCulture);
            }
        }
        
        public static string CN11000117 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000117", resourceCulture);
            }
        }
        
        public static string CN11000118 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000118", resourceCulture);
            }
        }
        
        public static string CN11000119 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000119", resourceCulture);
            }
        }
        
        public static string CN11000120 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000120", resourceCulture);
            }
        }
        
        public static string CN11000121 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000121", resourceCulture);
            }
        }
        
        public static string CN11000122 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000122", resourceCulture);
            }
        }
        
        public static string CN11000123 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000123", resourceCulture);
            }
        }
        
        public static string CN11000124 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000124", resourceCulture);
            }
        }
        
        public static string CN11000125 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000125", resourceCulture);
            }
        }
        
        public static string CN11000126 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000126", resourceCulture);
            }
        }
        
        public static string CN11000127 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000127", resourceCulture);
            }
        }
        
        public static string CN11000128 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000128", resourceCulture);
            }
        }
        
        public static string CN11000129 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000129", resourceCulture);
            }
        }
        
        public static string CN11000130 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000130", resourceCulture);
            }
        }
        
        public static string CN11000131 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000131", resourceCulture);
            }
        }
        
        public static string CN11000132 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000132", resourceCulture);
            }
        }
        
        public static string CN11000133 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000133", resourceCulture);
            }
        }
        
        public static string CN11000134 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000134", resourceCulture);
            }
        }
        
        public static string CN11000135 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN11000135", resourceCulture);
            }
        }
        
        public static string CN123 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN123", resourceCulture);
            }
        }
        
        public static string CN124 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CN124", resourceCulture);
            }
        }
        
        public static string Collapsible {
            get {
                return global::Resources.Content.ResourceManager.GetString("Collapsible", resourceCulture);
            }
        }
        
        public static string CollectionName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CollectionName", resourceCulture);
            }
        }
        
        public static string Color {
            get {
                return global::Resources.Content.ResourceManager.GetString("Color", resourceCulture);
            }
        }
        
        public static string ComaSepCityOrBlank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComaSepCityOrBlank", resourceCulture);
            }
        }
        
        public static string ComaSepDatabaseOrBlank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComaSepDatabaseOrBlank", resourceCulture);
            }
        }
        
        public static string ComaSepDescOrBlank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComaSepDescOrBlank", resourceCulture);
            }
        }
        
        public static string ComaSepManagerOrBlank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComaSepManagerOrBlank", resourceCulture);
            }
        }
        
        public static string ComaSepStreetOrBlank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComaSepStreetOrBlank", resourceCulture);
            }
        }

        public static string ComEndFromDate {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComEndFromDate", resourceCulture);
            }
        }
        
        public static string ComEndToDate {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComEndToDate", resourceCulture);
            }
        }
        
        public static string CommaSeparatedAccepted {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommaSeparatedAccepted", resourceCulture);
            }
        }
        
        public static string CommaSeparatedIPsOfIISServers {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommaSeparatedIPsOfIISServers", resourceCulture);
            }
        }
        
        public static string CommaSeparatedMultiValue {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommaSeparatedMultiValue", resourceCulture);
            }
        }

        
        public static string CommaSepratedVals {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommaSepratedVals", resourceCulture);
            }
        }
        
        public static string ComMCreditLimit {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComMCreditLimit", resourceCulture);
            }
        }
        
        public static string CommercialSaaSProdPrice {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommercialSaaSProdPrice", resourceCulture);
            }
        }
        
        public static string CommonDomainName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommonDomainName", resourceCulture);
            }
        }
        
        public static string CommonName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommonName", resourceCulture);
            }
        }
        
        public static string CommonOUName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommonOUName", resourceCulture);
            }
        }
        
        public static string CommunicationManagement {
            get {
                return global::Resources.Content.ResourceManager.GetString("CommunicationManagement", resourceCulture);
            }
        }
        
        public static string CompanyAddress1 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyAddress1", resourceCulture);
            }
        }
        
        public static string CompanyContactNumber {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyContactNumber", resourceCulture);
            }
        }
        
        public static string CompanyDescription {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyDescription", resourceCulture);
            }
        }
        
        public static string CompanyDetails {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyDetails", resourceCulture);
            }
        }
        
        public static string CompanyInfo {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyInfo", resourceCulture);
            }
        }
        
        public static string CompanyInfoDetail {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyInfoDetail", resourceCulture);
            }
        }
        
        public static string CompanyInfoImage {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyInfoImage", resourceCulture);
            }
        }
        
        public static string CompanyName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyName", resourceCulture);
            }
        }
        
        public static string CompanyPhone {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompanyPhone", resourceCulture);
            }
        }
        
        public static string Comparison {
            get {
                return global::Resources.Content.ResourceManager.GetString("Comparison", resourceCulture);
            }
        }
        
        public static string CompatabilityLevel {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompatabilityLevel", resourceCulture);
            }
        }
        
        public static string Completed {
            get {
                return global::Resources.Content.ResourceManager.GetString("Completed", resourceCulture);
            }
        }
        
        public static string CompletedWithWarning {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompletedWithWarning", resourceCulture);
            }
        }
        
        public static string CompletionInProgress {
            get {
                return global::Resources.Content.ResourceManager.GetString("CompletionInProgress", resourceCulture);
            }
        }
        
        public static string ComplianceManagement {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComplianceManagement", resourceCulture);
            }
        }
        
        public static string ComplianceManagementAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComplianceManagementAllowed", resourceCulture);
            }
        }
        
        public static string ComplianceStatus {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComplianceStatus", resourceCulture);
            }
        }
        
        public static string Compliant {
            get {
                return global::Resources.Content.ResourceManager.GetString("Compliant", resourceCulture);
            }
        }
        
        public static string ComposeEmail {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComposeEmail", resourceCulture);
            }
        }
        
        public static string Computer {
            get {
                return global::Resources.Content.ResourceManager.GetString("Computer", resourceCulture);
            }
        }
        
        public static string ComRenFromDate {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComRenFromDate", resourceCulture);
            }
        }
        
        public static string ComRenToDate {
            get {
                return global::Resources.Content.ResourceManager.GetString("ComRenToDate", resourceCulture);
            }
        }
        
        public static string ConferencePIN {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConferencePIN", resourceCulture);
            }
        }

        public static string ConfigureLinkedAdSettings {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfigureLinkedAdSettings", resourceCulture);
            }
        }

        public static string ConfigureLogging {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfigureLogging", resourceCulture);
            }
        }

        public static string ConfigureMailChimp {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfigureMailChimp", resourceCulture);
            }
        }

        public static string ConfirmAction {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmAction", resourceCulture);
            }
        }

        public static string Confirmation {
            get {
                return global::Resources.Content.ResourceManager.GetString("Confirmation", resourceCulture);
            }
        }

        public static string ConfirmCancel {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmCancel", resourceCulture);
            }
        }

        public static string ConfirmLink {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmLink", resourceCulture);
            }
        }

        public static string ConfirmPassword {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmPassword", resourceCulture);
            }
        }

        public static string ConfirmSyncPolicies {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmSyncPolicies", resourceCulture);
            }
        }

        public static string ConfirmUnlockAccount {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConfirmUnlockAccount", resourceCulture);
            }
        }
        
        public static string ConflictPercentageAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConflictPercentageAllowed", resourceCulture);
            }
        }
        
        public static string ConflictPercentageAllowedRange {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConflictPercentageAllowedRange", resourceCulture);
            }
        }
        
        public static string Connect {
            get {
                return global::Resources.Content.ResourceManager.GetString("Connect", resourceCulture);
            }
        }
        
        public static string ConnectClientDevicesAtLogon {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectClientDevicesAtLogon", resourceCulture);
            }
        }
        
        public static string ConnectClientPrintersAtLogon {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectClientPrintersAtLogon", resourceCulture);
            }
        }
        
        public static string ConnectionFiltering {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectionFiltering", resourceCulture);
            }
        }
        
        public static string ConnectionStringTest {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectionStringTest", resourceCulture);
            }
        }
        
        public static string Connectivity {
            get {
                return global::Resources.Content.ResourceManager.GetString("Connectivity", resourceCulture);
            }
        }
        
        public static string ConnectivitySucessfull {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectivitySucessfull", resourceCulture);
            }
        }
        
        public static string ConnectMailbox {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConnectMailbox", resourceCulture);
            }
        }
        
        public static string ConsumedMemory {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumedMemory", resourceCulture);
            }
        }
        
        public static string ConsumedRAMInGB {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumedRAMInGB", resourceCulture);
            }
        }
        
        public static string ConsumedSpaceInGB {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumedSpaceInGB", resourceCulture);
            }
        }
        
        public static string ConsumedStorage {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumedStorage", resourceCulture);
            }
        }
        
        public static string ConsumedUnits {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumedUnits", resourceCulture);
            }
        }
        
        public static string ConsumerBank {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumerBank", resourceCulture);
            }
        }
        
        public static string ConsumerDescription {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConsumerDescription", resourceCulture);
            }
        }
        
        public static string Contact {
            get {
                return global::Resources.Content.ResourceManager.GetString("Contact", resourceCulture);
            }
        }
        
        public static string Contact_Details {
            get {
                return global::Resources.Content.ResourceManager.GetString("Contact Details", resourceCulture);
            }
        }
        
        public static string ContactAddAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactAddAllowed", resourceCulture);
            }
        }
        
        public static string ContactEditAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactEditAllowed", resourceCulture);
            }
        }
        
        public static string ContactId {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactId", resourceCulture);
            }
        }
        
        public static string ContactLDAPUrl {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactLDAPUrl", resourceCulture);
            }
        }
        
        public static string ContactManageAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactManageAllowed", resourceCulture);
            }
        }
        
        public static string Contactmethod {
            get {
                return global::Resources.Content.ResourceManager.GetString("Contactmethod", resourceCulture);
            }
        }
        
        public static string ContactOption {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactOption", resourceCulture);
            }
        }
        
        public static string ContactPerson {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactPerson", resourceCulture);
            }
        }
        
        public static string ContactRemoveAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactRemoveAllowed", resourceCulture);
            }
        }
        
        public static string ContactReports {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactReports", resourceCulture);
            }
        }
        
        public static string ContactSalesOnly {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactSalesOnly", resourceCulture);
            }
        }
        
        public static string ContactsManagement {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactsManagement", resourceCulture);
            }
        }
        
        public static string ContactsQuotaReached {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactsQuotaReached", resourceCulture);
            }
        }
        
        public static string ContactsReport {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactsReport", resourceCulture);
            }
        }
        
        public static string ContactUs {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContactUs", resourceCulture);
            }
        }
        
        public static string ContentFiltering {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContentFiltering", resourceCulture);
            }
        }
        
        public static string ContentIndexState {
            get {
                return global::Resources.Content.ResourceManager.GetString("ContentIndexState", resourceCulture);
            }
        }
        
        public static string ControlPanelServers {
            get {
                return global::Resources.Content.ResourceManager.GetString("ControlPanelServers", resourceCulture);
            }
        }
        
        public static string ControlServer {
            get {
                return global::Resources.Content.ResourceManager.GetString("ControlServer", resourceCulture);
            }
        }
        
        public static string Convert {
            get {
                return global::Resources.Content.ResourceManager.GetString("Convert", resourceCulture);
            }
        }
        
        public static string ConvertMailboxType {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConvertMailboxType", resourceCulture);
            }
        }
        
        public static string ConverttoEquipment {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConverttoEquipment", resourceCulture);
            }
        }
        
        public static string ConvertToResellerAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConvertToResellerAllowed", resourceCulture);
            }
        }
        
        public static string ConverttoRoom {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConverttoRoom", resourceCulture);
            }
        }
        
        public static string ConverttoShared {
            get {
                return global::Resources.Content.ResourceManager.GetString("ConverttoShared", resourceCulture);
            }
        }
        
        public static string COOP {
            get {
                return global::Resources.Content.ResourceManager.GetString("COOP", resourceCulture);
            }
        }
        
        public static string Copied {
            get {
                return global::Resources.Content.ResourceManager.GetString("Copied", resourceCulture);
            }
        }
        
        public static string CopyOwnerToMember {
            get {
                return global::Resources.Content.ResourceManager.GetString("CopyOwnerToMember", resourceCulture);
            }
        }
        
        public static string CopyQueueLength {
            get {
                return global::Resources.Content.ResourceManager.GetString("CopyQueueLength", resourceCulture);
            }
        }
        
        public static string CopyToClipboard {
            get {
                return global::Resources.Content.ResourceManager.GetString("CopyToClipboard", resourceCulture);
            }
        }
        
        public static string CorrespondToChamberOfCommerce {
            get {
                return global::Resources.Content.ResourceManager.GetString("CorrespondToChamberOfCommerce", resourceCulture);
            }
        }
        
        public static string CostPrice {
            get {
                return global::Resources.Content.ResourceManager.GetString("CostPrice", resourceCulture);
            }
        }
        
        public static string CostPricePerUnit {
            get {
                return global::Resources.Content.ResourceManager.GetString("CostPricePerUnit", resourceCulture);
            }
        }
        
        public static string CountriesList {
            get {
                return global::Resources.Content.ResourceManager.GetString("CountriesList", resourceCulture);
            }
        }
        
        public static string Country {
            get {
                return global::Resources.Content.ResourceManager.GetString("Country", resourceCulture);
            }
        }
        
        public static string CountryCode {
            get {
                return global::Resources.Content.ResourceManager.GetString("CountryCode", resourceCulture);
            }
        }
        
        public static string CountryPhoneCode {
            get {
                return global::Resources.Content.ResourceManager.GetString("CountryPhoneCode", resourceCulture);
            }
        }
        
        public static string CouponAmount {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponAmount", resourceCulture);
            }
        }
        
        public static string CouponCode {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponCode", resourceCulture);
            }
        }
        
        public static string CouponCodeExists {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponCodeExists", resourceCulture);
            }
        }
        
        public static string CouponDetails {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponDetails", resourceCulture);
            }
        }
        
        public static string CouponDiscount {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponDiscount", resourceCulture);
            }
        }
        
        public static string CouponNotApplicable {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponNotApplicable", resourceCulture);
            }
        }
        
        public static string CouponNotFoundInSeller {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponNotFoundInSeller", resourceCulture);
            }
        }
        
        public static string Coupons {
            get {
                return global::Resources.Content.ResourceManager.GetString("Coupons", resourceCulture);
            }
        }
        
        public static string CouponsManagementAllowed {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponsManagementAllowed", resourceCulture);
            }
        }
        
        public static string CouponUseDetails {
            get {
                return global::Resources.Content.ResourceManager.GetString("CouponUseDetails", resourceCulture);
            }
        }
        
        public static string CPDBConnection {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPDBConnection", resourceCulture);
            }
        }
        
        public static string CPUAndMemory {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUAndMemory", resourceCulture);
            }
        }
        
        public static string CPUCores {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUCores", resourceCulture);
            }
        }
        
        public static string CPUDescription {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUDescription", resourceCulture);
            }
        }
        
        public static string CPUL2CacheSize {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUL2CacheSize", resourceCulture);
            }
        }
        
        public static string CPUL3CacheSize {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUL3CacheSize", resourceCulture);
            }
        }
        
        public static string CPUManufacturer {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUManufacturer", resourceCulture);
            }
        }
        
        public static string CPUMaxClockSpeed {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUMaxClockSpeed", resourceCulture);
            }
        }
        
        public static string CPUModel {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUModel", resourceCulture);
            }
        }
        
        public static string CPUName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUName", resourceCulture);
            }
        }
        
        public static string CPUPercentage {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUPercentage", resourceCulture);
            }
        }
        
        public static string CPUUsage {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUUsage", resourceCulture);
            }
        }
        
        public static string CPUUsageInPercentage {
            get {
                return global::Resources.Content.ResourceManager.GetString("CPUUsageInPercentage", resourceCulture);
            }
        }
        
        public static string CR001 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR001", resourceCulture);
            }
        }

        public static string CR002 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR002", resourceCulture);
            }
        }
        
        public static string CR003 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR003", resourceCulture);
            }
        }
        
        public static string CR004 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR004", resourceCulture);
            }
        }
        
        public static string CR005 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR005", resourceCulture);
            }
        }
        
        public static string CR006 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR006", resourceCulture);
            }
        }
        
        public static string CR007 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR007", resourceCulture);
            }
        }
        
        public static string CR008 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR008", resourceCulture);
            }
        }
        
        public static string CR009 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR009", resourceCulture);
            }
        }
        
        public static string CR010 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR010", resourceCulture);
            }
        }
        
        public static string CR011 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR011", resourceCulture);
            }
        }
        
        public static string CR012 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR012", resourceCulture);
            }
        }
        
        public static string CR013 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR013", resourceCulture);
            }
        }
        
        public static string CR014 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR014", resourceCulture);
            }
        }
        
        public static string CR015 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR015", resourceCulture);
            }
        }
        
        public static string CR016 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CR016", resourceCulture);
            }
        }
        
        public static string CreateandSubscribeLyncPlans {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateandSubscribeLyncPlans", resourceCulture);
            }
        }
        
        public static string CreateandSubscribeSharePointPlans {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateandSubscribeSharePointPlans", resourceCulture);
            }
        }
        
        public static string CreateBulkSubscriptions {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateBulkSubscriptions", resourceCulture);
            }
        }
        
        public static string CreateCustomerAgain {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateCustomerAgain", resourceCulture);
            }
        }
        
        public static string Created {
            get {
                return global::Resources.Content.ResourceManager.GetString("Created", resourceCulture);
            }
        }
        
        public static string CreatedDate {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreatedDate", resourceCulture);
            }
        }
        
        public static string CreateFile {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateFile", resourceCulture);
            }
        }
        
        public static string CreateLinkDBWithOrg {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateLinkDBWithOrg", resourceCulture);
            }
        }
        
        public static string CreateNew {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateNew", resourceCulture);
            }
        }
        
        public static string createOSG {
            get {
                return global::Resources.Content.ResourceManager.GetString("createOSG", resourceCulture);
            }
        }
        
        public static string createOSGError {
            get {
                return global::Resources.Content.ResourceManager.GetString("createOSGError", resourceCulture);
            }
        }
        
        public static string CreateSEPAMandateFirst {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateSEPAMandateFirst", resourceCulture);
            }
        }
        
        public static string CreateSubscriptionForEachVM {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateSubscriptionForEachVM", resourceCulture);
            }
        }
        
        public static string CreateUserUnderLDAP {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateUserUnderLDAP", resourceCulture);
            }
        }
        
        public static string CreateYourLogin {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreateYourLogin", resourceCulture);
            }
        }
        
        public static string CreditCardExpression {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditCardExpression", resourceCulture);
            }
        }
        
        public static string CreditLimits {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditLimits", resourceCulture);
            }
        }
        
        public static string CreditorCountry {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditorCountry", resourceCulture);
            }
        }
        
        public static string CreditorId {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditorId", resourceCulture);
            }
        }
        
        public static string CreditorName {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditorName", resourceCulture);
            }
        }
        
        public static string CreditProfileImage {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditProfileImage", resourceCulture);
            }
        }
        
        public static string CreditProfileValidation {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditProfileValidation", resourceCulture);
            }
        }
        
        public static string CreditProfileValidationNote {
            get {
                return global::Resources.Content.ResourceManager.GetString("CreditProfileValidationNote", resourceCulture);
            }
        }
        
        public static string Critical {
            get {
                return global::Resources.Content.ResourceManager.GetString("Critical", resourceCulture);
            }
        }
        
        public static string CRM2016 {
            get {
                return global::Resources.Content.ResourceManager.GetString("CRM2016", resourceCulture);
            }
        }
        
        public static string CRMImportWizard {
            get {
                return global::Resources.Content.ResourceManager.GetString("CRMImportWizard", resourceCulture);
            }
        }
        
        public static string CRMOrgSetupQueued {
            get {
                return global::Resources.Content.ResourceManager.GetString("CRMOrgSetupQueued", resourceCulture);
            }
        }
        
        public static string CRMSubscribed {
            get {
                return global::Resources.Content.ResourceManager.GetString("CRMSubscribed", resourceCulture);
            }
        }
        
        public static string CSPAzureAppConfigHelpLink {
            get {
                return global::Resources.Content.ResourceManager.GetString("CSPAzureAppConfigHelpLink", resourceCulture);
            }
        }
        
        public static string CSPDetailEditExistingTenant {
            get {
                return global::Resources.Content.ResourceManager.GetString("CSPDetailEditExistingTenant", resourceCulture);
            }
        }
        
        public static string CSPDetailEditNoProfile {
            get {
                return global::Resources.Content.ResourceManager.GetString("CSPDetailEditNoProfile", resourceCulture);
            }
        }
        
        public static string CSPDetailEditResellerSubscription {
            get {
                return global::Resources.Content.ResourceManager.GetString("CSPDetailEditResellerSubscription", resourceCulture);
            }
        }
    }
}
