namespace Resources {
    public partial class Content {
        
        /// <summary>
        ///   Looks up a localized string similar to Enter IP Address.
        /// </summary>
        public static string RuleIPAddressRequired {
            get {
                // The key passed to GetString must match the resource entry name exactly. Renaming
                // the property alone leaves the lookup intact, but changing this string breaks it.
                // ResourceManager.GetString returns null when no entry with this name exists in
                // the requested culture or any fallback culture.
                return ResourceManager.GetString("RuleIPAddressRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Ip Range Format is {0}.
        /// </summary>
        public static string RuleIPFormatNote {
            get {
                // The returned text holds a {0} placeholder, so callers have to pass it through
                // string.Format with one argument. Shown directly, the braces appear literally.
                // Format throws a FormatException if a translation adds an index higher than the
                // arguments supplied.
                return ResourceManager.GetString("RuleIPFormatNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Rule With this name already exists in your company.
        /// </summary>
        public static string RuleNameExistsInCompany {
            get {
                // Each access performs a fresh lookup through the resource manager. A change of
                // culture between requests is therefore reflected without any caching in this
                // property.
                return ResourceManager.GetString("RuleNameExistsInCompany", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Already Exists in your company.
        /// </summary>
        public static string RulePriorityAlreadyExists {
            get {
                // The text is a sentence fragment with no subject, so callers are expected to
                // prefix it with the item that already exists. A translation must keep it usable
                // as a suffix.
                return ResourceManager.GetString("RulePriorityAlreadyExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Are you sure you want to delete these Rules?.
        /// </summary>
        public static string RulesScheduledToDelete {
            get {
                // The message asks about several rules at once, so it suits multi-select delete
                // confirmations. Translators should keep the plural.
                return ResourceManager.GetString("RulesScheduledToDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to S4B SIP Trunk.
        /// </summary>
        public static string S4BSIPTrunk {
            get {
                // Every property in this class is static and read-only, and each one resolves
                // against resourceCulture. When that culture is null, ResourceManager falls back
                // to the current thread's CurrentUICulture.
                return ResourceManager.GetString("S4BSIPTrunk", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Use Safe Delete for Existing Files.
        /// </summary>
        public static string SafeDeleteExistingFiles {
            get {
                // Value lookups go through the satellite-assembly fallback chain, from specific
                // culture to neutral culture to invariant. A key missing from a localized file
                // therefore shows the default-language text rather than null.
                return ResourceManager.GetString("SafeDeleteExistingFiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Saferpay.
        /// </summary>
        public static string SaferPay {
            get {
                // This entry is a provider display name rather than a sentence. It is looked up
                // like the others so that a localized spelling can be supplied per culture.
                return ResourceManager.GetString("SaferPay", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Saferpay Customer Id.
        /// </summary>
        public static string SaferPayCustomerId {
            get {
                // Lookup is by key name only. Two properties with similar text, such as this one
                // and SaferPay, still read independent entries and can be translated differently.
                return ResourceManager.GetString("SaferPayCustomerId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sales Price.
        /// </summary>
        public static string SalePrice {
            get {
                // SalePrice and SalePricePerUnit are separate entries. Changing one does not
                // change the other.
                return ResourceManager.GetString("SalePrice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sale Price Per Unit.
        /// </summary>
        public static string SalePricePerUnit {
            get {
                // The lookup is case-sensitive by default, so this key must keep its exact casing
                // in every culture's resource file.
                return ResourceManager.GetString("SalePricePerUnit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sales Department.
        /// </summary>
        public static string SalesDepartment {
            get {
                return ResourceManager.GetString("SalesDepartment", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Sales U365.
        /// </summary>
        public static string SalesU365 {
            get {
                return ResourceManager.GetString("SalesU365", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Same as From Email.
        /// </summary>
        public static string SameAsFromEmail {
            get {
                // The string is returned as stored. Any trimming or HTML encoding is up to the
                // caller.
                return ResourceManager.GetString("SameAsFromEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to New and old numbers cannot be the same .
        /// </summary>
        public static string SameNumberNotAllowed {
            get {
                // The stored text ends with a space before the period, and GetString returns it
                // unchanged. Callers that concatenate or compare this text will see that space.
                return ResourceManager.GetString("SameNumberNotAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This Email Address Exists in this organization so deleting the mail user does not delete the exchange mailbox .
        /// </summary>
        public static string SameProxyAddressExists {
            get {
                // The stored text ends with a trailing space. It is returned as is.
                return ResourceManager.GetString("SameProxyAddressExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sample Excel File.
        /// </summary>
        public static string SampleExcelFile {
            get {
                return ResourceManager.GetString("SampleExcelFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SAN Bill.
        /// </summary>
        public static string SANBill {
            get {
                return ResourceManager.GetString("SANBill", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SAN Count.
        /// </summary>
        public static string SanCount {
            get {
                return ResourceManager.GetString("SanCount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SAN Email Address.
        /// </summary>
        public static string SANEmailAddress {
            get {
                return ResourceManager.GetString("SANEmailAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SAN Quantity.
        /// </summary>
        public static string SANQuantity {
            get {
                return ResourceManager.GetString("SANQuantity", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save.
        /// </summary>
        public static string Save {
            get {
                return ResourceManager.GetString("Save", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save and Overwrite.
        /// </summary>
        public static string SaveAndOverwrite {
            get {
                // Callers receive plain text here. If it is rendered into HTML, it is encoded or
                // not according to the control used, not by this property.
                return ResourceManager.GetString("SaveAndOverwrite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save Draft.
        /// </summary>
        public static string SaveDraft {
            get {
                return ResourceManager.GetString("SaveDraft", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save &amp; Import.
        /// </summary>
        public static string SaveImport {
            get {
                // The summary shows &amp; only because of XML doc escaping. The resource value
                // itself contains a single ampersand, which must be HTML-encoded when written to a
                // page as markup.
                return ResourceManager.GetString("SaveImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save Priority Order.
        /// </summary>
        public static string SavePriorityOrder {
            get {
                return ResourceManager.GetString("SavePriorityOrder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Scan this QRCode using MS Authenticator App or use the key below.
        /// </summary>
        public static string ScanQRCodeOrUseTheKey {
            get {
                // This key is independent of SecretKeySend and SecureKey. Pages that show a QR
                // code and a key together read each label separately.
                return ResourceManager.GetString("ScanQRCodeOrUseTheKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Schedule Date Must be greater than atleast&lt;br/&gt;20 minutes from now.
        /// </summary>
        public static string scheduleDateGreaterFromNow {
            get {
                // The stored value contains a literal <br/> tag (shown escaped in the summary). It
                // is meant for output as raw HTML. If it is HTML-encoded, the tag appears as
                // visible text. The twenty-minute figure lives in the text only and is not tied to
                // any check in this class.
                return ResourceManager.GetString("scheduleDateGreaterFromNow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Name.
        /// </summary>
        public static string ScheduleGroupName {
            get {
                // The key name uses a schedule-group prefix, but the value is the single word
                // "Name". Reusing it elsewhere would make a later rewording affect this screen
                // too.
                return ResourceManager.GetString("ScheduleGroupName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Message searches that you only have to run once. Search must first run before you can delete messages. You can delete messages from the search results. You can export the search results to a local computer..
        /// </summary>
        public static string ScheduleGroupNotice {
            get {
                // The long notice is returned as one string with no line breaks. Any wrapping is
                // left to the page layout.
                return ResourceManager.GetString("ScheduleGroupNotice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Schedule Group Settings.
        /// </summary>
        public static string ScheduleGroupSettings {
            get {
                return ResourceManager.GetString("ScheduleGroupSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Scheme Name.
        /// </summary>
        public static string SchemeName {
            get {
                return ResourceManager.GetString("SchemeName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Delete Enabled.
        /// </summary>
        public static string SCLDeleteEnabled {
            get {
                return ResourceManager.GetString("SCLDeleteEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Delete Threshold.
        /// </summary>
        public static string SCLDeleteThreshold {
            get {
                return ResourceManager.GetString("SCLDeleteThreshold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Quarantine Enabled.
        /// </summary>
        public static string SCLQuarantineEnabled {
            get {
                return ResourceManager.GetString("SCLQuarantineEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Quarantine Mailbox.
        /// </summary>
        public static string SCLQuarantineMailbox {
            get {
                return ResourceManager.GetString("SCLQuarantineMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Quarantine Threshold.
        /// </summary>
        public static string SCLQuarantineThreshold {
            get {
                return ResourceManager.GetString("SCLQuarantineThreshold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Reject Enabled.
        /// </summary>
        public static string SCLRejectEnabled {
            get {
                return ResourceManager.GetString("SCLRejectEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SCL Reject Threshold.
        /// </summary>
        public static string SCLRejectThreshold {
            get {
                return ResourceManager.GetString("SCLRejectThreshold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Scripting Management Allowed.
        /// </summary>
        public static string ScriptingManagementAllowed {
            get {
                return ResourceManager.GetString("ScriptingManagementAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The product you ordered is not yet available for invoicing. Please select a different product.
        /// </summary>
        public static string SD1001 {
            get {
                // The SD-prefixed keys read like codes for billing and invoice errors. Code that
                // maps an error code to its message depends on these key names staying exactly as
                // they are.
                return ResourceManager.GetString("SD1001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please ensure that you have entered the correct debt period. Your subscription cannot reach the specified sum of the unrecorded value. Please see our user manual for more information about how to use the billing platform.
        /// </summary>
        public static string SD1002 {
            get {
                // The text refers to a debt period. SD1003 has near-identical wording for a
                // conservation period, and the two are separate entries.
                return ResourceManager.GetString("SD1002", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please ensure that you have entered the correct conservation period. Your subscription cannot reach the specified sum of the unrecorded value. Please see our user manual for more information about how to use the billing platform.
        /// </summary>
        public static string SD1003 {
            get {
                return ResourceManager.GetString("SD1003", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Unregistered product. Product not found in available product list. Unable to generate a valid invoice for this subscription. Please contact your administrator.
        /// </summary>
        public static string SD1004 {
            get {
                return ResourceManager.GetString("SD1004", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error: Number payment collection is invalid.
        /// </summary>
        public static string SD1005 {
            get {
                return ResourceManager.GetString("SD1005", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error:  Number of payments collected can not exceed number of billing cycles.
        /// </summary>
        public static string SD1006 {
            get {
                return ResourceManager.GetString("SD1006", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error: Number of payments made is invalid.
        /// </summary>
        public static string SD1007 {
            get {
                return ResourceManager.GetString("SD1007", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error: Payments made exceeds payments expected.
        /// </summary>
        public static string SD1008 {
            get {
                return ResourceManager.GetString("SD1008", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error:  Total payments expected must be 1 or greater.
        /// </summary>
        public static string SD1009 {
            get {
                // The message states the rule that total payments expected must be 1 or greater.
                // The text only describes that rule and does not enforce it.
                return ResourceManager.GetString("SD1009", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error: Number of billing cycles is invalid.
        /// </summary>
        public static string SD1010 {
            get {
                return ResourceManager.GetString("SD1010", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error: Invalid subscription discount type.
        /// </summary>
        public static string SD1011 {
            get {
                return ResourceManager.GetString("SD1011", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cannot print sub-account statement.  Subscription is missing Customer ID page settings.
        /// </summary>
        public static string SD1012 {
            get {
                // The value contains two spaces after the first sentence, and GetString returns
                // them unchanged. HTML rendering collapses them.
                return ResourceManager.GetString("SD1012", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cannot print sub-account statement.  The subscriptions&apos; Customer ID address does not match the specified subscription address type.
        /// </summary>
        public static string SD1014 {
            get {
                // The summary shows &apos; because of XML escaping. The stored value holds a real
                // apostrophe, which needs escaping if it is placed inside a single-quoted
                // JavaScript or HTML attribute string.
                return ResourceManager.GetString("SD1014", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cannot print sub-account statement.  Customer ID address is not assigned to subscription.
        /// </summary>
        public static string SD1015 {
            get {
                return ResourceManager.GetString("SD1015", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoice Error :  Could not locate billing server property &apos;{0}&apos;
        /// </summary>
        public static string SD1016 {
            get {
                // The value has a {0} placeholder wrapped in apostrophes, so callers must format
                // it with the property name as the single argument. An unformatted result shows
                // the literal "{0}".
                return ResourceManager.GetString("SD1016", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Total Payments Made cannot exceed Total Payments Expected.
        /// </summary>
        public static string SD1017 {
            get {
                // This is a standalone version of the rule behind SD1008, and it is kept as its
                // own key. Rewording one does not change the other.
                return ResourceManager.GetString("SD1017", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Calendar Start Date must be less than Calendar End Date.
        /// </summary>
        public static string SD1018 {
            get {
                // The comparison described is strict (less than). An equal start and end date is
                // covered by this message.
                return ResourceManager.GetString("SD1018", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SDN Enabled.
        /// </summary>
        public static string SDNEnabled {
            get {
                return ResourceManager.GetString("SDNEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SDN Management Allowed.
        /// </summary>
        public static string SDNManagementAllowed {
            get {
                return ResourceManager.GetString("SDNManagementAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SDN Server Name.
        /// </summary>
        public static string SDNServerName {
            get {
                return ResourceManager.GetString("SDNServerName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All.
        /// </summary>
        public static string SearchAllType {
            get {
                // The value is the single word "All". It suits a filter option whose meaning comes
                // from the surrounding list.
                return ResourceManager.GetString("SearchAllType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search Criteria.
        /// </summary>
        public static string SearchCriteria {
            get {
                return ResourceManager.GetString("SearchCriteria", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search Filter.
        /// </summary>
        public static string SearchFilter {
            get {
                return ResourceManager.GetString("SearchFilter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search For Access By.
        /// </summary>
        public static string SearchForAccessBy {
            get {
                return ResourceManager.GetString("SearchForAccessBy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search in phone numbers.
        /// </summary>
        public static string SearchInPhoneNumbers {
            get {
                return ResourceManager.GetString("SearchInPhoneNumbers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search subscribers.
        /// </summary>
        public static string SearchInSubscribers {
            get {
                return ResourceManager.GetString("SearchInSubscribers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search Results.
        /// </summary>
        public static string SearchResults {
            get {
                return ResourceManager.GetString("SearchResults", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Search Value.
        /// </summary>
        public static string SearchValue {
            get {
                return ResourceManager.GetString("SearchValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to {0} Partition Only.
        /// </summary>
        public static string SecondaryDatabasePartitionOnly {
            get {
                // The value contains a {0} placeholder that must be supplied with string.Format
                // before display.
                return ResourceManager.GetString("SecondaryDatabasePartitionOnly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Secondary Languages.
        /// </summary>
        public static string SecondaryLanguages {
            get {
                return ResourceManager.GetString("SecondaryLanguages", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Secret Key:.
        /// </summary>
        public static string SecretKeySend {
            get {
                // The stored value ends with a colon, so it is meant as a label placed before a
                // value. Callers should not add their own colon.
                return ResourceManager.GetString("SecretKeySend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sectigo SSL.
        /// </summary>
        public static string SectigoSSL {
            get {
                return ResourceManager.GetString("SectigoSSL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sectigo SSL Certificates.
        /// </summary>
        public static string SectigoSSLCertificates {
            get {
                return ResourceManager.GetString("SectigoSSLCertificates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Secured Credentials.
        /// </summary>
        public static string SecuredCredentials {
            get {
                return ResourceManager.GetString("SecuredCredentials", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SecureKey:.
        /// </summary>
        public static string SecureKey {
            get {
                // The stored value ends with a colon and has no space after "Secure", unlike
                // SecureKeyInvalid.
                return ResourceManager.GetString("SecureKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Secure Key is Not Valid.
        /// </summary>
        public static string SecureKeyInvalid {
            get {
                return ResourceManager.GetString("SecureKeyInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security Code .
        /// </summary>
        public static string SecurityCode {
            get {
                // The stored value ends with a space before the period, and it is returned
                // unchanged.
                return ResourceManager.GetString("SecurityCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security Distribution Group.
        /// </summary>
        public static string SecurityDistributionGroup {
            get {
                return ResourceManager.GetString("SecurityDistributionGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security Group Name.
        /// </summary>
        public static string SecurityGroupName {
            get {
                return ResourceManager.GetString("SecurityGroupName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security group not exists.
        /// </summary>
        public static string SecurityGroupNotExists {
            get {
                return ResourceManager.GetString("SecurityGroupNotExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security Groups.
        /// </summary>
        public static string SecurityGroups {
            get {
                return ResourceManager.GetString("SecurityGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Security Questions.
        /// </summary>
        public static string SecurityQuestions {
            get {
                return ResourceManager.GetString("SecurityQuestions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select 3rd party CP.
        /// </summary>
        public static string Select3rdPartyCP {
            get {
                return ResourceManager.GetString("Select3rdPartyCP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select AD Package.
        /// </summary>
        public static string selectAD {
            get {
                return ResourceManager.GetString("selectAD", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select AD Domain.
        /// </summary>
        public static string SelectADDomain {
            get {
                return ResourceManager.GetString("SelectADDomain", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Add-on.
        /// </summary>
        public static string SelectAddon {
            get {
                return ResourceManager.GetString("SelectAddon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Addon Type.
        /// </summary>
        public static string SelectAddonType {
            get {
                return ResourceManager.GetString("SelectAddonType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select AD Hosting.
        /// </summary>
        public static string selectADHosting {
            get {
                return ResourceManager.GetString("selectADHosting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select 
        ///     Archive.
        /// </summary>
        public static string SelectArchive {
            get {
                // The value contains an embedded line break between the two words. It renders as a
                // space in HTML, but in plain-text contexts it shows as a real newline.
                return ResourceManager.GetString("SelectArchive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Area.
        /// </summary>
        public static string SelectArea {
            get {
                return ResourceManager.GetString("SelectArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select atleast one domain for Alias.
        /// </summary>
        public static string SelectAtLeastOneDomainForAlias {
            get {
                return ResourceManager.GetString("SelectAtLeastOneDomainForAlias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select any paper.
        /// </summary>
        public static string SelectAttachment {
            get {
                // The key says Attachment but the stored text says "paper". Callers get whatever
                // text is stored under this key.
                return ResourceManager.GetString("SelectAttachment", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Auditing.
        /// </summary>
        public static string SelectAuditing {
            get {
                return ResourceManager.GetString("SelectAuditing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select authmethod.
        /// </summary>
        public static string Selectauthmethod {
            get {
                return ResourceManager.GetString("Selectauthmethod", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Availability Group.
        /// </summary>
        public static string SelectAvailabilityGroup {
            get {
                return ResourceManager.GetString("SelectAvailabilityGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select .bak Or .zip File to Upload.
        /// </summary>
        public static string selectBakOrZipToUpload {
            get {
                // The file extensions appear in the text only. Upload filtering is not driven by
                // this string.
                return ResourceManager.GetString("selectBakOrZipToUpload", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Bank.
        /// </summary>
        public static string SelectBank {
            get {
                return ResourceManager.GetString("SelectBank", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Background Image.
        /// </summary>
        public static string SelectBGImage {
            get {
                return ResourceManager.GetString("SelectBGImage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Billing Preference.
        /// </summary>
        public static string SelectBillingPreference {
            get {
                return ResourceManager.GetString("SelectBillingPreference", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Billing Preference For This Record.
        /// </summary>
        public static string SelectBillingPreference4Record {
            get {
                return ResourceManager.GetString("SelectBillingPreference4Record", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Billing Subscription.
        /// </summary>
        public static string SelectBillingSubscription {
            get {
                return ResourceManager.GetString("SelectBillingSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Bridge.
        /// </summary>
        public static string SelectBridge {
            get {
                return ResourceManager.GetString("SelectBridge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Call Bundle.
        /// </summary>
        public static string SelectCallBundle {
            get {
                return ResourceManager.GetString("SelectCallBundle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Call Type.
        /// </summary>
        public static string SelectCallType {
            get {
                return ResourceManager.GetString("SelectCallType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Card Type.
        /// </summary>
        public static string SelectCardType {
            get {
                return ResourceManager.GetString("SelectCardType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Category.
        /// </summary>
        public static string SelectCategory {
            get {
                return ResourceManager.GetString("SelectCategory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Certificate.
        /// </summary>
        public static string SelectCertificate {
            get {
                return ResourceManager.GetString("SelectCertificate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Color.
        /// </summary>
        public static string SelectColor {
            get {
                return ResourceManager.GetString("SelectColor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Company Name.
        /// </summary>
        public static string SelectCompanyName {
            get {
                return ResourceManager.GetString("SelectCompanyName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Conference Policy.
        /// </summary>
        public static string SelectConfPolicy {
            get {
                return ResourceManager.GetString("SelectConfPolicy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Contact Type.
        /// </summary>
        public static string SelectContactType {
            get {
                return ResourceManager.GetString("SelectContactType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select a proper PCI Expiry Date.
        /// </summary>
        public static string selectCorretPCIExpiry {
            get {
                return ResourceManager.GetString("selectCorretPCIExpiry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Country.
        /// </summary>
        public static string SelectCountry {
            get {
                return ResourceManager.GetString("SelectCountry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Customer.
        /// </summary>
        public static string SelectCustomer {
            get {
                return ResourceManager.GetString("SelectCustomer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select customers to import.
        /// </summary>
        public static string SelectCustomersToImport {
            get {
                return ResourceManager.GetString("SelectCustomersToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Databases.
        /// </summary>
        public static string SelectDatabases {
            get {
                return ResourceManager.GetString("SelectDatabases", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select the database(s) that you want to import data from.
        /// </summary>
        public static string SelectDatabaseWantToImport {
            get {
                return ResourceManager.GetString("SelectDatabaseWantToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select data format.
        /// </summary>
        public static string SelectDataFormat {
            get {
                return ResourceManager.GetString("SelectDataFormat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select DB Backup .bak file to upload.
        /// </summary>
        public static string selectDBBackup4Upload {
            get {
                return ResourceManager.GetString("selectDBBackup4Upload", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select defaultSkin.
        /// </summary>
        public static string SelectdefaultSkin {
            get {
                return ResourceManager.GetString("SelectdefaultSkin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Dial Plan.
        /// </summary>
        public static string SelectDialPlan {
            get {
                return ResourceManager.GetString("SelectDialPlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Different.
        /// </summary>
        public static string SelectDifferent {
            get {
                return ResourceManager.GetString("SelectDifferent", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Discount Type.
        /// </summary>
        public static string SelectDiscountType {
            get {
                return ResourceManager.GetString("SelectDiscountType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Distribution Provider.
        /// </summary>
        public static string SelectDistributionProvider {
            get {
                return ResourceManager.GetString("SelectDistributionProvider", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select a DL to proceed.
        /// </summary>
        public static string selectDLForGroupAction {
            get {
                return ResourceManager.GetString("selectDLForGroupAction", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select DNS Template.
        /// </summary>
        public static string SelectDNSTemplate {
            get {
                return ResourceManager.GetString("SelectDNSTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select the DNS zones that you want to import data from.
        /// </summary>
        public static string SelectDNSWantToImport {
            get {
                return ResourceManager.GetString("SelectDNSWantToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select DNS Zones.
        /// </summary>
        public static string SelectDNSZones {
            get {
                return ResourceManager.GetString("SelectDNSZones", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select a Document Type.
        /// </summary>
        public static string SelectDocumentType {
            get {
                return ResourceManager.GetString("SelectDocumentType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select domain for alias.
        /// </summary>
        public static string SelectDomainForAlias {
            get {
                return ResourceManager.GetString("SelectDomainForAlias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select a domain for group actions.
        /// </summary>
        public static string selectDomainForGroupActions {
            get {
                return ResourceManager.GetString("selectDomainForGroupActions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Domain TLDs(separated by Comma).
        /// </summary>
        public static string SelectDomainTLDs {
            get {
                // The text tells users the list is comma-separated. Any code that splits the input
                // has to use the same separator for the hint to stay accurate.
                return ResourceManager.GetString("SelectDomainTLDs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select .csv file with CC (HEX) HALs for Function Extesion.
        /// </summary>
        public static string selectedFileEmpty {
            get {
                // Callers receive the stored text under this key name regardless of what the name
                // suggests.
                return ResourceManager.GetString("selectedFileEmpty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Plesk Service Order (Domain Owner/Customer) to proceed.
        /// </summary>
        public static string selectedOwnerMustHavePlesk {
            get {
                return ResourceManager.GetString("selectedOwnerMustHavePlesk", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select an Email Marketing.
        /// </summary>
        public static string SelectEmailMarketing {
            get {
                return ResourceManager.GetString("SelectEmailMarketing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Email Type.
        /// </summary>
        public static string SelectEmailType {
            get {
                return ResourceManager.GetString("SelectEmailType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Endpoint.
        /// </summary>
        public static string SelectEndpoint {
            get {
                return ResourceManager.GetString("SelectEndpoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select ExcelFile To Import.
        /// </summary>
        public static string selectExcelFileToImport {
            get {
                return ResourceManager.GetString("selectExcelFileToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Expiring In Days.
        /// </summary>
        public static string SelectExpiringInDays {
            get {
                return ResourceManager.GetString("SelectExpiringInDays", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Feature Pack.
        /// </summary>
        public static string SelectFeaturePack {
            get {
                return ResourceManager.GetString("SelectFeaturePack", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select File Share.
        /// </summary>
        public static string SelectFileShare {
            get {
                return ResourceManager.GetString("SelectFileShare", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Filter(s) for sub-account statement.
        /// </summary>
        public static string SelectFiltersAndSearch {
            get {
                return ResourceManager.GetString("SelectFiltersAndSearch", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Forwarding.
        /// </summary>
        public static string SelectForwarding {
            get {
                // Several Select* keys hold only the option label, without the word "Select", so
                // they suit checkbox or column captions.
                return ResourceManager.GetString("SelectForwarding", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Full Access Permissions.
        /// </summary>
        public static string SelectFullAccessPermissions {
            get {
                return ResourceManager.GetString("SelectFullAccessPermissions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Hidden From Address List.
        /// </summary>
        public static string SelectHiddenFromAddressList {
            get {
                return ResourceManager.GetString("SelectHiddenFromAddressList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Image.
        /// </summary>
        public static string SelectImage {
            get {
                return ResourceManager.GetString("SelectImage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Information.
        /// </summary>
        public static string SelectInformation {
            get {
                return ResourceManager.GetString("SelectInformation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select In Place Hold.
        /// </summary>
        public static string SelectInPlaceHold {
            get {
                return ResourceManager.GetString("SelectInPlaceHold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select anyone.
        /// </summary>
        public static string selectInstrumentation {
            get {
                return ResourceManager.GetString("selectInstrumentation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Interface.
        /// </summary>
        public static string SelectInterface {
            get {
                return ResourceManager.GetString("SelectInterface", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select IP to view logs.
        /// </summary>
        public static string SelectIPToViewLogs {
            get {
                return ResourceManager.GetString("SelectIPToViewLogs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Journaling.
        /// </summary>
        public static string SelectJournaling {
            get {
                return ResourceManager.GetString("SelectJournaling", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Journaling Type.
        /// </summary>
        public static string SelectJournalingType {
            get {
                return ResourceManager.GetString("SelectJournalingType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Key Protector.
        /// </summary>
        public static string SelectKeyProtector {
            get {
                return ResourceManager.GetString("SelectKeyProtector", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select License.
        /// </summary>
        public static string SelectLicense {
            get {
                return ResourceManager.GetString("SelectLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Litigation Hold.
        /// </summary>
        public static string SelectLititgationHold {
            get {
                // The key name is spelled as shown, and any caller must use this exact identifier.
                return ResourceManager.GetString("SelectLititgationHold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Logo.
        /// </summary>
        public static string SelectLogo {
            get {
                return ResourceManager.GetString("SelectLogo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Customer Package Addon.
        /// </summary>
        public static string SelectLyncCustomerAddOn {
            get {
                return ResourceManager.GetString("SelectLyncCustomerAddOn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Customer Package.
        /// </summary>
        public static string SelectLyncCustomerPackage {
            get {
                return ResourceManager.GetString("SelectLyncCustomerPackage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Reseller Package Addon.
        /// </summary>
        public static string SelectLyncResellerAddOn {
            get {
                return ResourceManager.GetString("SelectLyncResellerAddOn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Reseller Package.
        /// </summary>
        public static string SelectLyncResellerPackage {
            get {
                return ResourceManager.GetString("SelectLyncResellerPackage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Mailbox.
        /// </summary>
        public static string SelectMailbox {
            get {
                return ResourceManager.GetString("SelectMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select mailbox template other than custom.
        /// </summary>
        public static string selectMailboxTemplateNotCustom {
            get {
                // The message refers to a template other than custom. The comparison itself
                // happens in the calling page.
                return ResourceManager.GetString("selectMailboxTemplateNotCustom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Month.
        /// </summary>
        public static string SelectMonth {
            get {
                return ResourceManager.GetString("SelectMonth", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please Select Any Of Them.
        /// </summary>
        public static string selectMSPriceSheet {
            get {
                return ResourceManager.GetString("selectMSPriceSheet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select NS Group.
        /// </summary>
        public static string SelectNSGroup {
            get {
                return ResourceManager.GetString("SelectNSGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select NS or DNS Template.
        /// </summary>
        public static string SelectNSOrDNSTemplate {
            get {
                return ResourceManager.GetString("SelectNSOrDNSTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Number Type.
        /// </summary>
        public static string SelectNumberType {
            get {
                return ResourceManager.GetString("SelectNumberType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select atleast one service to proceed..
        /// </summary>
        public static string selectOneService {
            get {
                // The stored text ends with two periods, and GetString returns them as stored.
                return ResourceManager.GetString("selectOneService", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Operation.
        /// </summary>
        public static string SelectOperation {
            get {
                return ResourceManager.GetString("SelectOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Option To Update.
        /// </summary>
        public static string SelectOptionToUpdate {
            get {
                return ResourceManager.GetString("SelectOptionToUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Organizations.
        /// </summary>
        public static string SelectOrganizations {
            get {
                return ResourceManager.GetString("SelectOrganizations", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select the organization(s) that you want to import data from.
        /// </summary>
        public static string SelectOrganizationWantToImport {
            get {
                return ResourceManager.GetString("SelectOrganizationWantToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Other.
        /// </summary>
        public static string SelectOther {
            get {
                return ResourceManager.GetString("SelectOther", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select OU.
        /// </summary>
        public static string SelectOU {
            get {
                return ResourceManager.GetString("SelectOU", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Package.
        /// </summary>
        public static string SelectPackage {
            get {
                return ResourceManager.GetString("SelectPackage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Partner Profile.
        /// </summary>
        public static string SelectPartnerProfile {
            get {
                return ResourceManager.GetString("SelectPartnerProfile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Partner Type.
        /// </summary>
        public static string SelectPartnerType {
            get {
                return ResourceManager.GetString("SelectPartnerType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Payment Gateway.
        /// </summary>
        public static string SelectPaymentGateway {
            get {
                return ResourceManager.GetString("SelectPaymentGateway", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select PFM.
        /// </summary>
        public static string SelectPFM {
            get {
                return ResourceManager.GetString("SelectPFM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Plan Addon.
        /// </summary>
        public static string SelectPlanAddon {
            get {
                return ResourceManager.GetString("SelectPlanAddon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Plan Addon Quantity.
        /// </summary>
        public static string SelectPlanAddonQuantity {
            get {
                return ResourceManager.GetString("SelectPlanAddonQuantity", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Plans.
        /// </summary>
        public static string SelectPlans {
            get {
                return ResourceManager.GetString("SelectPlans", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select the Plesk server mode you want to import data from.
        /// </summary>
        public static string SelectPleskModeWantToImport {
            get {
                return ResourceManager.GetString("SelectPleskModeWantToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Plesk Server.
        /// </summary>
        public static string SelectPleskServer {
            get {
                return ResourceManager.GetString("SelectPleskServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Portals.
        /// </summary>
        public static string SelectPortals {
            get {
                return ResourceManager.GetString("SelectPortals", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Priority.
        /// </summary>
        public static string SelectPriority {
            get {
                return ResourceManager.GetString("SelectPriority", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Product.
        /// </summary>
        public static string SelectProduct {
            get {
                return ResourceManager.GetString("SelectProduct", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Product Type.
        /// </summary>
        public static string SelectProductType {
            get {
                return ResourceManager.GetString("SelectProductType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Protocol.
        /// </summary>
        public static string SelectProtocol {
            get {
                return ResourceManager.GetString("SelectProtocol", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select PST Folder.
        /// </summary>
        public static string SelectPSTFolder {
            get {
                return ResourceManager.GetString("SelectPSTFolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select Quota Template.
        /// </summary>
        public static string selectQuotaTemplate {
            get {
                return ResourceManager.GetString("selectQuotaTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Quota Templates.
        /// </summary>
        public static string SelectQuotaTemplates {
            get {
                return ResourceManager.GetString("SelectQuotaTemplates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Random.
        /// </summary>
        public static string SelectRandom {
            get {
                return ResourceManager.GetString("SelectRandom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Recipients.
        /// </summary>
        public static string SelectRecipients {
            get {
                return ResourceManager.GetString("SelectRecipients", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Register.
        /// </summary>
        public static string SelectRegister {
            get {
                return ResourceManager.GetString("SelectRegister", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Registrar.
        /// </summary>
        public static string SelectRegistrar {
            get {
                return ResourceManager.GetString("SelectRegistrar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select resellers to import.
        /// </summary>
        public static string SelectResellersToImport {
            get {
                return ResourceManager.GetString("SelectResellersToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Reset Mode.
        /// </summary>
        public static string SelectResetMode {
            get {
                return ResourceManager.GetString("SelectResetMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Resource.
        /// </summary>
        public static string SelectResource {
            get {
                return ResourceManager.GetString("SelectResource", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Roles.
        /// </summary>
        public static string SelectRoles {
            get {
                return ResourceManager.GetString("SelectRoles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Rule.
        /// </summary>
        public static string SelectRule {
            get {
                return ResourceManager.GetString("SelectRule", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select atleast one option from below rule to proceed.
        /// </summary>
        public static string SelectRuleOption {
            get {
                return ResourceManager.GetString("SelectRuleOption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Scope.
        /// </summary>
        public static string SelectScope {
            get {
                return ResourceManager.GetString("SelectScope", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Security Groups.
        /// </summary>
        public static string selectSecurityGroups {
            get {
                return ResourceManager.GetString("selectSecurityGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send As.
        /// </summary>
        public static string SelectSendAsPermissions {
            get {
                // The value is just "Send As", even though the key begins with Select.
                return ResourceManager.GetString("SelectSendAsPermissions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select send email to.
        /// </summary>
        public static string selectSendEmailTo {
            get {
                return ResourceManager.GetString("selectSendEmailTo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Sending Frequency.
        /// </summary>
        public static string SelectSendingFrequency {
            get {
                return ResourceManager.GetString("SelectSendingFrequency", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send On Behalf.
        /// </summary>
        public static string SelectSendOnBehalfPermissions {
            get {
                return ResourceManager.GetString("SelectSendOnBehalfPermissions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Send Report.
        /// </summary>
        public static string SelectSendReport {
            get {
                return ResourceManager.GetString("SelectSendReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Server Group.
        /// </summary>
        public static string SelectServerGroup {
            get {
                return ResourceManager.GetString("SelectServerGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Server Role.
        /// </summary>
        public static string SelectServerRole {
            get {
                return ResourceManager.GetString("SelectServerRole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Server to view logs.
        /// </summary>
        public static string SelectServerToViewLogs {
            get {
                return ResourceManager.GetString("SelectServerToViewLogs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select SharePoint Customer Package Addon.
        /// </summary>
        public static string SelectSharePointCustomerAddOn {
            get {
                return ResourceManager.GetString("SelectSharePointCustomerAddOn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select SharePoint Customer Package.
        /// </summary>
        public static string SelectSharePointCustomerPackage {
            get {
                return ResourceManager.GetString("SelectSharePointCustomerPackage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select SharePoint Reseller Package Addon.
        /// </summary>
        public static string SelectSharePointResellerAddOn {
            get {
                return ResourceManager.GetString("SelectSharePointResellerAddOn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select SharePoint Reseller Package.
        /// </summary>
        public static string SelectSharePointResellerPackage {
            get {
                return ResourceManager.GetString("SelectSharePointResellerPackage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Sites.
        /// </summary>
        public static string SelectSites {
            get {
                return ResourceManager.GetString("SelectSites", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select number you want to Assign.
        /// </summary>
        public static string SelectSPNumber {
            get {
                return ResourceManager.GetString("SelectSPNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select SSL Hosting.
        /// </summary>
        public static string SelectSSLHosting {
            get {
                return ResourceManager.GetString("SelectSSLHosting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Status.
        /// </summary>
        public static string SelectStatus {
            get {
                return ResourceManager.GetString("SelectStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Subscription Settings.
        /// </summary>
        public static string SelectSubcriptionSettings {
            get {
                // The key name is spelled as shown, and lookups depend on this exact spelling.
                return ResourceManager.GetString("SelectSubcriptionSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Sub Reseller.
        /// </summary>
        public static string SelectSubReseller {
            get {
                return ResourceManager.GetString("SelectSubReseller", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select subscriptions to import.
        /// </summary>
        public static string SelectSubscriptionsToImport {
            get {
                return ResourceManager.GetString("SelectSubscriptionsToImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Tag Type.
        /// </summary>
        public static string SelectTagType {
            get {
                return ResourceManager.GetString("SelectTagType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select The Billing Preference.
        /// </summary>
        public static string SelectTheBillingPreference {
            get {
                return ResourceManager.GetString("SelectTheBillingPreference", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select The Billing Subscription.
        /// </summary>
        public static string SelectTheBillingSubscription {
            get {
                return ResourceManager.GetString("SelectTheBillingSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select The Organization.
        /// </summary>
        public static string SelectTheOrganization {
            get {
                return ResourceManager.GetString("SelectTheOrganization", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select The Portal.
        /// </summary>
        public static string SelectThePortal {
            get {
                return ResourceManager.GetString("SelectThePortal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select the VM You Want to Reset.
        /// </summary>
        public static string SelectTheVMYouWant {
            get {
                return ResourceManager.GetString("SelectTheVMYouWant", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Time Period.
        /// </summary>
        public static string SelectTimePeriod {
            get {
                return ResourceManager.GetString("SelectTimePeriod", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select individual service(s) to proceed.
        /// </summary>
        public static string SelectToProceed {
            get {
                return ResourceManager.GetString("SelectToProceed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please Select anyone to Update.
        /// </summary>
        public static string SelectToUpdate {
            get {
                return ResourceManager.GetString("SelectToUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Trail.
        /// </summary>
        public static string SelectTrail {
            get {
                // This key is looked up as given, and its value is returned without
                // interpretation.
                return ResourceManager.GetString("SelectTrail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Transparent.
        /// </summary>
        public static string SelectTransparent {
            get {
                return ResourceManager.GetString("SelectTransparent", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Type of Payment.
        /// </summary>
        public static string SelectTypeOfPayment {
            get {
                return ResourceManager.GetString("SelectTypeOfPayment", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select User.
        /// </summary>
        public static string SelectUser {
            get {
                return ResourceManager.GetString("SelectUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select user(s) for bulk operation.
        /// </summary>
        public static string SelectUserForBulkOp {
            get {
                // The message is shown when a bulk operation has no users selected. The check
                // itself happens in the caller.
                return ResourceManager.GetString("SelectUserForBulkOp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select User Name.
        /// </summary>
        public static string SelectUserName {
            get {
                return ResourceManager.GetString("SelectUserName", resourceCulture);
            }
        }
    }
}
