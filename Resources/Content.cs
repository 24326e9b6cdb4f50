/*
 * Exposes localized text as static read-only properties, each of which fetches one entry by a
 * fixed key through the shared ResourceManager, passing resourceCulture with every call. Nothing
 * is cached in the properties, so each read performs a fresh lookup and reflects whatever culture
 * applies at that moment. When resourceCulture is null, GetString uses the current thread's UI
 * culture. A culture without the entry falls back through its parent cultures to the neutral
 * resources. A key found nowhere yields null rather than an exception, so callers should tolerate
 * a null string.
 */
namespace Resources {
    public partial class Content {
        
        /// <summary>
        /// Every getter passes a string literal that matches its own property name, and that
        /// literal, not the property name, is what GetString looks up. Renaming the property alone
        /// keeps lookups working. Editing only the literal makes the getter return null unless a
        /// resource entry with the new name exists.
        /// </summary>
        public static string HyperV11 {
            get {
                // The culture is supplied on every call instead of once, so a change to
                // resourceCulture between two reads makes the second read return the other
                // culture's text. GetString throws MissingManifestResourceException only when no
                // usable resource set exists at all, including the neutral one.
                return ResourceManager.GetString("HyperV11", resourceCulture);
            }
        }
        
        public static string Hypervisor {
            get {
                return ResourceManager.GetString("Hypervisor", resourceCulture);
            }
        }
        
        public static string HypervisorInventory {
            get {
                return ResourceManager.GetString("HypervisorInventory", resourceCulture);
            }
        }
        
        public static string IAccept {
            get {
                return ResourceManager.GetString("IAccept", resourceCulture);
            }
        }
        
        public static string iDeal {
            get {
                return ResourceManager.GetString("iDeal", resourceCulture);
            }
        }
        
        /// <summary>
        /// This returns text, not a number. Any caller that wants minutes from it must parse the
        /// string itself, and such parsing fails on null if the entry is absent.
        /// </summary>
        public static string IdleTimeoutInMinutes {
            get {
                return ResourceManager.GetString("IdleTimeoutInMinutes", resourceCulture);
            }
        }
        
        public static string IfHandleDNSEnabled {
            get {
                return ResourceManager.GetString("IfHandleDNSEnabled", resourceCulture);
            }
        }
        
        public static string IfNeeded {
            get {
                return ResourceManager.GetString("IfNeeded", resourceCulture);
            }
        }
        
        /// <summary>
        /// Although the name reads like a switch, the getter only returns a string from the
        /// resource table and changes no behavior by being read.
        /// </summary>
        public static string IgnorePasswordExpiry {
            get {
                return ResourceManager.GetString("IgnorePasswordExpiry", resourceCulture);
            }
        }
        
        public static string ImageUrl {
            get {
                return ResourceManager.GetString("ImageUrl", resourceCulture);
            }
        }
        
        public static string IMAPAccounts {
            get {
                return ResourceManager.GetString("IMAPAccounts", resourceCulture);
            }
        }
        
        public static string IMAPRules {
            get {
                return ResourceManager.GetString("IMAPRules", resourceCulture);
            }
        }
        
        public static string IMAPServer {
            get {
                return ResourceManager.GetString("IMAPServer", resourceCulture);
            }
        }
        
        public static string Immediate {
            get {
                return ResourceManager.GetString("Immediate", resourceCulture);
            }
        }
        
        public static string ImportAllSubscriptions {
            get {
                return ResourceManager.GetString("ImportAllSubscriptions", resourceCulture);
            }
        }
        
        public static string ImportantNote {
            get {
                return ResourceManager.GetString("ImportantNote", resourceCulture);
            }
        }
        
        public static string ImportAs {
            get {
                return ResourceManager.GetString("ImportAs", resourceCulture);
            }
        }
        
        /// <summary>
        /// Like every getter here, this yields a string and no numeric limit. Any value a caller
        /// derives from it comes from the caller's own parsing.
        /// </summary>
        public static string ImportBatchLimit {
            get {
                return ResourceManager.GetString("ImportBatchLimit", resourceCulture);
            }
        }
        
        public static string ImportCustomersNSubscriptions {
            get {
                return ResourceManager.GetString("ImportCustomersNSubscriptions", resourceCulture);
            }
        }
        
        public static string ImportDBText {
            get {
                return ResourceManager.GetString("ImportDBText", resourceCulture);
            }
        }
        
        public static string ImportDNSText {
            get {
                return ResourceManager.GetString("ImportDNSText", resourceCulture);
            }
        }
        
        public static string ImportExistingCompany {
            get {
                return ResourceManager.GetString("ImportExistingCompany", resourceCulture);
            }
        }
        
        public static string ImportExportedFileJournaling {
            get {
                return ResourceManager.GetString("ImportExportedFileJournaling", resourceCulture);
            }
        }
        
        public static string ImportFromBackend {
            get {
                return ResourceManager.GetString("ImportFromBackend", resourceCulture);
            }
        }
        
