namespace Resources {
    using System;
    
    
    public partial class Content {
        
        public static string EnableDomainTransferLock {
            get {
                return ResourceManager.GetString("EnableDomainTransferLock", resourceCulture);
            }
        }
        
        public static string EnableEmailVerificationForCustomer {
            get {
                return ResourceManager.GetString("EnableEmailVerificationForCustomer", resourceCulture);
            }
        }
        
        public static string EnableExpiry {
            get {
                return ResourceManager.GetString("EnableExpiry", resourceCulture);
            }
        }
        
        public static string EnableInPlaceHold {
            get {
                return ResourceManager.GetString("EnableInPlaceHold", resourceCulture);
            }
        }
        
        public static string enableInPlaceHoldMBox {
            get {
                return ResourceManager.GetString("enableInPlaceHoldMBox", resourceCulture);
            }
        }
        
        public static string EnableJournaling {
            get {
                return ResourceManager.GetString("EnableJournaling", resourceCulture);
            }
        }
        
        public static string EnableLH4AllMBox {
            get {
                return ResourceManager.GetString("EnableLH4AllMBox", resourceCulture);
            }
        }
        
        public static string enableLoginUsingMSAccount {
            get {
                return ResourceManager.GetString("enableLoginUsingMSAccount", resourceCulture);
            }
        }
        
        public static string EnableMailContact {
            get {
                return ResourceManager.GetString("EnableMailContact", resourceCulture);
            }
        }
        
        public static string EnableO365Service {
            get {
                return ResourceManager.GetString("EnableO365Service", resourceCulture);
            }
        }
        
        public static string EnableO3665ServiceError {
            get {
                return ResourceManager.GetString("EnableO3665ServiceError", resourceCulture);
            }
        }
        
        public static string EnableOfflineAccess {
            get {
                return ResourceManager.GetString("EnableOfflineAccess", resourceCulture);
            }
        }
        
        public static string EnableReplayLag {
            get {
                return ResourceManager.GetString("EnableReplayLag", resourceCulture);
            }
        }
        
        public static string EnableRequiredAuthDL {
            get {
                return ResourceManager.GetString("EnableRequiredAuthDL", resourceCulture);
            }
        }
        
        public static string EnableResellerSignup {
            get {
                return ResourceManager.GetString("EnableResellerSignup", resourceCulture);
            }
        }
        
        public static string EnableRoom {
            get {
                return ResourceManager.GetString("EnableRoom", resourceCulture);
            }
        }
        
        public static string EnableSkipExOrg {
            get {
                return ResourceManager.GetString("EnableSkipExOrg", resourceCulture);
            }
        }
        
        public static string EnableSPAMFilterArchive {
            get {
                return ResourceManager.GetString("EnableSPAMFilterArchive", resourceCulture);
            }
        }
        
        public static string EnableSSL {
            get {
                return ResourceManager.GetString("EnableSSL", resourceCulture);
            }
        }
        
        public static string EnableVoiceMailPolicy {
            get {
                return ResourceManager.GetString("EnableVoiceMailPolicy", resourceCulture);
            }
        }
        
        public static string EnableWFHInRDSOrg {
            get {
                return ResourceManager.GetString("EnableWFHInRDSOrg", resourceCulture);
            }
        }
        
        public static string EncryptionKey {
            get {
                return ResourceManager.GetString("EncryptionKey", resourceCulture);
            }
        }
        
        public static string encryptWorkfolders {
            get {
                return ResourceManager.GetString("encryptWorkfolders", resourceCulture);
            }
        }
        
        public static string End {
            get {
                return ResourceManager.GetString("End", resourceCulture);
            }
        }
        
        public static string EndADUsers {
            get {
                return ResourceManager.GetString("EndADUsers", resourceCulture);
            }
        }
        
        public static string EnDisableArchiveDomainSPAMExperts {
            get {
                return ResourceManager.GetString("EnDisableArchiveDomainSPAMExperts", resourceCulture);
            }
        }
        
        public static string EndOf {
            get {
                return ResourceManager.GetString("EndOf", resourceCulture);
            }
        }
        
        public static string EndpointBatches {
            get {
                return ResourceManager.GetString("EndpointBatches", resourceCulture);
            }
        }
        
        public static string EndpointDetails {
            get {
                return ResourceManager.GetString("EndpointDetails", resourceCulture);
            }
        }
        
