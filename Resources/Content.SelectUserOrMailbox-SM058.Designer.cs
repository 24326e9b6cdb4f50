namespace Resources {
    public partial class Content {
        
        public static string SelectUserOrMailbox {
            get {
                return ResourceManager.GetString("SelectUserOrMailbox", resourceCulture);
            }
        }
        
        public static string SelectUserRoles {
            get {
                return ResourceManager.GetString("SelectUserRoles", resourceCulture);
            }
        }
        
        public static string SelectUsers {
            get {
                return ResourceManager.GetString("SelectUsers", resourceCulture);
            }
        }
        
        public static string SelectUsersToImport {
            get {
                return ResourceManager.GetString("SelectUsersToImport", resourceCulture);
            }
        }
        
        public static string SelectUsersUsingCSVInput {
            get {
                return ResourceManager.GetString("SelectUsersUsingCSVInput", resourceCulture);
            }
        }
        
        public static string SelectUserToClone {
            get {
                return ResourceManager.GetString("SelectUserToClone", resourceCulture);
            }
        }
        
        public static string SelectUserUsingCSVUserInputNote {
            get {
                return ResourceManager.GetString("SelectUserUsingCSVUserInputNote", resourceCulture);
            }
        }
        
        public static string SelectVMs {
            get {
                return ResourceManager.GetString("SelectVMs", resourceCulture);
            }
        }
        
        public static string SelectVoicePolicy {
            get {
                return ResourceManager.GetString("SelectVoicePolicy", resourceCulture);
            }
        }
        
        public static string SelectVPSServer {
            get {
                return ResourceManager.GetString("SelectVPSServer", resourceCulture);
            }
        }
        
        public static string SelectXMLDD {
            get {
                return ResourceManager.GetString("SelectXMLDD", resourceCulture);
            }
        }
        
        public static string SelectYear {
            get {
                return ResourceManager.GetString("SelectYear", resourceCulture);
            }
        }

        public static string SemicolonSepratedVals {
            get {
                return ResourceManager.GetString("SemicolonSepratedVals", resourceCulture);
            }
        }

        public static string SendAsPermissions {
            get {
                return ResourceManager.GetString("SendAsPermissions", resourceCulture);
            }
        }
        
        public static string SendAuditReportTo {
            get {
                return ResourceManager.GetString("SendAuditReportTo", resourceCulture);
            }
        }

        public static string SendBillingEmailsTo {
            get {
                return ResourceManager.GetString("SendBillingEmailsTo", resourceCulture);
            }
        }

        public static string SendEmailAlertForPwdExpiry {
            get {
                return ResourceManager.GetString("SendEmailAlertForPwdExpiry", resourceCulture);
            }
        }

        public static string SendEmailsToBillingOnly {
            get {
                return ResourceManager.GetString("SendEmailsToBillingOnly", resourceCulture);
            }
        }
        
        public static string SenderFiltering {
            get {
                return ResourceManager.GetString("SenderFiltering", resourceCulture);
            }
        }
        
        public static string SenderPolicyFrameworkAddress {
            get {
                return ResourceManager.GetString("SenderPolicyFrameworkAddress", resourceCulture);
            }
        }
        
        public static string SendErrorMsgLogMail {
            get {
                return ResourceManager.GetString("SendErrorMsgLogMail", resourceCulture);
            }
        }
        
        public static string SendersInsideAndOutsideOfMyOrganization {
            get {
                return ResourceManager.GetString("SendersInsideAndOutsideOfMyOrganization", resourceCulture);
            }
        }
        
        public static string SendInvoiceEmail {
            get {
                return ResourceManager.GetString("SendInvoiceEmail", resourceCulture);
            }
        }
        
        public static string SendModerationNotifications {
            get {
                return ResourceManager.GetString("SendModerationNotifications", resourceCulture);
            }
        }

        public static string SendNoticesTo {
            get {
                return ResourceManager.GetString("SendNoticesTo", resourceCulture);
            }
        }

        public static string SendNow {
            get {
                return ResourceManager.GetString("SendNow", resourceCulture);
            }
        }
        
        public static string SendOnBehalfPermissions {
            get {
                return ResourceManager.GetString("SendOnBehalfPermissions", resourceCulture);
            }
        }

        public static string SendPIN {
            get {
                return ResourceManager.GetString("SendPIN", resourceCulture);
            }
        }
        
        public static string SendReportOnBatchCompleteTo {
            get {
                return ResourceManager.GetString("SendReportOnBatchCompleteTo", resourceCulture);
            }
        }
        
        public static string SendReportTo {
            get {
                return ResourceManager.GetString("SendReportTo", resourceCulture);
            }
        }
        
        public static string SendRequestToSelectedDelegatesForDuration {
            get { 
                return ResourceManager.GetString("SendRequestToSelectedDelegatesForDuration", resourceCulture);
            }
        }

        public static string SendRequestToSelectedDelegatesForDurationError {
            get { 
                return ResourceManager.GetString("SendRequestToSelectedDelegatesForDurationError", resourceCulture);
            }
        }

        public static string SendRequestToSelectedDelegatesForDurationNotice {
            get {
                return ResourceManager.GetString("SendRequestToSelectedDelegatesForDurationNotice", resourceCulture);
            }
        }

        public static string SendServiceSignupEmail {
            get {
                return ResourceManager.GetString("SendServiceSignupEmail", resourceCulture);
            }
        }
        
        public static string SendTestSMS {
            get {
                return ResourceManager.GetString("SendTestSMS", resourceCulture);
            }
        }

        public static string SendToCustomers {
            get {
                return ResourceManager.GetString("SendToCustomers", resourceCulture);
            }
        }
        
        public static string SendToLeads {
            get {
                return ResourceManager.GetString("SendToLeads", resourceCulture);
            }
        }
        
        public static string SendToResellers {
            get {
                return ResourceManager.GetString("SendToResellers", resourceCulture);
            }
        }

        public static string SentLog {
            get {
                return ResourceManager.GetString("SentLog", resourceCulture);
            }
        }

        public static string SentTraffic {
            get {
                return ResourceManager.GetString("SentTraffic", resourceCulture);
            }
        }

        public static string SEPA {
            get {
                return ResourceManager.GetString("SEPA", resourceCulture);
            }
        }

        public static string SEPAAPIKey {
            get {
                return ResourceManager.GetString("SEPAAPIKey", resourceCulture);
            }
        }

        public static string SEPAEndToEndID {
            get {
                return ResourceManager.GetString("SEPAEndToEndID", resourceCulture);
            }
        }

        public static string SEPAMandateStatus {
            get {
                return ResourceManager.GetString("SEPAMandateStatus", resourceCulture);
            }
        }

        public static string SEPANotConfigured {
            get {
                return ResourceManager.GetString("SEPANotConfigured", resourceCulture);
            }
        }

        public static string SEPAPaymentsMsg {
            get {
                return ResourceManager.GetString("SEPAPaymentsMsg", resourceCulture);
            }
        }

        public static string SEPAPaymentsNotFound {
            get {
                return ResourceManager.GetString("SEPAPaymentsNotFound", resourceCulture);
            }
        }

        public static string Separator {
            get {
                return ResourceManager.GetString("Separator", resourceCulture);
            }
        }
        
        public static string SequenceType {
            get { 
                return ResourceManager.GetString("SequenceType", resourceCulture);
            }
        }
        
        public static string ServerAnalytics {
            get {
                return ResourceManager.GetString("ServerAnalytics", resourceCulture);
            }
        }
      
        public static string ServerDetails {
            get {
                return ResourceManager.GetString("ServerDetails", resourceCulture);
            }
        }

        public static string ServerDetailsFor {
            get {
                return ResourceManager.GetString("ServerDetailsFor", resourceCulture);
            }
        }

        public static string serverDisabled {
            get {
                return ResourceManager.GetString("serverDisabled", resourceCulture);
            }
        }

        public static string ServerFQDN {
            get {
                return ResourceManager.GetString("ServerFQDN", resourceCulture);
            }
        }

        public static string ServerFQDNRequired {
            get {
                return ResourceManager.GetString("ServerFQDNRequired", resourceCulture);
            }
        }

        public static string ServerGroupAnalytics {
            get {
                return ResourceManager.GetString("ServerGroupAnalytics", resourceCulture);
            }
        }
        
        public static string ServerHealth {
            get {
                return ResourceManager.GetString("ServerHealth", resourceCulture);
            }
        }

        public static string ServerInstanceName {
            get {
                return ResourceManager.GetString("ServerInstanceName", resourceCulture);
            }
        }

        public static string ServerIP {
            get {
                return ResourceManager.GetString("ServerIP", resourceCulture);
            }
        }

        public static string ServerIPRequired {
            get {
                return ResourceManager.GetString("ServerIPRequired", resourceCulture);
            }
        }

        public static string ServerName {
            get {
                return ResourceManager.GetString("ServerName", resourceCulture);
            }
        }
        
        public static string ServerNotEnabled {
            get {
                return ResourceManager.GetString("ServerNotEnabled", resourceCulture);
            }
        }
        
        public static string ServerVolumeSize {
            get {
                return ResourceManager.GetString("ServerVolumeSize", resourceCulture);
            }
        }
        
        public static string ServerVolumeUsageHistory {
            get {
                return ResourceManager.GetString("ServerVolumeUsageHistory", resourceCulture);
            }
        }

        public static string Service {
            get {
                return ResourceManager.GetString("Service", resourceCulture);
            }
        }

        public static string ServiceAccount {
            get {
                return ResourceManager.GetString("ServiceAccount", resourceCulture);
            }
        }

        public static string ServiceEffectWarning {
            get {
                return ResourceManager.GetString("ServiceEffectWarning", resourceCulture);
            }
        }

        public static string ServiceLevelCode {
            get {
                return ResourceManager.GetString("ServiceLevelCode", resourceCulture);
            }
        }

        public static string ServiceLogOnAccount {
            get {
                return ResourceManager.GetString("ServiceLogOnAccount", resourceCulture);
            }
        }

        public static string serviceNotExists {
            get {
                return ResourceManager.GetString("serviceNotExists", resourceCulture);
            }
        }

        public static string ServicePath {
            get {
                return ResourceManager.GetString("ServicePath", resourceCulture);
            }
        }
        
        public static string ServicePNumber {
            get {
                return ResourceManager.GetString("ServicePNumber", resourceCulture);
            }
        }
        
        public static string ServicePNumbers {
            get {
                return ResourceManager.GetString("ServicePNumbers", resourceCulture);
            }
        }

        public static string SessionCollections {
            get {
                return ResourceManager.GetString("SessionCollections", resourceCulture);
            }
        }

        public static string SessionManagementCompliance {
            get {
                return ResourceManager.GetString("SessionManagementCompliance", resourceCulture);
            }
        }

        public static string SessionsAllowedPerAccount {
            get {
                return ResourceManager.GetString("SessionsAllowedPerAccount", resourceCulture);
            }
        }

        public static string SessionTimeOutInMins {
            get {
                return ResourceManager.GetString("SessionTimeOutInMins", resourceCulture);
            }
        }

        public static string SessionTracking {
            get {
                return ResourceManager.GetString("SessionTracking", resourceCulture);
            }
        }

        public static string Setasdefault {
            get {
                return ResourceManager.GetString("Setasdefault", resourceCulture);
            }
        }

        public static string setAsOwner {
            get {
                return ResourceManager.GetString("setAsOwner", resourceCulture);
            }
        }
        
        public static string SetAsSIP {
            get {
                return ResourceManager.GetString("SetAsSIP", resourceCulture);
            }
        }
        
        public static string SetChannelMembers {
            get {
                return ResourceManager.GetString("SetChannelMembers", resourceCulture);
            }
        }

        public static string SetChannelOwners {
            get {
                return ResourceManager.GetString("SetChannelOwners", resourceCulture);
            }
        }

        public static string SetChannelUsers {
            get {
                return ResourceManager.GetString("SetChannelUsers", resourceCulture);
            }
        }

        public static string SetMailboxAutomaticReply {
            get {
                return ResourceManager.GetString("SetMailboxAutomaticReply", resourceCulture);
            }
        }

        public static string SetMailboxAutomaticReplyParameters {
            get {
                return ResourceManager.GetString("SetMailboxAutomaticReplyParameters", resourceCulture);
            }
        }

        public static string SetMailboxCalendarPermission {
            get {
                return ResourceManager.GetString("SetMailboxCalendarPermission", resourceCulture);
            }
        }

        public static string SetMailboxCalendarPermissionParameters {
            get {
                return ResourceManager.GetString("SetMailboxCalendarPermissionParameters", resourceCulture);
            }
        }

        public static string SetMaxReceiveSize {
            get {
                return ResourceManager.GetString("SetMaxReceiveSize", resourceCulture);
            }
        }

        public static string SetMaxSendSize {
            get {
                return ResourceManager.GetString("SetMaxSendSize", resourceCulture);
            }
        }

        public static string SetPasswordsNeverExpire {
            get {
                return ResourceManager.GetString("SetPasswordsNeverExpire", resourceCulture);
            }
        }

        public static string SetPIN {
            get {
                return ResourceManager.GetString("SetPIN", resourceCulture);
            }
        }

        public static string SetPrimaryDomain {
            get {
                return ResourceManager.GetString("SetPrimaryDomain", resourceCulture);
            }
        }
        
        public static string SetPrimaryDomainInProgress {
            get {
                return ResourceManager.GetString("SetPrimaryDomainInProgress", resourceCulture);
            }
        }

        public static string SetPrimaryEmail {
            get {
                return ResourceManager.GetString("SetPrimaryEmail", resourceCulture);
            }
        }

        public static string SetTeamUsers {
            get {
                return ResourceManager.GetString("SetTeamUsers", resourceCulture);
            }
        }

        public static string SettingName {
            get {
                return ResourceManager.GetString("SettingName", resourceCulture);
            }
        }

        public static string SetupEmailRequired {
            get {
                return ResourceManager.GetString("SetupEmailRequired", resourceCulture);
            }
        }
        
        public static string SetUserPrincipalName {
            get {
                return ResourceManager.GetString("SetUserPrincipalName", resourceCulture);
            }
        }
        
        public static string SetVMServerMapping {
            get {
                return ResourceManager.GetString("SetVMServerMapping", resourceCulture);
            }
        }

        public static string SfB2019 {
            get {
                return ResourceManager.GetString("SfB2019", resourceCulture);
            }
        }

        public static string SfbEnabled {
            get {
                return ResourceManager.GetString("SfbEnabled", resourceCulture);
            }
        }

        public static string SFBSubscribed {
            get {
                return ResourceManager.GetString("SFBSubscribed", resourceCulture);
            }
        }

        public static string SFBUsers {
            get {
                return ResourceManager.GetString("SFBUsers", resourceCulture);
            }
        }

        public static string SGDefaultDomain {
            get {
                return ResourceManager.GetString("SGDefaultDomain", resourceCulture);
            }
        }

        public static string SGN000000 {
            get {
                return ResourceManager.GetString("SGN000000", resourceCulture);
            }
        }

        public static string SGN000001 {
            get {
                return ResourceManager.GetString("SGN000001", resourceCulture);
            }
        }

        public static string SGN000002 {
            get {
                return ResourceManager.GetString("SGN000002", resourceCulture);
            }
        }

        public static string SGN000003 {
            get {
                return ResourceManager.GetString("SGN000003", resourceCulture);
            }
        }

        public static string SGN00001505 {
            get {
                return ResourceManager.GetString("SGN00001505", resourceCulture);
            }
        }

        public static string SGroupUsageReport {
            get {
                return ResourceManager.GetString("SGroupUsageReport", resourceCulture);
            }
        }

        public static string ShareByEmail {
            get {
                return ResourceManager.GetString("ShareByEmail", resourceCulture);
            }
        }

        public static string ShareByLink {
            get {
                return ResourceManager.GetString("ShareByLink", resourceCulture);
            }
        }

        public static string SharedSecret {
            get {
                return ResourceManager.GetString("SharedSecret", resourceCulture);
            }
        }

        public static string SharePoint {
            get {
                return ResourceManager.GetString("SharePoint", resourceCulture);
            }
        }

        public static string SharePoint_Group {
            get {
                return ResourceManager.GetString("SharePoint_Group", resourceCulture);
            }
        }

        public static string SharePoint_User {
            get {
                return ResourceManager.GetString("SharePoint_User", resourceCulture);
            }
        }

        public static string SharePointImportWizard {
            get {
                return ResourceManager.GetString("SharePointImportWizard", resourceCulture);
            }
        }

        public static string SharePointSubscribed {
            get {
                return ResourceManager.GetString("SharePointSubscribed", resourceCulture);
            }
        }

        public static string SharePointURNRealm {
            get {
                return ResourceManager.GetString("SharePointURNRealm", resourceCulture);
            }
        }
        
        public static string SharingCapability {
            get {
                return ResourceManager.GetString("SharingCapability", resourceCulture);
            }
        }
        
        public static string SharingCapabilityRequired {
            get {
                return ResourceManager.GetString("SharingCapabilityRequired", resourceCulture);
            }
        }
        
        public static string Shield {
            get {
                return ResourceManager.GetString("Shield", resourceCulture);
            }
        }
        
        public static string ShieldConfirmMsg {
            get {
                return ResourceManager.GetString("ShieldConfirmMsg", resourceCulture);
            }
        }

        public static string Shielded {
            get {
                return ResourceManager.GetString("Shielded", resourceCulture);
            }
        }

        public static string ShieldedVM {
            get {
                return ResourceManager.GetString("ShieldedVM", resourceCulture);
            }
        }

        public static string ShiftedVATEnabled {
            get {
                return ResourceManager.GetString("ShiftedVATEnabled", resourceCulture);
            }
        }

        public static string Show {
            get {
                return ResourceManager.GetString("Show", resourceCulture);
            }
        }

        public static string ShowBillingToCustomer {
            get {
                return ResourceManager.GetString("ShowBillingToCustomer", resourceCulture);
            }
        }
        
        public static string ShowChanges {
            get {
                return ResourceManager.GetString("ShowChanges", resourceCulture);
            }
        }

        public static string ShowComparison {
            get {
                return ResourceManager.GetString("ShowComparison", resourceCulture);
            }
        }

        public static string ShowDeleted {
            get {
                return ResourceManager.GetString("ShowDeleted", resourceCulture);
            }
        }

        public static string ShowFooter {
            get {
                return ResourceManager.GetString("ShowFooter", resourceCulture);
            }
        }

        public static string ShowFreeNumbers {
            get {
                return ResourceManager.GetString("ShowFreeNumbers", resourceCulture);
            }
        }

        public static string ShowHeader {
            get {
                return ResourceManager.GetString("ShowHeader", resourceCulture);
            }
        }
        
        public static string ShowHelpdeskToCustomer {
            get {
                return ResourceManager.GetString("ShowHelpdeskToCustomer", resourceCulture);
            }
        }

        public static string Showing {
            get {
                return ResourceManager.GetString("Showing", resourceCulture);
            }
        }

        public static string ShowingPerPage {
            get {
                return ResourceManager.GetString("ShowingPerPage", resourceCulture);
            }
        }

        public static string ShowInvoices {
            get {
                return ResourceManager.GetString("ShowInvoices", resourceCulture);
            }
        }

        public static string ShowLess {
            get {
                return ResourceManager.GetString("ShowLess", resourceCulture);
            }
        }

        public static string ShowMore {
            get {
                return ResourceManager.GetString("ShowMore", resourceCulture);
            }
        }

        public static string ShowOffers {
            get {
                return ResourceManager.GetString("ShowOffers", resourceCulture);
            }
        }

        public static string ShowSetPrimary {
            get {
                return ResourceManager.GetString("ShowSetPrimary", resourceCulture);
            }
        }

        public static string ShowStatus {
            get {
                return ResourceManager.GetString("ShowStatus", resourceCulture);
            }
        }
        
        public static string showSubjectInsteadOfOrganizer {
            get {
                return ResourceManager.GetString("showSubjectInsteadOfOrganizer", resourceCulture);
            }
        }

        public static string ShowTarrifs {
            get {
                return ResourceManager.GetString("ShowTarrifs", resourceCulture);
            }
        }

        public static string ShowTerms {
            get {
                return ResourceManager.GetString("ShowTerms", resourceCulture);
            }
        }

        public static string ShowToUser {
            get {
                return ResourceManager.GetString("ShowToUser", resourceCulture);
            }
        }

        public static string ShowTPass {
            get {
                return ResourceManager.GetString("ShowTPass", resourceCulture);
            }
        }

        public static string ShowVMCredsInWHMCS {
            get {
                return ResourceManager.GetString("ShowVMCredsInWHMCS", resourceCulture);
            }
        }

        public static string SIDNEpp {
            get {
                return ResourceManager.GetString("SIDNEpp", resourceCulture);
            }
        }

        public static string SignatureAllowedOnMailboxes {
            get {
                return ResourceManager.GetString("SignatureAllowedOnMailboxes", resourceCulture);
            }
        }

        public static string SignatureAlreadyExists {
            get {
                return ResourceManager.GetString("SignatureAlreadyExists", resourceCulture);
            }
        }

        public static string SignatureEnabled {
            get {
                return ResourceManager.GetString("SignatureEnabled", resourceCulture);
            }
        }

        public static string SignatureFor {
            get {
                return ResourceManager.GetString("SignatureFor", resourceCulture);
            }
        }

        public static string SignatureHtml {
            get {
                return ResourceManager.GetString("SignatureHtml", resourceCulture);
            }
        }

        public static string SignatureName {
            get {
                return ResourceManager.GetString("SignatureName", resourceCulture);
            }
        }

        public static string SignatureOptions {
            get {
                return ResourceManager.GetString("SignatureOptions", resourceCulture);
            }
        }

        public static string SignatureQuotaMsg {
            get {
                return ResourceManager.GetString("SignatureQuotaMsg", resourceCulture);
            }
        }

        public static string Signatures {
            get {
                return ResourceManager.GetString("Signatures", resourceCulture);
            }
        }

        public static string SignatureSettings {
            get {
                return ResourceManager.GetString("SignatureSettings", resourceCulture);
            }
        }

        public static string SignatureText {
            get {
                return ResourceManager.GetString("SignatureText", resourceCulture);
            }
        }

        public static string SignatureTextOnMobile {
            get {
                return ResourceManager.GetString("SignatureTextOnMobile", resourceCulture);
            }
        }

        public static string SignInDisabled {
            get {
                return ResourceManager.GetString("SignInDisabled", resourceCulture);
            }
        }

        public static string SignInStatus {
            get {
                return ResourceManager.GetString("SignInStatus", resourceCulture);
            }
        }

        public static string SignOutKeyCloak {
            get {
                return ResourceManager.GetString("SignOutKeyCloak", resourceCulture);
            }
        }

        public static string SignupCompleted {
            get {
                return ResourceManager.GetString("SignupCompleted", resourceCulture);
            }
        }
        
        public static string SignUpEmail {
            get {
                return ResourceManager.GetString("SignUpEmail", resourceCulture);
            }
        }

        public static string SignupError {
            get {
                return ResourceManager.GetString("SignupError", resourceCulture);
            }
        }

        public static string SignupSettings {
            get {
                return ResourceManager.GetString("SignupSettings", resourceCulture);
            }
        }
        
        public static string SimpleDistributionGroup {
            get {
                return ResourceManager.GetString("SimpleDistributionGroup", resourceCulture);
            }
        }
        
        public static string SimpleSecurityGroups {
            get {
                return ResourceManager.GetString("SimpleSecurityGroups", resourceCulture);
            }
        }
        
        public static string SingleForAll {
            get { 
                return ResourceManager.GetString("SingleForAll", resourceCulture);
            }
        }
        
        public static string SingleNumber {
            get {
                return ResourceManager.GetString("SingleNumber", resourceCulture);
            }
        }

        public static string SingleOrder {
            get {
                return ResourceManager.GetString("SingleOrder", resourceCulture);
            }
        }

        public static string SingleSubscriptionForAllVMs {
            get { 
                return ResourceManager.GetString("SingleSubscriptionForAllVMs", resourceCulture);
            }
        }

        public static string SIP_Hosting {
            get {
                return ResourceManager.GetString("SIP_Hosting", resourceCulture);
            }
        }

        public static string SIPAccounts {
            get {
                return ResourceManager.GetString("SIPAccounts", resourceCulture);
            }
        }

        public static string SIPExists {
            get {
                return ResourceManager.GetString("SIPExists", resourceCulture);
            }
        }

        public static string SIPHosting {
            get {
                return ResourceManager.GetString("SIPHosting", resourceCulture);
            }
        }

        public static string SIPProviderExists {
            get {
                return ResourceManager.GetString("SIPProviderExists", resourceCulture);
            }
        }

        public static string SIPProviders {
            get {
                return ResourceManager.GetString("SIPProviders", resourceCulture);
            }
        }

        public static string SIPSetup {
            get {
                return ResourceManager.GetString("SIPSetup", resourceCulture);
            }
        }

        public static string SIPTrunk {
            get {
                return ResourceManager.GetString("SIPTrunk", resourceCulture);
            }
        }

        public static string SIPURI {
            get {
                return ResourceManager.GetString("SIPURI", resourceCulture);
            }
        }

        public static string Siscode {
            get {
                return ResourceManager.GetString("Siscode", resourceCulture);
            }
        }

        public static string Site {
            get {
                return ResourceManager.GetString("Site", resourceCulture);
            }
        }

        public static string Site_Collection {
            get {
                return ResourceManager.GetString("Site_Collection", resourceCulture);
            }
        }

        public static string SiteExists {
            get {
                return ResourceManager.GetString("SiteExists", resourceCulture);
            }
        }

        public static string SiteGroupRemovedSuccessfully {
            get {
                return ResourceManager.GetString("SiteGroupRemovedSuccessfully", resourceCulture);
            }
        }

        public static string Sites {
            get {
                return ResourceManager.GetString("Sites", resourceCulture);
            }
        }

        public static string SiteType {
            get {
                return ResourceManager.GetString("SiteType", resourceCulture);
            }
        }

        public static string SiteUserNotFound {
            get {
                return ResourceManager.GetString("SiteUserNotFound", resourceCulture);
            }
        }

        public static string SiteUserRemovedSuccessfully {
            get {
                return ResourceManager.GetString("SiteUserRemovedSuccessfully", resourceCulture);
            }
        }

        public static string SixMonthsAgo {
            get {
                return ResourceManager.GetString("SixMonthsAgo", resourceCulture);
            }
        }

        public static string SixtyBy1Charging {
            get {
                return ResourceManager.GetString("SixtyBy1Charging", resourceCulture);
            }
        }

        public static string SixtyDays {
            get {
                return ResourceManager.GetString("SixtyDays", resourceCulture);
            }
        }

        public static string Size {
            get {
                return ResourceManager.GetString("Size", resourceCulture);
            }
        }

        public static string SizeinGB {
            get {
                return ResourceManager.GetString("SizeinGB", resourceCulture);
            }
        }

        public static string SizeinMB {
            get {
                return ResourceManager.GetString("SizeinMB", resourceCulture);
            }
        }

        public static string SizeMB {
            get {
                return ResourceManager.GetString("SizeMB", resourceCulture);
            }
        }

        public static string SizeonDiskGB {
            get {
                return ResourceManager.GetString("SizeonDiskGB", resourceCulture);
            }
        }

        public static string SkinExists {
            get {
                return ResourceManager.GetString("SkinExists", resourceCulture);
            }
        }
        
        public static string SkipActiveCopyChecks {
            get {
                return ResourceManager.GetString("SkipActiveCopyChecks", resourceCulture);
            }
        }

        public static string SkipClientExperienceChecks {
            get {
                return ResourceManager.GetString("SkipClientExperienceChecks", resourceCulture);
            }
        }

        public static string SkipCpuChecks {
            get {
                return ResourceManager.GetString("SkipCpuChecks", resourceCulture);
            }
        }

        public static string SkipHealthChecks {
            get {
                return ResourceManager.GetString("SkipHealthChecks", resourceCulture);
            }
        }

        public static string SkipKeyCloakIPAddressesLabel {
            get {
                return ResourceManager.GetString("SkipKeyCloakIPAddressesLabel", resourceCulture);
            }
        }

        public static string SkipLagChecks {
            get {
                return ResourceManager.GetString("SkipLagChecks", resourceCulture);
            }
        }

        public static string SkipMaximumActiveDatabasesChecks {
            get {
                return ResourceManager.GetString("SkipMaximumActiveDatabasesChecks", resourceCulture);
            }
        }
        
        public static string SkipMoveSuppressionChecks {
            get {
                return ResourceManager.GetString("SkipMoveSuppressionChecks", resourceCulture);
            }
        }
        
        public static string SkipO365ErrorinUNAssign {
            get {
                return ResourceManager.GetString("SkipO365ErrorinUNAssign", resourceCulture);
            }
        }
        
        public static string SkippedJobExists {
            get {
                return ResourceManager.GetString("SkippedJobExists", resourceCulture);
            }
        }
        
        public static string Skype4BAccounts {
            get {
                return ResourceManager.GetString("Skype4BAccounts", resourceCulture);
            }
        }

        public static string SM000000 {
            get {
                return ResourceManager.GetString("SM000000", resourceCulture);
            }
        }

        public static string SM00019 {
            get {
                return ResourceManager.GetString("SM00019", resourceCulture);
            }
        }

        public static string SM00020 {
            get {
                return ResourceManager.GetString("SM00020", resourceCulture);
            }
        }

        public static string SM0091 {
            get {
                return ResourceManager.GetString("SM0091", resourceCulture);
            }
        }

        public static string SM0093 {
            get {
                return ResourceManager.GetString("SM0093", resourceCulture);
            }
        }

        public static string SM0096 {
            get {
                return ResourceManager.GetString("SM0096", resourceCulture);
            }
        }

        public static string SM0098 {
            get {
                return ResourceManager.GetString("SM0098", resourceCulture);
            }
        }

        public static string SM0101 {
            get {
                return ResourceManager.GetString("SM0101", resourceCulture);
            }
        }

        public static string SM0102 {
            get {
                return ResourceManager.GetString("SM0102", resourceCulture);
            }
        }

        public static string SM0103 {
            get {
                return ResourceManager.GetString("SM0103", resourceCulture);
            }
        }

        public static string SM0104 {
            get {
                return ResourceManager.GetString("SM0104", resourceCulture);
            }
        }

        public static string SM0105 {
            get {
                return ResourceManager.GetString("SM0105", resourceCulture);
            }
        }

        public static string SM014 {
            get {
                return ResourceManager.GetString("SM014", resourceCulture);
            }
        }

        public static string SM015 {
            get {
                return ResourceManager.GetString("SM015", resourceCulture);
            }
        }

        public static string SM017 {
            get {
                return ResourceManager.GetString("SM017", resourceCulture);
            }
        }

        public static string SM021 {
            get {
                return ResourceManager.GetString("SM021", resourceCulture);
            }
        }

        public static string SM023 {
            get {
                return ResourceManager.GetString("SM023", resourceCulture);
            }
        }

        public static string SM024 {
            get {
                return ResourceManager.GetString("SM024", resourceCulture);
            }
        }

        public static string SM025 {
            get {
                return ResourceManager.GetString("SM025", resourceCulture);
            }
        }

        public static string SM029 {
            get {
                return ResourceManager.GetString("SM029", resourceCulture);
            }
        }

        public static string SM033 {
            get {
                return ResourceManager.GetString("SM033", resourceCulture);
            }
        }

        public static string SM035 {
            get {
                return ResourceManager.GetString("SM035", resourceCulture);
            }
        }

        public static string SM038 {
            get {
                return ResourceManager.GetString("SM038", resourceCulture);
            }
        }

        public static string SM039 {
            get {
                return ResourceManager.GetString("SM039", resourceCulture);
            }
        }

        public static string SM042 {
            get {
                return ResourceManager.GetString("SM042", resourceCulture);
            }
        }

        public static string SM044 {
            get {
                return ResourceManager.GetString("SM044", resourceCulture);
            }
        }

        public static string SM051 {
            get {
                return ResourceManager.GetString("SM051", resourceCulture);
            }
        }

        public static string SM055 {
            get {
                return ResourceManager.GetString("SM055", resourceCulture);
            }
        }

        public static string SM056 {
            get {
                return ResourceManager.GetString("SM056", resourceCulture);
            }
        }

        public static string SM058 {
            get {
                return ResourceManager.GetString("SM058", resourceCulture);
            }
        }
    }
}