        public static string ImportJournaling {
            get {
                return ResourceManager.GetString("ImportJournaling", resourceCulture);
            }
        }
        
        public static string ImportMailboxesFromBackend {
            get {
                return ResourceManager.GetString("ImportMailboxesFromBackend", resourceCulture);
            }
        }
        
        public static string ImportMBPST {
            get {
                return ResourceManager.GetString("ImportMBPST", resourceCulture);
            }
        }
        
        public static string ImportPST {
            get {
                return ResourceManager.GetString("ImportPST", resourceCulture);
            }
        }
        
        public static string ImportPSTNote3 {
            get {
                return ResourceManager.GetString("ImportPSTNote3", resourceCulture);
            }
        }
        
        public static string ImportResellersNSubscriptions {
            get {
                return ResourceManager.GetString("ImportResellersNSubscriptions", resourceCulture);
            }
        }
        
        public static string ImportSEPAPayments {
            get {
                return ResourceManager.GetString("ImportSEPAPayments", resourceCulture);
            }
        }
        
        public static string ImportSubscriptions {
            get {
                return ResourceManager.GetString("ImportSubscriptions", resourceCulture);
            }
        }
        
        public static string ImportType {
            get {
                return ResourceManager.GetString("ImportType", resourceCulture);
            }
        }
        
        public static string ImportWebPreReq1 {
            get {
                return ResourceManager.GetString("ImportWebPreReq1", resourceCulture);
            }
        }
        
        public static string ImportWizardMakesEasy {
            get {
                return ResourceManager.GetString("ImportWizardMakesEasy", resourceCulture);
            }
        }
        
        public static string InactiveUsers {
            get {
                return ResourceManager.GetString("InactiveUsers", resourceCulture);
            }
        }
        
        public static string InboxCount {
            get {
                return ResourceManager.GetString("InboxCount", resourceCulture);
            }
        }
        
        public static string InboxRules {
            get {
                return ResourceManager.GetString("InboxRules", resourceCulture);
            }
        }
        
        public static string IncludedSANQuantity {
            get {
                return ResourceManager.GetString("IncludedSANQuantity", resourceCulture);
            }
        }
        
        public static string IncludeSetup {
            get {
                return ResourceManager.GetString("IncludeSetup", resourceCulture);
            }
        }
        
        public static string IncludingAllSubNames {
            get {
                return ResourceManager.GetString("IncludingAllSubNames", resourceCulture);
            }
        }
        