        public static string EndTimeUTC {
            get {
                return ResourceManager.GetString("EndTimeUTC", resourceCulture);
            }
        }
        
        public static string EndUser {
            get {
                return ResourceManager.GetString("EndUser", resourceCulture);
            }
        }
        
        public static string EnforceAccountLockoutPolicy {
            get {
                return ResourceManager.GetString("EnforceAccountLockoutPolicy", resourceCulture);
            }
        }
        
        public static string EnforceMaximumPasswordAge {
            get {
                return ResourceManager.GetString("EnforceMaximumPasswordAge", resourceCulture);
            }
        }
        
        public static string EnforceMinimumPasswordAge {
            get {
                return ResourceManager.GetString("EnforceMinimumPasswordAge", resourceCulture);
            }
        }
        
        public static string Enforceminimumpasswordlength {
            get {
                return ResourceManager.GetString("Enforceminimumpasswordlength", resourceCulture);
            }
        }
        
        public static string EnforcePasswordHistory {
            get {
                return ResourceManager.GetString("EnforcePasswordHistory", resourceCulture);
            }
        }
        
        public static string Enrollment {
            get {
                return ResourceManager.GetString("Enrollment", resourceCulture);
            }
        }
        
        public static string EnrollmentNote {
            get {
                return ResourceManager.GetString("EnrollmentNote", resourceCulture);
            }
        }
        
        public static string EnrollmentOptions {
            get {
                return ResourceManager.GetString("EnrollmentOptions", resourceCulture);
            }
        }
        
        public static string EnterCode {
            get {
                return ResourceManager.GetString("EnterCode", resourceCulture);
            }
        }
        
        public static string EnterCommaDomainNames {
            get {
                return ResourceManager.GetString("EnterCommaDomainNames", resourceCulture);
            }
        }
        
        public static string EnterCommaSeperatedEmailAddresses {
            get {
                return ResourceManager.GetString("EnterCommaSeperatedEmailAddresses", resourceCulture);
            }
        }
        
        public static string EnterFullURL {
            get {
                return ResourceManager.GetString("EnterFullURL", resourceCulture);
            }
        }
        
        public static string EnterGateway {
            get {
                return ResourceManager.GetString("EnterGateway", resourceCulture);
            }
        }
        
        public static string EnterMobile {
            get {
                return ResourceManager.GetString("EnterMobile", resourceCulture);
            }
        }
        
        public static string enterPBXPass {
            get {
                return ResourceManager.GetString("enterPBXPass", resourceCulture);
            }
        }
        
        public static string EnterReply {
            get {
                return ResourceManager.GetString("EnterReply", resourceCulture);
            }
        }
        
        public static string EnterSubject {
            get {
                return ResourceManager.GetString("EnterSubject", resourceCulture);
            }
        }
        
        public static string EnterVerificationNo {
            get {
                return ResourceManager.GetString("EnterVerificationNo", resourceCulture);
            }
        }
        
        public static string Environment {
            get {
                return ResourceManager.GetString("Environment", resourceCulture);
            }
        }
        
        public static string EPG {
            get {
                return ResourceManager.GetString("EPG", resourceCulture);
            }
        }
        
        public static string EPT0010011 {
            get {
                return ResourceManager.GetString("EPT0010011", resourceCulture);
            }
        }
        
        public static string EquipmentMailBoxes {
            get {
                return ResourceManager.GetString("EquipmentMailBoxes", resourceCulture);
            }
        }
        
        public static string ERPPrice {
            get {
                return ResourceManager.GetString("ERPPrice", resourceCulture);
            }
        }
        
        public static string Err012 {
            get {
                return ResourceManager.GetString("Err012", resourceCulture);
            }
        }
        
        public static string Err013 {
            get {
                return ResourceManager.GetString("Err013", resourceCulture);
            }
        }
        
        public static string Err014 {
            get {
                return ResourceManager.GetString("Err014", resourceCulture);
            }
        }
        
        public static string Err015 {
            get {
                return ResourceManager.GetString("Err015", resourceCulture);
            }
        }
        
        public static string Err016 {
            get {
                return ResourceManager.GetString("Err016", resourceCulture);
            }
        }
        
        public static string Err017 {
            get {
                return ResourceManager.GetString("Err017", resourceCulture);
            }
        }
        
        public static string Err018 {
            get {
                return ResourceManager.GetString("Err018", resourceCulture);
            }
        }
        
        public static string Err019 {
            get {
                return ResourceManager.GetString("Err019", resourceCulture);
            }
        }
        
        public static string Err090 {
            get {
                return ResourceManager.GetString("Err090", resourceCulture);
            }
        }
        
        public static string Err123 {
            get {
                return ResourceManager.GetString("Err123", resourceCulture);
            }
        }
        
        public static string Err124 {
            get {
                return ResourceManager.GetString("Err124", resourceCulture);
            }
        }
        
        public static string Error2FA {
            get {
                return ResourceManager.GetString("Error2FA", resourceCulture);
            }
        }
        
        public static string Error2FAAuth {
            get {
                return ResourceManager.GetString("Error2FAAuth", resourceCulture);
            }
        }
        
        public static string ErrorExchangeSyncDatabase {
            get {
                return ResourceManager.GetString("ErrorExchangeSyncDatabase", resourceCulture);
            }
        }
        
        public static string ErrorGettingSIPDomains {
            get {
                return ResourceManager.GetString("ErrorGettingSIPDomains", resourceCulture);
            }
        }
        
        public static string ErrorInAddingSyncJob {
            get {
                return ResourceManager.GetString("ErrorInAddingSyncJob", resourceCulture);
            }
        }
        
        public static string ErrorInJobAdd {
            get {
                return ResourceManager.GetString("ErrorInJobAdd", resourceCulture);
            }
        }
        
        public static string ErrorInO365MbxDataRead {
            get {
                return ResourceManager.GetString("ErrorInO365MbxDataRead", resourceCulture);
            }
        }
        
        public static string ErrorInO365S4BDataRead {
            get {
                return ResourceManager.GetString("ErrorInO365S4BDataRead", resourceCulture);
            }
        }
        
        public static string ErrorInO365ServicePlanConfig {
            get {
                return ResourceManager.GetString("ErrorInO365ServicePlanConfig", resourceCulture);
            }
        }
        
        public static string errorInReadingPleskServer {
            get {
                return ResourceManager.GetString("errorInReadingPleskServer", resourceCulture);
            }
        }
        
        public static string ErrorInSecretKeyEmail {
            get {
                return ResourceManager.GetString("ErrorInSecretKeyEmail", resourceCulture);
            }
        }
        
        public static string ErrorInSecretKeySMS {
            get {
                return ResourceManager.GetString("ErrorInSecretKeySMS", resourceCulture);
            }
        }
        
        public static string ErrorMessageLogs {
            get {
                return ResourceManager.GetString("ErrorMessageLogs", resourceCulture);
            }
        }
        
        public static string ErrorSendingEmail {
            get {
                return ResourceManager.GetString("ErrorSendingEmail", resourceCulture);
            }
        }
        
        public static string ErrorSendingPIN {
            get {
                return ResourceManager.GetString("ErrorSendingPIN", resourceCulture);
            }
        }
        
        public static string ErrorUnAssigningNumberBridge {
            get {
                return ResourceManager.GetString("ErrorUnAssigningNumberBridge", resourceCulture);
            }
        }
        
        public static string ErrorWhileBulkJobAdding {
            get {
                return ResourceManager.GetString("ErrorWhileBulkJobAdding", resourceCulture);
            }
        }
        
        public static string EstimateBill {
            get {
                return ResourceManager.GetString("EstimateBill", resourceCulture);
            }
        }
        
        public static string EUHQ {
            get {
                return ResourceManager.GetString("EUHQ", resourceCulture);
            }
        }
        
        public static string EVEnabled {
            get {
                return ResourceManager.GetString("EVEnabled", resourceCulture);
            }
        }
        
        public static string EventId {
            get {
                return ResourceManager.GetString("EventId", resourceCulture);
            }
        }
        
        public static string EventLog {
            get {
                return ResourceManager.GetString("EventLog", resourceCulture);
            }
        }
        
        public static string EventLogs {
            get {
                return ResourceManager.GetString("EventLogs", resourceCulture);
            }
        }
        
        public static string Events {
            get {
                return ResourceManager.GetString("Events", resourceCulture);
            }
        }
        