        public static string IncomingMessage {
            get {
                return ResourceManager.GetString("IncomingMessage", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key and the one below differ in letter case ("Incoming" against "InComing"). Under
        /// the default case-sensitive lookup they are separate entries, so text edited under one
        /// name is not seen through the other.
        /// </summary>
        public static string IncomingToNumber {
            get {
                return ResourceManager.GetString("IncomingToNumber", resourceCulture);
            }
        }
        
        /// <summary>
        /// The capital C is part of the key. If the resource entry were stored as
        /// "IncomingToNumberRequired", this getter would return null unless IgnoreCase were enabled
        /// on the ResourceManager.
        /// </summary>
        public static string InComingToNumberRequired {
            get {
                return ResourceManager.GetString("InComingToNumberRequired", resourceCulture);
            }
        }
        
        public static string IncorrectConnectingString {
            get {
                return ResourceManager.GetString("IncorrectConnectingString", resourceCulture);
            }
        }
        
        public static string IndirectPartner {
            get {
                return ResourceManager.GetString("IndirectPartner", resourceCulture);
            }
        }
        
        public static string Industry {
            get {
                return ResourceManager.GetString("Industry", resourceCulture);
            }
        }
        
        public static string InformationManagement {
            get {
                return ResourceManager.GetString("InformationManagement", resourceCulture);
            }
        }
        
        public static string Inherited {
            get {
                return ResourceManager.GetString("Inherited", resourceCulture);
            }
        }
        
        public static string InheritedOWAPolicyNotice {
            get {
                return ResourceManager.GetString("InheritedOWAPolicyNotice", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key literal is used exactly as spelled here. Any change to its spelling has to be
        /// matched in the resource entry name, or the lookup finds nothing.
        /// </summary>
        public static string InPlaceeDiscoveryHold {
            get {
                return ResourceManager.GetString("InPlaceeDiscoveryHold", resourceCulture);
            }
        }
        
        /// <summary>
        /// This entry and the longer "InPlaceHold..." keys around it are independent. Sharing a
        /// prefix gives no inheritance or fallback between them, since lookup matches whole names
        /// only.
        /// </summary>
        public static string InPlaceHold {
            get {
                return ResourceManager.GetString("InPlaceHold", resourceCulture);
            }
        }
        
        public static string InPlaceHoldAllowed {
            get {
                return ResourceManager.GetString("InPlaceHoldAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        /// All letters after the leading "In" are lower case here. This key therefore cannot stand
        /// in for one written "InPlaceHoldEnabled" under case-sensitive lookup.
        /// </summary>
        public static string Inplaceholdenabled {
            get {
                return ResourceManager.GetString("Inplaceholdenabled", resourceCulture);
            }
        }
        
        public static string InPlaceHoldManagementAllowed {
            get {
                return ResourceManager.GetString("InPlaceHoldManagementAllowed", resourceCulture);
            }
        }
        
        public static string InProcess {
            get {
                return ResourceManager.GetString("InProcess", resourceCulture);
            }
        }
        
        public static string InProgress {
            get {
                return ResourceManager.GetString("InProgress", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key is matched character for character, so its spelling must stay identical in code
        /// and in the resource file for the text to load.
        /// </summary>
        public static string InputExtenssionsComaList {
            get {
                return ResourceManager.GetString("InputExtenssionsComaList", resourceCulture);
            }
        }
        
        public static string InputUMExtenssionPIN {
            get {
                return ResourceManager.GetString("InputUMExtenssionPIN", resourceCulture);
            }
        }
        
        public static string InputValidationCodeNotice {
            get {
                return ResourceManager.GetString("InputValidationCodeNotice", resourceCulture);
            }
        }
        
        /// <summary>
        /// Keys starting with a lower-case letter, such as this one, are matched only by that exact
        /// casing, the same as the capitalized keys.
        /// </summary>
        public static string inputViewNameLink {
            get {
                return ResourceManager.GetString("inputViewNameLink", resourceCulture);
            }
        }
        
        public static string InsertPageBreak {
            get {
                return ResourceManager.GetString("InsertPageBreak", resourceCulture);
            }
        }
        
        public static string InsertVariable {
            get {
                return ResourceManager.GetString("InsertVariable", resourceCulture);
            }
        }
        
        public static string InstallationID {
            get {
                return ResourceManager.GetString("InstallationID", resourceCulture);
            }
        }
        
        public static string InstalledProduct {
            get {
                return ResourceManager.GetString("InstalledProduct", resourceCulture);
            }
        }
        
        public static string InstallPath {
            get {
                return ResourceManager.GetString("InstallPath", resourceCulture);
            }
        }
        
        public static string InstallUrl {
            get {
                return ResourceManager.GetString("InstallUrl", resourceCulture);
            }
        }
        
        public static string InstanceDisplayName {
            get {
                return ResourceManager.GetString("InstanceDisplayName", resourceCulture);
            }
        }
        
        public static string InstanceName {
            get {
                return ResourceManager.GetString("InstanceName", resourceCulture);
            }
        }
        
        public static string InstantMessaging {
            get {
                return ResourceManager.GetString("InstantMessaging", resourceCulture);
            }
        }
        
        public static string InstantMessagingType {
            get {
                return ResourceManager.GetString("InstantMessagingType", resourceCulture);
            }
        }
        
        public static string InstructionsNPreRequisites {
            get {
                return ResourceManager.GetString("InstructionsNPreRequisites", resourceCulture);
            }
        }
        
        public static string Instrumentation {
            get {
                return ResourceManager.GetString("Instrumentation", resourceCulture);
            }
        }
        
        public static string Int4CardDigits {
            get {
                return ResourceManager.GetString("Int4CardDigits", resourceCulture);
            }
        }
        
        public static string Int4WHMCSId {
            get {
                return ResourceManager.GetString("Int4WHMCSId", resourceCulture);
            }
        }
        
        public static string IntegrationKey {
            get {
                return ResourceManager.GetString("IntegrationKey", resourceCulture);
            }
        }
        
        public static string InterestingCalendars {
            get {
                return ResourceManager.GetString("InterestingCalendars", resourceCulture);
            }
        }
        
        public static string Interface {
            get {
                return ResourceManager.GetString("Interface", resourceCulture);
            }
        }
        
        public static string InterfaceName {
            get {
                return ResourceManager.GetString("InterfaceName", resourceCulture);
            }
        }
        
        public static string Interfaces {
            get {
                return ResourceManager.GetString("Interfaces", resourceCulture);
            }
        }
        
        public static string Internal {
            get {
                return ResourceManager.GetString("Internal", resourceCulture);
            }
        }
        
        public static string InternalMailEnabled {
            get {
                return ResourceManager.GetString("InternalMailEnabled", resourceCulture);
            }
        }
        
        public static string InternalNotes {
            get {
                return ResourceManager.GetString("InternalNotes", resourceCulture);
            }
        }
        
        public static string InternalUsers {
            get {
                return ResourceManager.GetString("InternalUsers", resourceCulture);
            }
        }
        
        /// <summary>
        /// The getter returns the stored text unchanged. If that text contains composite-format
        /// placeholders, they come back unfilled, and the caller must pass the result to
        /// string.Format with matching arguments.
        /// </summary>
        public static string intervalCantExceed {
            get {
                return ResourceManager.GetString("intervalCantExceed", resourceCulture);
            }
        }
        
        public static string InvalidBulkSubscribersCSV {
            get {
                return ResourceManager.GetString("InvalidBulkSubscribersCSV", resourceCulture);
            }
        }
        
        /// <summary>
        /// The capital V makes this key differ from the "Invalid..." keys that follow. Grouping or
        /// searching by a case-sensitive "Invalid" prefix will not find it.
        /// </summary>
        public static string InValidCode {
            get {
                return ResourceManager.GetString("InValidCode", resourceCulture);
            }
        }
        
        public static string InvalidCompanyName {
            get {
                return ResourceManager.GetString("InvalidCompanyName", resourceCulture);
            }
        }
        
        /// <summary>
        /// Each "Invalid..." getter is a separate lookup with no shared fallback. A missing entry
        /// for one returns null for that getter alone and does not affect the others.
        /// </summary>
        public static string InvalidData {
            get {
                return ResourceManager.GetString("InvalidData", resourceCulture);
            }
        }
        
        public static string InvalidDefaultDomain {
            get {
                return ResourceManager.GetString("InvalidDefaultDomain", resourceCulture);
            }
        }
        
        public static string InvalidDivisionParams {
            get {
                return ResourceManager.GetString("InvalidDivisionParams", resourceCulture);
            }
        }
        
        public static string InvalidDomainsAdded {
            get {
                return ResourceManager.GetString("InvalidDomainsAdded", resourceCulture);
            }
        }
        
        public static string InvalidEmailAddress {
            get {
                return ResourceManager.GetString("InvalidEmailAddress", resourceCulture);
            }
        }
        
        public static string InvalidExportPSTValue {
            get {
                return ResourceManager.GetString("InvalidExportPSTValue", resourceCulture);
            }
        }
        
        public static string InvalidFile {
            get {
                return ResourceManager.GetString("InvalidFile", resourceCulture);
            }
        }
        
        public static string InvalidFName {
            get {
                return ResourceManager.GetString("InvalidFName", resourceCulture);
            }
        }
        
        public static string InvalidFQDN {
            get {
                return ResourceManager.GetString("InvalidFQDN", resourceCulture);
            }
        }
        
        public static string InvalidImportPSTValue {
            get {
                return ResourceManager.GetString("InvalidImportPSTValue", resourceCulture);
            }
        }
        
        public static string InvalidInput {
            get {
                return ResourceManager.GetString("InvalidInput", resourceCulture);
            }
        }
        
        public static string InvalidLName {
            get {
                return ResourceManager.GetString("InvalidLName", resourceCulture);
            }
        }
        
        public static string InvalidLogonName {
            get {
                return ResourceManager.GetString("InvalidLogonName", resourceCulture);
            }
        }
        
        public static string InvalidMailbox {
            get {
                return ResourceManager.GetString("InvalidMailbox", resourceCulture);
            }
        }
        
        public static string InvalidName {
            get {
                return ResourceManager.GetString("InvalidName", resourceCulture);
            }
        }
        
        public static string InvalidNoOfDays {
            get {
                return ResourceManager.GetString("InvalidNoOfDays", resourceCulture);
            }
        }
        
        public static string InvalidOrgOrDivisionId {
            get {
                return ResourceManager.GetString("InvalidOrgOrDivisionId", resourceCulture);
            }
        }
        
        public static string InvalidOrgParams {
            get {
                return ResourceManager.GetString("InvalidOrgParams", resourceCulture);
            }
        }
        
        public static string InvalidParentDivId {
            get {
                return ResourceManager.GetString("InvalidParentDivId", resourceCulture);
            }
        }
        
        public static string InvalidPIN {
            get {
                return ResourceManager.GetString("InvalidPIN", resourceCulture);
            }
        }
        
        public static string invalidPleskURL {
            get {
                return ResourceManager.GetString("invalidPleskURL", resourceCulture);
            }
        }
        
        public static string InvalidPLName {
            get {
                return ResourceManager.GetString("InvalidPLName", resourceCulture);
            }
        }
        
        public static string InvalidProduct {
            get {
                return ResourceManager.GetString("InvalidProduct", resourceCulture);
            }
        }
        
        public static string InvalidQuantity {
            get {
                return ResourceManager.GetString("InvalidQuantity", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key begins in lower case while its neighbours begin with "Invalid". Only the exact
        /// literal here retrieves the entry.
        /// </summary>
        public static string invalidQuotaInPlan {
            get {
                return ResourceManager.GetString("invalidQuotaInPlan", resourceCulture);
            }
        }
        
        public static string InvalidRequest {
            get {
                return ResourceManager.GetString("InvalidRequest", resourceCulture);
            }
        }
        
        public static string InvalidSIPAddress {
            get {
                return ResourceManager.GetString("InvalidSIPAddress", resourceCulture);
            }
        }
        
        public static string InvalidSLD {
            get {
                return ResourceManager.GetString("InvalidSLD", resourceCulture);
            }
        }
        
        public static string InvalidSMTPServerPort {
            get {
                return ResourceManager.GetString("InvalidSMTPServerPort", resourceCulture);
            }
        }
        
        public static string InvalidSubnet0To32 {
            get {
                return ResourceManager.GetString("InvalidSubnet0To32", resourceCulture);
            }
        }
        
        public static string InvalidSubnetPoolType {
            get {
                return ResourceManager.GetString("InvalidSubnetPoolType", resourceCulture);
            }
        }
        
        public static string InvalidTimePeriod {
            get {
                return ResourceManager.GetString("InvalidTimePeriod", resourceCulture);
            }
        }
        
        public static string InvalidUPN {
            get {
                return ResourceManager.GetString("InvalidUPN", resourceCulture);
            }
        }
        
        public static string InvalidURL {
            get {
                return ResourceManager.GetString("InvalidURL", resourceCulture);
            }
        }
        
        public static string InvalidUserParams {
            get {
                return ResourceManager.GetString("InvalidUserParams", resourceCulture);
            }
        }
        
        public static string InvalidVATAddress {
            get {
                return ResourceManager.GetString("InvalidVATAddress", resourceCulture);
            }
        }
        
        public static string InvalidVATCompanyName {
            get {
                return ResourceManager.GetString("InvalidVATCompanyName", resourceCulture);
            }
        }
        
        public static string InvalidVATNumber {
            get {
                return ResourceManager.GetString("InvalidVATNumber", resourceCulture);
            }
        }
        
        public static string Inventory {
            get {
                return ResourceManager.GetString("Inventory", resourceCulture);
            }
        }
        
        public static string Invoice {
            get {
                return ResourceManager.GetString("Invoice", resourceCulture);
            }
        }
        
        public static string InvoiceCancelWarning {
            get {
                return ResourceManager.GetString("InvoiceCancelWarning", resourceCulture);
            }
        }
        
        public static string InvoiceData {
            get {
                return ResourceManager.GetString("InvoiceData", resourceCulture);
            }
        }
        
        public static string InvoiceDisplayName {
            get {
                return ResourceManager.GetString("InvoiceDisplayName", resourceCulture);
            }
        }
        
        public static string InvoiceFromDate {
            get {
                return ResourceManager.GetString("InvoiceFromDate", resourceCulture);
            }
        }
        
        public static string InvoiceReminderTemplate {
            get {
                return ResourceManager.GetString("InvoiceReminderTemplate", resourceCulture);
            }
        }
        
        public static string InvoiceReminderTemplateEmail {
            get {
                return ResourceManager.GetString("InvoiceReminderTemplateEmail", resourceCulture);
            }
        }
        
        public static string IP {
            get {
                return ResourceManager.GetString("IP", resourceCulture);
            }
        }
        
        public static string IPAddresses {
            get {
                return ResourceManager.GetString("IPAddresses", resourceCulture);
            }
        }
        
        public static string IPAllowRuleApplied {
            get {
                return ResourceManager.GetString("IPAllowRuleApplied", resourceCulture);
            }
        }
        
        public static string IPAllowRuleCount {
            get {
                return ResourceManager.GetString("IPAllowRuleCount", resourceCulture);
            }
        }
        
        public static string IPBlockRuleApplied {
            get {
                return ResourceManager.GetString("IPBlockRuleApplied", resourceCulture);
            }
        }
        
        public static string IPBlockRuleCount {
            get {
                return ResourceManager.GetString("IPBlockRuleCount", resourceCulture);
            }
        }
        
        public static string IPConfigLinkForAdminCompliance {
            get {
                return ResourceManager.GetString("IPConfigLinkForAdminCompliance", resourceCulture);
            }
        }
        
        /// <summary>
        /// Six keys numbered IPLD001 to IPLD006 follow in sequence. The three zero-padded digits
        /// are part of each name, so a lookup for "IPLD1" would not match this entry.
        /// </summary>
        public static string IPLD001 {
            get {
                return ResourceManager.GetString("IPLD001", resourceCulture);
            }
        }
        
        public static string IPLD002 {
            get {
                return ResourceManager.GetString("IPLD002", resourceCulture);
            }
        }
        
        public static string IPLD003 {
            get {
                return ResourceManager.GetString("IPLD003", resourceCulture);
            }
        }
        
        public static string IPLD004 {
            get {
                return ResourceManager.GetString("IPLD004", resourceCulture);
            }
        }
        
        public static string IPLD005 {
            get {
                return ResourceManager.GetString("IPLD005", resourceCulture);
            }
        }
        
        public static string IPLD006 {
            get {
                return ResourceManager.GetString("IPLD006", resourceCulture);
            }
        }
        
        /// <summary>
        /// This is a distinct key from the numbered IPLD entries above, and reading it does not
        /// combine or refer to their text.
        /// </summary>
        public static string IPLDForEmployees {
            get {
                return ResourceManager.GetString("IPLDForEmployees", resourceCulture);
            }
        }
        
        public static string IPOrFQDN {
            get {
                return ResourceManager.GetString("IPOrFQDN", resourceCulture);
            }
        }
        
        /// <summary>
        /// This yields text rather than a numeric limit. Any arithmetic on it depends on parsing
        /// done by the caller.
        /// </summary>
        public static string IPPoolUsageLimit {
            get {
                return ResourceManager.GetString("IPPoolUsageLimit", resourceCulture);
            }
        }
        
        public static string IPRemoveToolTip {
            get {
                return ResourceManager.GetString("IPRemoveToolTip", resourceCulture);
            }
        }
        
        public static string IPRestrictions {
            get {
                return ResourceManager.GetString("IPRestrictions", resourceCulture);
            }
        }
        
        public static string IPRules {
            get {
                return ResourceManager.GetString("IPRules", resourceCulture);
            }
        }
        
        public static string IPsCommaListNotice {
            get {
                return ResourceManager.GetString("IPsCommaListNotice", resourceCulture);
            }
        }
        
        public static string IsAddedManually {
            get {
                return ResourceManager.GetString("IsAddedManually", resourceCulture);
            }
        }
        
        /// <summary>
        /// Although the name reads like a flag, the getter returns a string. Callers must not treat
        /// it as a bool, and it is null when the entry is absent.
        /// </summary>
        public static string IsAdmin {
            get {
                return ResourceManager.GetString("IsAdmin", resourceCulture);
            }
        }
        
        public static string IsAllowed {
            get {
                return ResourceManager.GetString("IsAllowed", resourceCulture);
            }
        }
        
        public static string IsDefault {
            get {
                return ResourceManager.GetString("IsDefault", resourceCulture);
            }
        }
        
        public static string IsEnabled {
            get {
                return ResourceManager.GetString("IsEnabled", resourceCulture);
            }
        }
        
        public static string IsExchangeTrialEdition {
            get {
                return ResourceManager.GetString("IsExchangeTrialEdition", resourceCulture);
            }
        }
        
        public static string IsNotValidEmail {
            get {
                return ResourceManager.GetString("IsNotValidEmail", resourceCulture);
            }
        }
        
        public static string IsNotValidFor {
            get {
                return ResourceManager.GetString("IsNotValidFor", resourceCulture);
            }
        }
        
        public static string ISODetails {
            get {
                return ResourceManager.GetString("ISODetails", resourceCulture);
            }
        }
        
        public static string ISOPath {
            get {
                return ResourceManager.GetString("ISOPath", resourceCulture);
            }
        }
        
        public static string ISOs {
            get {
                return ResourceManager.GetString("ISOs", resourceCulture);
            }
        }
        
        public static string IsRedirected {
            get {
                return ResourceManager.GetString("IsRedirected", resourceCulture);
            }
        }
        
        public static string IsRemoteWipeSupported {
            get {
                return ResourceManager.GetString("IsRemoteWipeSupported", resourceCulture);
            }
        }
        
        public static string IsReplyToAddress {
            get {
                return ResourceManager.GetString("IsReplyToAddress", resourceCulture);
            }
        }
        
        public static string IssuerEndPoint {
            get {
                return ResourceManager.GetString("IssuerEndPoint", resourceCulture);
            }
        }
        
        public static string ItemsPriceProrated {
            get {
                return ResourceManager.GetString("ItemsPriceProrated", resourceCulture);
            }
        }
        
        public static string Job4MboxMovedToRecycleBin {
            get {
                return ResourceManager.GetString("Job4MboxMovedToRecycleBin", resourceCulture);
            }
        }
        
        /// <summary>
        /// This key and the one below are separate entries even though one name contains the other,
        /// because lookup is by whole name.
        /// </summary>
        public static string JobAdded {
            get {
                return ResourceManager.GetString("JobAdded", resourceCulture);
            }
        }
        
        public static string JobAddedMessage {
            get {
                return ResourceManager.GetString("JobAddedMessage", resourceCulture);
            }
        }
        
        public static string JobCancelled {
            get {
                return ResourceManager.GetString("JobCancelled", resourceCulture);
            }
        }
        
        public static string JobDetails {
            get {
                return ResourceManager.GetString("JobDetails", resourceCulture);
            }
        }
        
        public static string JobExecuted {
            get {
                return ResourceManager.GetString("JobExecuted", resourceCulture);
            }
        }
        
        public static string JobPosition {
            get {
                return ResourceManager.GetString("JobPosition", resourceCulture);
            }
        }
        
        public static string JobToAddGroup {
            get {
                return ResourceManager.GetString("JobToAddGroup", resourceCulture);
            }
        }
        
        public static string JobToAddPermissionLevel {
            get {
                return ResourceManager.GetString("JobToAddPermissionLevel", resourceCulture);
            }
        }
        
        public static string JobToAddUser {
            get {
                return ResourceManager.GetString("JobToAddUser", resourceCulture);
            }
        }
        
        public static string JobToRemoveExternalUsersForSite {
            get {
                return ResourceManager.GetString("JobToRemoveExternalUsersForSite", resourceCulture);
            }
        }
        
        public static string JobToRemoveGroupsForSite {
            get {
                return ResourceManager.GetString("JobToRemoveGroupsForSite", resourceCulture);
            }
        }
        
        public static string JobToRemoveInternalUsersForSite {
            get {
                return ResourceManager.GetString("JobToRemoveInternalUsersForSite", resourceCulture);
            }
        }
        
        public static string JobToRemoveSite {
            get {
                return ResourceManager.GetString("JobToRemoveSite", resourceCulture);
            }
        }
        
        public static string JobToUpdateExternalUsersForSite {
            get {
                return ResourceManager.GetString("JobToUpdateExternalUsersForSite", resourceCulture);
            }
        }
        
        public static string JobToUpdateGroup {
            get {
                return ResourceManager.GetString("JobToUpdateGroup", resourceCulture);
            }
        }
        
        public static string JobToUpdateGroupsForSite {
            get {
                return ResourceManager.GetString("JobToUpdateGroupsForSite", resourceCulture);
            }
        }
        
        public static string JobToUpdateInternalUsersForSite {
            get {
                return ResourceManager.GetString("JobToUpdateInternalUsersForSite", resourceCulture);
            }
        }
        
        public static string JobToUpdateSite {
            get {
                return ResourceManager.GetString("JobToUpdateSite", resourceCulture);
            }
        }
        
        public static string JobToUpdateUser {
            get {
                return ResourceManager.GetString("JobToUpdateUser", resourceCulture);
            }
        }
        
        public static string JoinApprovalRequired {
            get {
                return ResourceManager.GetString("JoinApprovalRequired", resourceCulture);
            }
        }
        
        public static string JoinClosedRestriction {
            get {
                return ResourceManager.GetString("JoinClosedRestriction", resourceCulture);
            }
        }
        
        public static string JoinOpenRestriction {
            get {
                return ResourceManager.GetString("JoinOpenRestriction", resourceCulture);
            }
        }
        
        public static string JournalingEnabled {
            get {
                return ResourceManager.GetString("JournalingEnabled", resourceCulture);
            }
        }
        
        public static string JournalRules {
            get {
                return ResourceManager.GetString("JournalRules", resourceCulture);
            }
        }
        
        public static string JunkEmailFiltering {
            get {
                return ResourceManager.GetString("JunkEmailFiltering", resourceCulture);
            }
        }
        
        public static string JurisdictionCountry {
            get {
                return ResourceManager.GetString("JurisdictionCountry", resourceCulture);
            }
        }
        
        public static string JustMarkAsPrimary {
            get {
                return ResourceManager.GetString("JustMarkAsPrimary", resourceCulture);
            }
        }
        
        public static string KBSettings {
            get {
                return ResourceManager.GetString("KBSettings", resourceCulture);
            }
        }
        
        public static string KBSettingsNote {
            get {
                return ResourceManager.GetString("KBSettingsNote", resourceCulture);
            }
        }
        
        public static string KeepDNSZoneOnSameServer {
            get {
                return ResourceManager.GetString("KeepDNSZoneOnSameServer", resourceCulture);
            }
        }
        
        public static string KERK {
            get {
                return ResourceManager.GetString("KERK", resourceCulture);
            }
        }
        
        /// <summary>
        /// The lower-case first letter and the capital C are part of this key. It is a different
        /// entry from any key spelled with other casing.
        /// </summary>
        public static string keyCloak {
            get {
                return ResourceManager.GetString("keyCloak", resourceCulture);
            }
        }
        
        public static string KeycloakAuthentication {
            get {
                return ResourceManager.GetString("KeycloakAuthentication", resourceCulture);
            }
        }
        
        public static string KeyCompromised {
            get {
                return ResourceManager.GetString("KeyCompromised", resourceCulture);
            }
        }
        
        public static string KeyProtector {
            get {
                return ResourceManager.GetString("KeyProtector", resourceCulture);
            }
        }
        
        public static string KeyProtectorExists {
            get {
                return ResourceManager.GetString("KeyProtectorExists", resourceCulture);
            }
        }
        
        public static string Keywords {
            get {
                return ResourceManager.GetString("Keywords", resourceCulture);
            }
        }
        
        public static string KickStart {
            get {
                return ResourceManager.GetString("KickStart", resourceCulture);
            }
        }
        
        public static string KickStartFee {
            get {
                return ResourceManager.GetString("KickStartFee", resourceCulture);
            }
        }
        
        /// <summary>
        /// The L-series keys use two widths: L0001 to L0012 carry four digits after the letter, and
        /// L00100 onward carry five. For example, L0010 and L00100 are both present as distinct
        /// entries, so a key must be copied with its exact count of zeros.
        /// </summary>
        public static string L0001 {
            get {
                return ResourceManager.GetString("L0001", resourceCulture);
            }
        }
        
        public static string L0002 {
            get {
                return ResourceManager.GetString("L0002", resourceCulture);
            }
        }
        
        public static string L0003 {
            get {
                return ResourceManager.GetString("L0003", resourceCulture);
            }
        }
        
        public static string L0004 {
            get {
                return ResourceManager.GetString("L0004", resourceCulture);
            }
        }
        
        public static string L0005 {
            get {
                return ResourceManager.GetString("L0005", resourceCulture);
            }
        }
        
        public static string L0006 {
            get {
                return ResourceManager.GetString("L0006", resourceCulture);
            }
        }
        
        public static string L0008 {
            get {
                return ResourceManager.GetString("L0008", resourceCulture);
            }
        }
        
        /// <summary>
        /// This four-digit key is not related to L00100 below. Dropping or adding a zero when
        /// editing would silently point the getter at the other entry, or at none.
        /// </summary>
        public static string L0010 {
            get {
                return ResourceManager.GetString("L0010", resourceCulture);
            }
        }
        
        /// <summary>
        /// Ordering the keys as strings places L00100 through L00109 between L0010 and L0011,
        /// because comparison runs character by character and "0" sorts before "1". This ordering
        /// has no effect on lookup, which uses the name only.
        /// </summary>
        public static string L00100 {
            get {
                return ResourceManager.GetString("L00100", resourceCulture);
            }
        }
        
        public static string L00101 {
            get {
                return ResourceManager.GetString("L00101", resourceCulture);
            }
        }
        
        public static string L00102 {
            get {
                return ResourceManager.GetString("L00102", resourceCulture);
            }
        }
        
        public static string L00103 {
            get {
                return ResourceManager.GetString("L00103", resourceCulture);
            }
        }
        
        public static string L00104 {
            get {
                return ResourceManager.GetString("L00104", resourceCulture);
            }
        }
        
        public static string L00105 {
            get {
                return ResourceManager.GetString("L00105", resourceCulture);
            }
        }
        
        public static string L00106 {
            get {
                return ResourceManager.GetString("L00106", resourceCulture);
            }
        }
        
        public static string L00107 {
            get {
                return ResourceManager.GetString("L00107", resourceCulture);
            }
        }
        
        public static string L00108 {
            get {
                return ResourceManager.GetString("L00108", resourceCulture);
            }
        }
        
        public static string L00109 {
            get {
                return ResourceManager.GetString("L00109", resourceCulture);
            }
        }
        
        /// <summary>
        /// L0011 follows the L0010x run only because of string ordering. Its text has no relation
        /// to the entries around it.
        /// </summary>
        public static string L0011 {
            get {
                return ResourceManager.GetString("L0011", resourceCulture);
            }
        }
        
        public static string L00110 {
            get {
                return ResourceManager.GetString("L00110", resourceCulture);
            }
        }
        
        public static string L00111 {
            get {
                return ResourceManager.GetString("L00111", resourceCulture);
            }
        }
        
        public static string L00112 {
            get {
                return ResourceManager.GetString("L00112", resourceCulture);
            }
        }
        
        public static string L00113 {
            get {
                return ResourceManager.GetString("L00113", resourceCulture);
            }
        }
        
        public static string L00114 {
            get {
                return ResourceManager.GetString("L00114", resourceCulture);
            }
        }
        
        public static string L00115 {
            get {
                return ResourceManager.GetString("L00115", resourceCulture);
            }
        }
        
        public static string L00116 {
            get {
                return ResourceManager.GetString("L00116", resourceCulture);
            }
        }
        
        public static string L00117 {
            get {
                return ResourceManager.GetString("L00117", resourceCulture);
            }
        }
        
        public static string L00118 {
            get {
                return ResourceManager.GetString("L00118", resourceCulture);
            }
        }
        
        public static string L00119 {
            get {
                return ResourceManager.GetString("L00119", resourceCulture);
            }
        }
        
        /// <summary>
        /// L0012 likewise comes after L00119 under character-by-character ordering and is fetched
        /// independently of the five-digit keys around it.
        /// </summary>
        public static string L0012 {
            get {
                return ResourceManager.GetString("L0012", resourceCulture);
            }
        }
        
        public static string L00120 {
            get {
                return ResourceManager.GetString("L00120", resourceCulture);
            }
        }
        
        public static string L00122 {
            get {
                return ResourceManager.GetString("L00122", resourceCulture);
            }
        }
        
        public static string L00123 {
            get {
                return ResourceManager.GetString("L00123", resourceCulture);
            }
        }
        
        public static string L00124 {
            get {
                return ResourceManager.GetString("L00124", resourceCulture);
            }
        }
        
        public static string L00125 {
            get {
                return ResourceManager.GetString("L00125", resourceCulture);
            }
        }
        
        public static string L00126 {
            get {
                return ResourceManager.GetString("L00126", resourceCulture);
            }
        }
        
        /// <summary>
        /// As with every getter above, this returns null when the entry exists in no resource set
        /// reachable by fallback from the requested culture.
        /// </summary>
        public static string L00127 {
            get {
                return ResourceManager.GetString("L00127", resourceCulture);
            }
        }
    }
}