        public static string PelnobexVanDe {
            get {
                return ResourceManager.GetString("PelnobexVanDe", resourceCulture);
            }
        }
        
        public static string EWSAccessAllowed {
            get {
                return ResourceManager.GetString("EWSAccessAllowed", resourceCulture);
            }
        }
        
        public static string Ex001 {
            get {
                return ResourceManager.GetString("Ex001", resourceCulture);
            }
        }
        
        public static string EX0010 {
            get {
                return ResourceManager.GetString("EX0010", resourceCulture);
            }
        }
        
        public static string Ex00123 {
            get {
                return ResourceManager.GetString("Ex00123", resourceCulture);
            }
        }
        
        public static string Ex0023 {
            get {
                return ResourceManager.GetString("Ex0023", resourceCulture);
            }
        }
        
        public static string Ex0235 {
            get {
                return ResourceManager.GetString("Ex0235", resourceCulture);
            }
        }
        
        public static string EX0909 {
            get {
                return ResourceManager.GetString("EX0909", resourceCulture);
            }
        }
        
        public static string Ex101 {
            get {
                return ResourceManager.GetString("Ex101", resourceCulture);
            }
        }
        
        public static string EX85690 {
            get {
                return ResourceManager.GetString("EX85690", resourceCulture);
            }
        }
        
        public static string Ex909 {
            get {
                return ResourceManager.GetString("Ex909", resourceCulture);
            }
        }
        
        public static string ExactURL {
            get {
                return ResourceManager.GetString("ExactURL", resourceCulture);
            }
        }
        
        public static string ExcelNotMatchesWithExportedFile {
            get {
                return ResourceManager.GetString("ExcelNotMatchesWithExportedFile", resourceCulture);
            }
        }
        
        public static string ExceptIf {
            get {
                return ResourceManager.GetString("ExceptIf", resourceCulture);
            }
        }
        
        public static string ExceptIfRecipientIs {
            get {
                return ResourceManager.GetString("ExceptIfRecipientIs", resourceCulture);
            }
        }
        
        public static string ExceptIfRecipientIsMemberOf {
            get {
                return ResourceManager.GetString("ExceptIfRecipientIsMemberOf", resourceCulture);
            }
        }
        
        public static string ExceptIfSender {
            get {
                return ResourceManager.GetString("ExceptIfSender", resourceCulture);
            }
        }
        
        public static string ExceptIfSenderIsMemberOf {
            get {
                return ResourceManager.GetString("ExceptIfSenderIsMemberOf", resourceCulture);
            }
        }
        
        public static string ExceptIfSubjectBodyWordsLength128 {
            get {
                return ResourceManager.GetString("ExceptIfSubjectBodyWordsLength128", resourceCulture);
            }
        }
        
        public static string Exch0001 {
            get {
                return ResourceManager.GetString("Exch0001", resourceCulture);
            }
        }
        
        public static string Exch0002 {
            get {
                return ResourceManager.GetString("Exch0002", resourceCulture);
            }
        }
        
        public static string Exch0003 {
            get {
                return ResourceManager.GetString("Exch0003", resourceCulture);
            }
        }
        
        public static string Exch0004 {
            get {
                return ResourceManager.GetString("Exch0004", resourceCulture);
            }
        }
        
        public static string Exch0005 {
            get {
                return ResourceManager.GetString("Exch0005", resourceCulture);
            }
        }
        
        public static string Exch0006 {
            get {
                return ResourceManager.GetString("Exch0006", resourceCulture);
            }
        }
        
        public static string Exch0007 {
            get {
                return ResourceManager.GetString("Exch0007", resourceCulture);
            }
        }
        
        public static string Exch0008 {
            get {
                return ResourceManager.GetString("Exch0008", resourceCulture);
            }
        }
        
        public static string Exch0009 {
            get {
                return ResourceManager.GetString("Exch0009", resourceCulture);
            }
        }
        
        public static string Exch00090 {
            get {
                return ResourceManager.GetString("Exch00090", resourceCulture);
            }
        }
        
        public static string Exch00091 {
            get {
                return ResourceManager.GetString("Exch00091", resourceCulture);
            }
        }
        
        public static string Exch00092 {
            get {
                return ResourceManager.GetString("Exch00092", resourceCulture);
            }
        }
        
        public static string Exch00093 {
            get {
                return ResourceManager.GetString("Exch00093", resourceCulture);
            }
        }
        
        public static string Exch00094 {
            get {
                return ResourceManager.GetString("Exch00094", resourceCulture);
            }
        }
        
        public static string Exch00095 {
            get {
                return ResourceManager.GetString("Exch00095", resourceCulture);
            }
        }
        
        public static string Exch00096 {
            get {
                return ResourceManager.GetString("Exch00096", resourceCulture);
            }
        }
        
        public static string Exch00097 {
            get {
                return ResourceManager.GetString("Exch00097", resourceCulture);
            }
        }
        
        public static string Exch00098 {
            get {
                return ResourceManager.GetString("Exch00098", resourceCulture);
            }
        }
        
        public static string Exch00099 {
            get {
                return ResourceManager.GetString("Exch00099", resourceCulture);
            }
        }
        
        public static string Exch001 {
            get {
                return ResourceManager.GetString("Exch001", resourceCulture);
            }
        }
        
        public static string Exch0010 {
            get {
                return ResourceManager.GetString("Exch0010", resourceCulture);
            }
        }
        
        public static string Exch00100 {
            get {
                return ResourceManager.GetString("Exch00100", resourceCulture);
            }
        }
        
        public static string Exch00101 {
            get {
                return ResourceManager.GetString("Exch00101", resourceCulture);
            }
        }
        
        public static string Exch0011 {
            get {
                return ResourceManager.GetString("Exch0011", resourceCulture);
            }
        }
        
        public static string Exch0012 {
            get {
                return ResourceManager.GetString("Exch0012", resourceCulture);
            }
        }
        
        public static string Exch0013 {
            get {
                return ResourceManager.GetString("Exch0013", resourceCulture);
            }
        }
        
        public static string Exch0014 {
            get {
                return ResourceManager.GetString("Exch0014", resourceCulture);
            }
        }
        
        public static string Exch0015 {
            get {
                return ResourceManager.GetString("Exch0015", resourceCulture);
            }
        }
        
        public static string Exch00151 {
            get {
                return ResourceManager.GetString("Exch00151", resourceCulture);
            }
        }
        
        public static string Exch00152 {
            get {
                return ResourceManager.GetString("Exch00152", resourceCulture);
            }
        }
        
        public static string Exch00153 {
            get {
                return ResourceManager.GetString("Exch00153", resourceCulture);
            }
        }
        
        public static string Exch00154 {
            get {
                return ResourceManager.GetString("Exch00154", resourceCulture);
            }
        }
        
        public static string Exch00155 {
            get {
                return ResourceManager.GetString("Exch00155", resourceCulture);
            }
        }
        
        public static string Exch00156 {
            get {
                return ResourceManager.GetString("Exch00156", resourceCulture);
            }
        }
        
        public static string Exch00157 {
            get {
                return ResourceManager.GetString("Exch00157", resourceCulture);
            }
        }
        
        public static string Exch00158 {
            get {
                return ResourceManager.GetString("Exch00158", resourceCulture);
            }
        }
        
        public static string Exch0016 {
            get {
                return ResourceManager.GetString("Exch0016", resourceCulture);
            }
        }
        
        public static string Exch0017 {
            get {
                return ResourceManager.GetString("Exch0017", resourceCulture);
            }
        }
        
        public static string Exch0018 {
            get {
                return ResourceManager.GetString("Exch0018", resourceCulture);
            }
        }
        
        public static string Exch0019 {
            get {
                return ResourceManager.GetString("Exch0019", resourceCulture);
            }
        }
        
        public static string Exch002 {
            get {
                return ResourceManager.GetString("Exch002", resourceCulture);
            }
        }
        
        public static string Exch0020 {
            get {
                return ResourceManager.GetString("Exch0020", resourceCulture);
            }
        }
        
        public static string Exch0021 {
            get {
                return ResourceManager.GetString("Exch0021", resourceCulture);
            }
        }
        
        public static string Exch0022 {
            get {
                return ResourceManager.GetString("Exch0022", resourceCulture);
            }
        }
        
        public static string Exch0023 {
            get {
                return ResourceManager.GetString("Exch0023", resourceCulture);
            }
        }
        
        public static string Exch0024 {
            get {
                return ResourceManager.GetString("Exch0024", resourceCulture);
            }
        }
        
        public static string Exch0025 {
            get {
                return ResourceManager.GetString("Exch0025", resourceCulture);
            }
        }
        
        public static string Exch0026 {
            get {
                return ResourceManager.GetString("Exch0026", resourceCulture);
            }
        }
        
        public static string Exch003 {
            get {
                return ResourceManager.GetString("Exch003", resourceCulture);
            }
        }
        
        public static string Exch0036 {
            get {
                return ResourceManager.GetString("Exch0036", resourceCulture);
            }
        }
        
        public static string Exch0039 {
            get {
                return ResourceManager.GetString("Exch0039", resourceCulture);
            }
        }
        
        public static string Exch004 {
            get {
                return ResourceManager.GetString("Exch004", resourceCulture);
            }
        }
        
        public static string Exch005 {
            get {
                return ResourceManager.GetString("Exch005", resourceCulture);
            }
        }
        
        public static string Exch005689 {
            get {
                return ResourceManager.GetString("Exch005689", resourceCulture);
            }
        }
        
        public static string Exch006 {
            get {
                return ResourceManager.GetString("Exch006", resourceCulture);
            }
        }
        
        public static string Exch007 {
            get {
                return ResourceManager.GetString("Exch007", resourceCulture);
            }
        }
        
        public static string Exch008 {
            get {
                return ResourceManager.GetString("Exch008", resourceCulture);
            }
        }
        
        public static string Exch00890 {
            get {
                return ResourceManager.GetString("Exch00890", resourceCulture);
            }
        }
        
        public static string Exch00891 {
            get {
                return ResourceManager.GetString("Exch00891", resourceCulture);
            }
        }
        
        public static string Exch00892 {
            get {
                return ResourceManager.GetString("Exch00892", resourceCulture);
            }
        }
        
        public static string Exch00893 {
            get {
                return ResourceManager.GetString("Exch00893", resourceCulture);
            }
        }
        
        public static string Exch009 {
            get {
                return ResourceManager.GetString("Exch009", resourceCulture);
            }
        }
        
        public static string Exch0090 {
            get {
                return ResourceManager.GetString("Exch0090", resourceCulture);
            }
        }
        
        public static string Exch00901 {
            get {
                return ResourceManager.GetString("Exch00901", resourceCulture);
            }
        }
        
        public static string Exch009012 {
            get {
                return ResourceManager.GetString("Exch009012", resourceCulture);
            }
        }
        
        public static string Exch00902 {
            get {
                return ResourceManager.GetString("Exch00902", resourceCulture);
            }
        }
        
        public static string Exch00906 {
            get {
                return ResourceManager.GetString("Exch00906", resourceCulture);
            }
        }
        
        public static string Exch00908 {
            get {
                return ResourceManager.GetString("Exch00908", resourceCulture);
            }
        }
        
        public static string Exch00909 {
            get {
                return ResourceManager.GetString("Exch00909", resourceCulture);
            }
        }
        
        public static string Exch0091 {
            get {
                return ResourceManager.GetString("Exch0091", resourceCulture);
            }
        }
        
        public static string Exch00910 {
            get {
                return ResourceManager.GetString("Exch00910", resourceCulture);
            }
        }
        
        public static string Exch00911 {
            get {
                return ResourceManager.GetString("Exch00911", resourceCulture);
            }
        }
        
        public static string Exch00912 {
            get {
                return ResourceManager.GetString("Exch00912", resourceCulture);
            }
        }
        
        public static string Exch00913 {
            get {
                return ResourceManager.GetString("Exch00913", resourceCulture);
            }
        }
        
        public static string Exch00914 {
            get {
                return ResourceManager.GetString("Exch00914", resourceCulture);
            }
        }
        
        public static string Exch00915 {
            get {
                return ResourceManager.GetString("Exch00915", resourceCulture);
            }
        }
        
        public static string Exch00916 {
            get {
                return ResourceManager.GetString("Exch00916", resourceCulture);
            }
        }
        
        public static string Exch00917 {
            get {
                return ResourceManager.GetString("Exch00917", resourceCulture);
            }
        }
        
        public static string Exch0092 {
            get {
                return ResourceManager.GetString("Exch0092", resourceCulture);
            }
        }
        
        public static string Exch00923 {
            get {
                return ResourceManager.GetString("Exch00923", resourceCulture);
            }
        }
        
        public static string Exch0093 {
            get {
                return ResourceManager.GetString("Exch0093", resourceCulture);
            }
        }
        
        public static string Exch0094 {
            get {
                return ResourceManager.GetString("Exch0094", resourceCulture);
            }
        }
        
        public static string Exch00941 {
            get {
                return ResourceManager.GetString("Exch00941", resourceCulture);
            }
        }
        
        public static string Exch0098 {
            get {
                return ResourceManager.GetString("Exch0098", resourceCulture);
            }
        }
        
        public static string Exch0099 {
            get {
                return ResourceManager.GetString("Exch0099", resourceCulture);
            }
        }
        
        public static string Exch010 {
            get {
                return ResourceManager.GetString("Exch010", resourceCulture);
            }
        }
        
        public static string Exch0101 {
            get {
                return ResourceManager.GetString("Exch0101", resourceCulture);
            }
        }
        
        public static string Exch011 {
            get {
                return ResourceManager.GetString("Exch011", resourceCulture);
            }
        }
        
        public static string Exch012 {
            get {
                return ResourceManager.GetString("Exch012", resourceCulture);
            }
        }
        
        public static string Exch013 {
            get {
                return ResourceManager.GetString("Exch013", resourceCulture);
            }
        }
        
        public static string Exch014 {
            get {
                return ResourceManager.GetString("Exch014", resourceCulture);
            }
        }
        
        public static string Exch015 {
            get {
                return ResourceManager.GetString("Exch015", resourceCulture);
            }
        }
        
        public static string Exch025 {
            get {
                return ResourceManager.GetString("Exch025", resourceCulture);
            }
        }
        
        public static string Exch026 {
            get {
                return ResourceManager.GetString("Exch026", resourceCulture);
            }
        }
        
        public static string Exch027 {
            get {
                return ResourceManager.GetString("Exch027", resourceCulture);
            }
        }
        
        public static string Exch028 {
            get {
                return ResourceManager.GetString("Exch028", resourceCulture);
            }
        }
        
        public static string EXCH037 {
            get {
                return ResourceManager.GetString("EXCH037", resourceCulture);
            }
        }
        
        public static string EXCH038 {
            get {
                return ResourceManager.GetString("EXCH038", resourceCulture);
            }
        }
        
        public static string EXCH039 {
            get {
                return ResourceManager.GetString("EXCH039", resourceCulture);
            }
        }
        
        public static string EXCH040 {
            get {
                return ResourceManager.GetString("EXCH040", resourceCulture);
            }
        }
        
        public static string EXCH041 {
            get {
                return ResourceManager.GetString("EXCH041", resourceCulture);
            }
        }
        
        public static string EXCH042 {
            get {
                return ResourceManager.GetString("EXCH042", resourceCulture);
            }
        }
        
        public static string EXCH043 {
            get {
                return ResourceManager.GetString("EXCH043", resourceCulture);
            }
        }
        
        public static string Exch044 {
            get {
                return ResourceManager.GetString("Exch044", resourceCulture);
            }
        }
        
        public static string Exch045 {
            get {
                return ResourceManager.GetString("Exch045", resourceCulture);
            }
        }
        
        public static string Exch046 {
            get {
                return ResourceManager.GetString("Exch046", resourceCulture);
            }
        }
        
        public static string Exch047 {
            get {
                return ResourceManager.GetString("Exch047", resourceCulture);
            }
        }
        
        public static string Exch048 {
            get {
                return ResourceManager.GetString("Exch048", resourceCulture);
            }
        }
        
        public static string Exch049 {
            get {
                return ResourceManager.GetString("Exch049", resourceCulture);
            }
        }
        
        public static string Exch050 {
            get {
                return ResourceManager.GetString("Exch050", resourceCulture);
            }
        }
        
        public static string Exch051 {
            get {
                return ResourceManager.GetString("Exch051", resourceCulture);
            }
        }
        
        public static string Exch052 {
            get {
                return ResourceManager.GetString("Exch052", resourceCulture);
            }
        }
        
        public static string Exch053 {
            get {
                return ResourceManager.GetString("Exch053", resourceCulture);
            }
        }
        
        public static string Exch054 {
            get {
                return ResourceManager.GetString("Exch054", resourceCulture);
            }
        }
        
        public static string Exch055 {
            get {
                return ResourceManager.GetString("Exch055", resourceCulture);
            }
        }
        
        public static string Exch056 {
            get {
                return ResourceManager.GetString("Exch056", resourceCulture);
            }
        }
        
        public static string Exch057 {
            get {
                return ResourceManager.GetString("Exch057", resourceCulture);
            }
        }
        
        public static string Exch058 {
            get {
                return ResourceManager.GetString("Exch058", resourceCulture);
            }
        }
        
        public static string Exch059 {
            get {
                return ResourceManager.GetString("Exch059", resourceCulture);
            }
        }
        
        public static string Exch070 {
            get {
                return ResourceManager.GetString("Exch070", resourceCulture);
            }
        }
        
        public static string Exch071 {
            get {
                return ResourceManager.GetString("Exch071", resourceCulture);
            }
        }
        
        public static string Exch0901 {
            get {
                return ResourceManager.GetString("Exch0901", resourceCulture);
            }
        }
        
        public static string Exch0902 {
            get {
                return ResourceManager.GetString("Exch0902", resourceCulture);
            }
        }
        
        public static string Exch0903 {
            get {
                return ResourceManager.GetString("Exch0903", resourceCulture);
            }
        }
        
        public static string Exch09090 {
            get {
                return ResourceManager.GetString("Exch09090", resourceCulture);
            }
        }
        
        public static string Exch098 {
            get {
                return ResourceManager.GetString("Exch098", resourceCulture);
            }
        }
        
        public static string Exch099 {
            get {
                return ResourceManager.GetString("Exch099", resourceCulture);
            }
        }
        
        public static string Exch370 {
            get {
                return ResourceManager.GetString("Exch370", resourceCulture);
            }
        }
        
        public static string Exch371 {
            get {
                return ResourceManager.GetString("Exch371", resourceCulture);
            }
        }
        
        public static string Exch372 {
            get {
                return ResourceManager.GetString("Exch372", resourceCulture);
            }
        }
        
        public static string Exch45646 {
            get {
                return ResourceManager.GetString("Exch45646", resourceCulture);
            }
        }
        
        public static string Exch600 {
            get {
                return ResourceManager.GetString("Exch600", resourceCulture);
            }
        }
        
        public static string Exch601 {
            get {
                return ResourceManager.GetString("Exch601", resourceCulture);
            }
        }
        
        public static string Exch602 {
            get {
                return ResourceManager.GetString("Exch602", resourceCulture);
            }
        }
        
        public static string Exch603 {
            get {
                return ResourceManager.GetString("Exch603", resourceCulture);
            }
        }
        
        public static string Exch604 {
            get {
                return ResourceManager.GetString("Exch604", resourceCulture);
            }
        }
        
        public static string Exch605 {
            get {
                return ResourceManager.GetString("Exch605", resourceCulture);
            }
        }
        
        public static string Exch606 {
            get {
                return ResourceManager.GetString("Exch606", resourceCulture);
            }
        }
        
        public static string Exch607 {
            get {
                return ResourceManager.GetString("Exch607", resourceCulture);
            }
        }
        
        public static string Exch805 {
            get {
                return ResourceManager.GetString("Exch805", resourceCulture);
            }
        }
        
        public static string Exch806 {
            get {
                return ResourceManager.GetString("Exch806", resourceCulture);
            }
        }
        
        public static string Exch921 {
            get {
                return ResourceManager.GetString("Exch921", resourceCulture);
            }
        }
        
        public static string Exch922 {
            get {
                return ResourceManager.GetString("Exch922", resourceCulture);
            }
        }
        
        public static string Exch923 {
            get {
                return ResourceManager.GetString("Exch923", resourceCulture);
            }
        }
        
        public static string Exch924 {
            get {
                return ResourceManager.GetString("Exch924", resourceCulture);
            }
        }
        
        public static string Exch925 {
            get {
                return ResourceManager.GetString("Exch925", resourceCulture);
            }
        }
        
        public static string Exch926 {
            get {
                return ResourceManager.GetString("Exch926", resourceCulture);
            }
        }
        
        public static string Exch927 {
            get {
                return ResourceManager.GetString("Exch927", resourceCulture);
            }
        }
        
        public static string Exch928 {
            get {
                return ResourceManager.GetString("Exch928", resourceCulture);
            }
        }
    }
}
