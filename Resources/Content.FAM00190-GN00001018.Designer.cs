namespace Resources {
    public partial class Content {
        
        public static string FAM00190 {
            get {
                return ResourceManager.GetString("FAM00190", resourceCulture);
            }
        }
        
        public static string FAM00191 {
            get {
                return ResourceManager.GetString("FAM00191", resourceCulture);
            }
        }
        
        public static string FAM00192 {
            get {
                return ResourceManager.GetString("FAM00192", resourceCulture);
            }
        }
        
        public static string FAM00193 {
            get {
                return ResourceManager.GetString("FAM00193", resourceCulture);
            }
        }
        
        public static string FAM00194 {
            get {
                return ResourceManager.GetString("FAM00194", resourceCulture);
            }
        }
        
        public static string FAM00195 {
            get {
                return ResourceManager.GetString("FAM00195", resourceCulture);
            }
        }
        
        public static string FAM00196 {
            get {
                return ResourceManager.GetString("FAM00196", resourceCulture);
            }
        }
        
        public static string FAM00197 {
            get {
                return ResourceManager.GetString("FAM00197", resourceCulture);
            }
        }
        
        public static string FAM00198 {
            get {
                return ResourceManager.GetString("FAM00198", resourceCulture);
            }
        }
        
        public static string FAM00199 {
            get {
                return ResourceManager.GetString("FAM00199", resourceCulture);
            }
        }
        
        public static string FAM0020 {
            get {
                return ResourceManager.GetString("FAM0020", resourceCulture);
            }
        }
        
        public static string FAM00200 {
            get {
                return ResourceManager.GetString("FAM00200", resourceCulture);
            }
        }
        
        public static string FAM00201 {
            get {
                return ResourceManager.GetString("FAM00201", resourceCulture);
            }
        }
        
        public static string FAM00202 {
            get {
                return ResourceManager.GetString("FAM00202", resourceCulture);
            }
        }
        
        public static string FAM00203 {
            get {
                return ResourceManager.GetString("FAM00203", resourceCulture);
            }
        }
        
        public static string FAM00204 {
            get {
                return ResourceManager.GetString("FAM00204", resourceCulture);
            }
        }
        
        public static string FAM00205 {
            get {
                return ResourceManager.GetString("FAM00205", resourceCulture);
            }
        }
        
        public static string FAM00206 {
            get {
                return ResourceManager.GetString("FAM00206", resourceCulture);
            }
        }
        
        public static string FAM00207 {
            get {
                return ResourceManager.GetString("FAM00207", resourceCulture);
            }
        }
        
        public static string FAM00208 {
            get {
                return ResourceManager.GetString("FAM00208", resourceCulture);
            }
        }
        
        public static string FAM00209 {
            get {
                return ResourceManager.GetString("FAM00209", resourceCulture);
            }
        }
        
        public static string FAM0021 {
            get {
                return ResourceManager.GetString("FAM0021", resourceCulture);
            }
        }
        
        public static string FAM00210 {
            get {
                return ResourceManager.GetString("FAM00210", resourceCulture);
            }
        }
        
        public static string FAM00211 {
            get {
                return ResourceManager.GetString("FAM00211", resourceCulture);
            }
        }
        
        public static string FAM00212 {
            get {
                return ResourceManager.GetString("FAM00212", resourceCulture);
            }
        }
        
        public static string FAM00213 {
            get {
                return ResourceManager.GetString("FAM00213", resourceCulture);
            }
        }
        
        public static string FAM00214 {
            get {
                return ResourceManager.GetString("FAM00214", resourceCulture);
            }
        }
        
        public static string FAM00215 {
            get {
                return ResourceManager.GetString("FAM00215", resourceCulture);
            }
        }
        
        public static string FAM00216 {
            get {
                return ResourceManager.GetString("FAM00216", resourceCulture);
            }
        }
        
        public static string FAM00217 {
            get {
                return ResourceManager.GetString("FAM00217", resourceCulture);
            }
        }
        
        public static string FAM00218 {
            get {
                return ResourceManager.GetString("FAM00218", resourceCulture);
            }
        }
        
        public static string FAM00219 {
            get {
                return ResourceManager.GetString("FAM00219", resourceCulture);
            }
        }
        
        public static string FAM0022 {
            get {
                return ResourceManager.GetString("FAM0022", resourceCulture);
            }
        }
        
        public static string FAM00220 {
            get {
                return ResourceManager.GetString("FAM00220", resourceCulture);
            }
        }
        
        public static string FAM00221 {
            get {
                return ResourceManager.GetString("FAM00221", resourceCulture);
            }
        }
        
        public static string FAM00222 {
            get {
                return ResourceManager.GetString("FAM00222", resourceCulture);
            }
        }
        
        public static string FAM00223 {
            get {
                return ResourceManager.GetString("FAM00223", resourceCulture);
            }
        }
        
        public static string FAM00224 {
            get {
                return ResourceManager.GetString("FAM00224", resourceCulture);
            }
        }
        
        public static string FAM00225 {
            get {
                return ResourceManager.GetString("FAM00225", resourceCulture);
            }
        }
        
        public static string FAM00226 {
            get {
                return ResourceManager.GetString("FAM00226", resourceCulture);
            }
        }
        
        public static string FAM00227 {
            get {
                return ResourceManager.GetString("FAM00227", resourceCulture);
            }
        }
        
        public static string FAM00228 {
            get {
                return ResourceManager.GetString("FAM00228", resourceCulture);
            }
        }
        
        public static string FAM00229 {
            get {
                return ResourceManager.GetString("FAM00229", resourceCulture);
            }
        }
        
        public static string FAM0023 {
            get {
                return ResourceManager.GetString("FAM0023", resourceCulture);
            }
        }
        
        public static string FAM00230 {
            get {
                return ResourceManager.GetString("FAM00230", resourceCulture);
            }
        }
        
        public static string FAM00231 {
            get {
                return ResourceManager.GetString("FAM00231", resourceCulture);
            }
        }
        
        public static string FAM00232 {
            get {
                return ResourceManager.GetString("FAM00232", resourceCulture);
            }
        }
        
        public static string FAM00233 {
            get {
                return ResourceManager.GetString("FAM00233", resourceCulture);
            }
        }
        
        public static string FAM00234 {
            get {
                return ResourceManager.GetString("FAM00234", resourceCulture);
            }
        }
        
        public static string FAM00235 {
            get {
                return ResourceManager.GetString("FAM00235", resourceCulture);
            }
        }
        
        public static string FAM00236 {
            get {
                return ResourceManager.GetString("FAM00236", resourceCulture);
            }
        }
        
        public static string FAM00237 {
            get {
                return ResourceManager.GetString("FAM00237", resourceCulture);
            }
        }
        
        public static string FAM00238 {
            get {
                return ResourceManager.GetString("FAM00238", resourceCulture);
            }
        }
        
        public static string FAM00239 {
            get {
                return ResourceManager.GetString("FAM00239", resourceCulture);
            }
        }
        
        public static string FAM0024 {
            get {
                return ResourceManager.GetString("FAM0024", resourceCulture);
            }
        }
        
        public static string FAM00240 {
            get {
                return ResourceManager.GetString("FAM00240", resourceCulture);
            }
        }
        
        public static string FAM00241 {
            get {
                return ResourceManager.GetString("FAM00241", resourceCulture);
            }
        }
        
        public static string FAM00242 {
            get {
                return ResourceManager.GetString("FAM00242", resourceCulture);
            }
        }
        
        public static string FAM00243 {
            get {
                return ResourceManager.GetString("FAM00243", resourceCulture);
            }
        }
        
        public static string FAM00244 {
            get {
                return ResourceManager.GetString("FAM00244", resourceCulture);
            }
        }
        
        public static string FAM00245 {
            get {
                return ResourceManager.GetString("FAM00245", resourceCulture);
            }
        }
        
        public static string FAM00246 {
            get {
                return ResourceManager.GetString("FAM00246", resourceCulture);
            }
        }
        
        public static string FAM00247 {
            get {
                return ResourceManager.GetString("FAM00247", resourceCulture);
            }
        }
        
        public static string FAM00248 {
            get {
                return ResourceManager.GetString("FAM00248", resourceCulture);
            }
        }
        
        public static string FAM00249 {
            get {
                return ResourceManager.GetString("FAM00249", resourceCulture);
            }
        }
        
        public static string FAM0025 {
            get {
                return ResourceManager.GetString("FAM0025", resourceCulture);
            }
        }
        
        public static string FAM00250 {
            get {
                return ResourceManager.GetString("FAM00250", resourceCulture);
            }
        }
        
        public static string FAM00251 {
            get {
                return ResourceManager.GetString("FAM00251", resourceCulture);
            }
        }
        
        public static string FAM00252 {
            get {
                return ResourceManager.GetString("FAM00252", resourceCulture);
            }
        }
        
        public static string FAM00253 {
            get {
                return ResourceManager.GetString("FAM00253", resourceCulture);
            }
        }
        
        public static string FAM00254 {
            get {
                return ResourceManager.GetString("FAM00254", resourceCulture);
            }
        }
        
        public static string FAM0026 {
            get {
                return ResourceManager.GetString("FAM0026", resourceCulture);
            }
        }
        
        public static string FAM0027 {
            get {
                return ResourceManager.GetString("FAM0027", resourceCulture);
            }
        }
        
        public static string FAM0028 {
            get {
                return ResourceManager.GetString("FAM0028", resourceCulture);
            }
        }
        
        public static string FAM0029 {
            get {
                return ResourceManager.GetString("FAM0029", resourceCulture);
            }
        }
        
        public static string FAM0030 {
            get {
                return ResourceManager.GetString("FAM0030", resourceCulture);
            }
        }
        
        public static string FAM0031 {
            get {
                return ResourceManager.GetString("FAM0031", resourceCulture);
            }
        }
        
        public static string FAM0032 {
            get {
                return ResourceManager.GetString("FAM0032", resourceCulture);
            }
        }
        
        public static string FAM0033 {
            get {
                return ResourceManager.GetString("FAM0033", resourceCulture);
            }
        }
        
        public static string FAM0034 {
            get {
                return ResourceManager.GetString("FAM0034", resourceCulture);
            }
        }
        
        public static string FAM0035 {
            get {
                return ResourceManager.GetString("FAM0035", resourceCulture);
            }
        }
        
        public static string FAM0036 {
            get {
                return ResourceManager.GetString("FAM0036", resourceCulture);
            }
        }
        
        public static string FAM0037 {
            get {
                return ResourceManager.GetString("FAM0037", resourceCulture);
            }
        }
        
        public static string FAM0038 {
            get {
                return ResourceManager.GetString("FAM0038", resourceCulture);
            }
        }
        
        public static string FAM0039 {
            get {
                return ResourceManager.GetString("FAM0039", resourceCulture);
            }
        }
        
        public static string FAM0040 {
            get {
                return ResourceManager.GetString("FAM0040", resourceCulture);
            }
        }
        
        public static string FAM0041 {
            get {
                return ResourceManager.GetString("FAM0041", resourceCulture);
            }
        }
        
        public static string FAM0042 {
            get {
                return ResourceManager.GetString("FAM0042", resourceCulture);
            }
        }
        
        public static string FAM0043 {
            get {
                return ResourceManager.GetString("FAM0043", resourceCulture);
            }
        }
        
        public static string FAM0044 {
            get {
                return ResourceManager.GetString("FAM0044", resourceCulture);
            }
        }
        
        public static string FAM0045 {
            get {
                return ResourceManager.GetString("FAM0045", resourceCulture);
            }
        }
        
        public static string FAM0046 {
            get {
                return ResourceManager.GetString("FAM0046", resourceCulture);
            }
        }
        
        public static string FAM0047 {
            get {
                return ResourceManager.GetString("FAM0047", resourceCulture);
            }
        }
        
        public static string FAM0048 {
            get {
                return ResourceManager.GetString("FAM0048", resourceCulture);
            }
        }
        
        public static string FAM0049 {
            get {
                return ResourceManager.GetString("FAM0049", resourceCulture);
            }
        }
        
        public static string FAM0050 {
            get {
                return ResourceManager.GetString("FAM0050", resourceCulture);
            }
        }
        
        public static string FAM0051 {
            get {
                return ResourceManager.GetString("FAM0051", resourceCulture);
            }
        }
        
        public static string FAM0052 {
            get {
                return ResourceManager.GetString("FAM0052", resourceCulture);
            }
        }
        
        public static string FAM0053 {
            get {
                return ResourceManager.GetString("FAM0053", resourceCulture);
            }
        }
        
        public static string FAM0054 {
            get {
                return ResourceManager.GetString("FAM0054", resourceCulture);
            }
        }
        
        public static string FAM0055 {
            get {
                return ResourceManager.GetString("FAM0055", resourceCulture);
            }
        }
        
        public static string FAM0056 {
            get {
                return ResourceManager.GetString("FAM0056", resourceCulture);
            }
        }
        
        public static string FAM0057 {
            get {
                return ResourceManager.GetString("FAM0057", resourceCulture);
            }
        }
        
        public static string FAM0058 {
            get {
                return ResourceManager.GetString("FAM0058", resourceCulture);
            }
        }
        
        public static string FAM0059 {
            get {
                return ResourceManager.GetString("FAM0059", resourceCulture);
            }
        }
        
        public static string FAM0060 {
            get {
                return ResourceManager.GetString("FAM0060", resourceCulture);
            }
        }
        
        public static string FAM0061 {
            get {
                return ResourceManager.GetString("FAM0061", resourceCulture);
            }
        }
        
        public static string FAM0062 {
            get {
                return ResourceManager.GetString("FAM0062", resourceCulture);
            }
        }
        
        public static string FAM0063 {
            get {
                return ResourceManager.GetString("FAM0063", resourceCulture);
            }
        }
        
        public static string FAM0064 {
            get {
                return ResourceManager.GetString("FAM0064", resourceCulture);
            }
        }
        
        public static string FAM0065 {
            get {
                return ResourceManager.GetString("FAM0065", resourceCulture);
            }
        }
        
        public static string FAM0066 {
            get {
                return ResourceManager.GetString("FAM0066", resourceCulture);
            }
        }
        
        public static string FAM0067 {
            get {
                return ResourceManager.GetString("FAM0067", resourceCulture);
            }
        }
        
        public static string FAM0068 {
            get {
                return ResourceManager.GetString("FAM0068", resourceCulture);
            }
        }
        
        public static string FAM0069 {
            get {
                return ResourceManager.GetString("FAM0069", resourceCulture);
            }
        }
        
        public static string FAM0070 {
            get {
                return ResourceManager.GetString("FAM0070", resourceCulture);
            }
        }
        
        public static string FAM0071 {
            get {
                return ResourceManager.GetString("FAM0071", resourceCulture);
            }
        }
        
        public static string FAM0072 {
            get {
                return ResourceManager.GetString("FAM0072", resourceCulture);
            }
        }
        
        public static string FAM0073 {
            get {
                return ResourceManager.GetString("FAM0073", resourceCulture);
            }
        }
        
        public static string FAM0074 {
            get {
                return ResourceManager.GetString("FAM0074", resourceCulture);
            }
        }
        
        public static string FAM0075 {
            get {
                return ResourceManager.GetString("FAM0075", resourceCulture);
            }
        }
        
        public static string FAM0076 {
            get {
                return ResourceManager.GetString("FAM0076", resourceCulture);
            }
        }
        
        public static string FAM0077 {
            get {
                return ResourceManager.GetString("FAM0077", resourceCulture);
            }
        }
        
        public static string FAM0078 {
            get {
                return ResourceManager.GetString("FAM0078", resourceCulture);
            }
        }
        
        public static string FAM0079 {
            get {
                return ResourceManager.GetString("FAM0079", resourceCulture);
            }
        }
        
        public static string FAM0080 {
            get {
                return ResourceManager.GetString("FAM0080", resourceCulture);
            }
        }
        
        public static string FAM0081 {
            get {
                return ResourceManager.GetString("FAM0081", resourceCulture);
            }
        }
        
        public static string FAM0082 {
            get {
                return ResourceManager.GetString("FAM0082", resourceCulture);
            }
        }
        
        public static string FAM0083 {
            get {
                return ResourceManager.GetString("FAM0083", resourceCulture);
            }
        }
        
        public static string FAM0084 {
            get {
                return ResourceManager.GetString("FAM0084", resourceCulture);
            }
        }
        
        public static string FAM0085 {
            get {
                return ResourceManager.GetString("FAM0085", resourceCulture);
            }
        }
        
        public static string FAM0086 {
            get {
                return ResourceManager.GetString("FAM0086", resourceCulture);
            }
        }
        
        public static string FAM0087 {
            get {
                return ResourceManager.GetString("FAM0087", resourceCulture);
            }
        }
        
        public static string FAM0088 {
            get {
                return ResourceManager.GetString("FAM0088", resourceCulture);
            }
        }
        
        public static string FAM0089 {
            get {
                return ResourceManager.GetString("FAM0089", resourceCulture);
            }
        }
        
        public static string FAM0090 {
            get {
                return ResourceManager.GetString("FAM0090", resourceCulture);
            }
        }
        
        public static string FAM0091 {
            get {
                return ResourceManager.GetString("FAM0091", resourceCulture);
            }
        }
        
        public static string FAM0092 {
            get {
                return ResourceManager.GetString("FAM0092", resourceCulture);
            }
        }
        
        public static string FAM0093 {
            get {
                return ResourceManager.GetString("FAM0093", resourceCulture);
            }
        }
        
        public static string FAM0094 {
            get {
                return ResourceManager.GetString("FAM0094", resourceCulture);
            }
        }
        
        public static string FAM0095 {
            get {
                return ResourceManager.GetString("FAM0095", resourceCulture);
            }
        }
        
        public static string FAM0096 {
            get {
                return ResourceManager.GetString("FAM0096", resourceCulture);
            }
        }
        
        public static string FAM0097 {
            get {
                return ResourceManager.GetString("FAM0097", resourceCulture);
            }
        }
        
        public static string FAM0098 {
            get {
                return ResourceManager.GetString("FAM0098", resourceCulture);
            }
        }
        
        public static string FAM0099 {
            get {
                return ResourceManager.GetString("FAM0099", resourceCulture);
            }
        }
        
        public static string FastTrackImplementations {
            get {
                return ResourceManager.GetString("FastTrackImplementations", resourceCulture);
            }
        }
        
        public static string Faxenabled {
            get {
                return ResourceManager.GetString("Faxenabled", resourceCulture);
            }
        }
        
        public static string FaxNumber {
            get {
                return ResourceManager.GetString("FaxNumber", resourceCulture);
            }
        }
        
        public static string FeaNotAllowed {
            get {
                return ResourceManager.GetString("FeaNotAllowed", resourceCulture);
            }
        }
        
        public static string FeaturesAccess {
            get {
                return ResourceManager.GetString("FeaturesAccess", resourceCulture);
            }
        }
        
        public static string Female {
            get {
                return ResourceManager.GetString("Female", resourceCulture);
            }
        }
        
        public static string FetchAllInterfaces {
            get {
                return ResourceManager.GetString("FetchAllInterfaces", resourceCulture);
            }
        }
        
        public static string Fido2ClientCredsCreateError {
            get {
                return ResourceManager.GetString("Fido2ClientCredsCreateError", resourceCulture);
            }
        }
        
        public static string Fido2CredVerifyFailed {
            get {
                return ResourceManager.GetString("Fido2CredVerifyFailed", resourceCulture);
            }
        }
        
        public static string Fido2LoggingIn {
            get {
                return ResourceManager.GetString("Fido2LoggingIn", resourceCulture);
            }
        }
        
        public static string Fido2LoginSuccessText {
            get {
                return ResourceManager.GetString("Fido2LoginSuccessText", resourceCulture);
            }
        }
        
        public static string Fido2LoginSuccessTitle {
            get {
                return ResourceManager.GetString("Fido2LoginSuccessTitle", resourceCulture);
            }
        }
        
        public static string Fido2PleaseWait {
            get {
                return ResourceManager.GetString("Fido2PleaseWait", resourceCulture);
            }
        }
        
        public static string Fido2Registering {
            get {
                return ResourceManager.GetString("Fido2Registering", resourceCulture);
            }
        }
        
        public static string Fido2RegisterSuccessText {
            get {
                return ResourceManager.GetString("Fido2RegisterSuccessText", resourceCulture);
            }
        }
        
        public static string Fido2RegisterSuccessTitle {
            get {
                return ResourceManager.GetString("Fido2RegisterSuccessTitle", resourceCulture);
            }
        }
        
        public static string Fido2ServerRequestError {
            get {
                return ResourceManager.GetString("Fido2ServerRequestError", resourceCulture);
            }
        }
        
        public static string Fido2UnknownError {
            get {
                return ResourceManager.GetString("Fido2UnknownError", resourceCulture);
            }
        }
        
        public static string FileAccess {
            get {
                return ResourceManager.GetString("FileAccess", resourceCulture);
            }
        }
        
        public static string FileAccessNotice {
            get {
                return ResourceManager.GetString("FileAccessNotice", resourceCulture);
            }
        }
        
        public static string FileGrowth {
            get {
                return ResourceManager.GetString("FileGrowth", resourceCulture);
            }
        }
        
        public static string FileGrowthPercent {
            get {
                return ResourceManager.GetString("FileGrowthPercent", resourceCulture);
            }
        }
        
        public static string FilePath {
            get {
                return ResourceManager.GetString("FilePath", resourceCulture);
            }
        }
        
        public static string FilePurpose {
            get {
                return ResourceManager.GetString("FilePurpose", resourceCulture);
            }
        }
        
        public static string FillBothLogonFieldsErrorMessage {
            get {
                return ResourceManager.GetString("FillBothLogonFieldsErrorMessage", resourceCulture);
            }
        }
        
        public static string FillInformation {
            get {
                return ResourceManager.GetString("FillInformation", resourceCulture);
            }
        }
        
        public static string FindBetterPrice {
            get {
                return ResourceManager.GetString("FindBetterPrice", resourceCulture);
            }
        }
        
        public static string FirewallRulesDisplayOrderNotice {
            get {
                return ResourceManager.GetString("FirewallRulesDisplayOrderNotice", resourceCulture);
            }
        }
        
        public static string First50 {
            get {
                return ResourceManager.GetString("First50", resourceCulture);
            }
        }
        
        public static string FirstnameAlias {
            get {
                return ResourceManager.GetString("FirstnameAlias", resourceCulture);
            }
        }
        
        public static string FirstNameInitialDotLastName {
            get {
                return ResourceManager.GetString("FirstNameInitialDotLastName", resourceCulture);
            }
        }
        
        public static string FirstSyncTime {
            get {
                return ResourceManager.GetString("FirstSyncTime", resourceCulture);
            }
        }
        
        public static string FiveMonthsAgo {
            get {
                return ResourceManager.GetString("FiveMonthsAgo", resourceCulture);
            }
        }
        
        public static string Fixed {
            get {
                return ResourceManager.GetString("Fixed", resourceCulture);
            }
        }
        
        public static string FixedIntervals {
            get {
                return ResourceManager.GetString("FixedIntervals", resourceCulture);
            }
        }
        
        public static string FoldersCount {
            get {
                return ResourceManager.GetString("FoldersCount", resourceCulture);
            }
        }
        
        public static string FollowingGroupsNotMemberOfSite {
            get {
                return ResourceManager.GetString("FollowingGroupsNotMemberOfSite", resourceCulture);
            }
        }
        
        public static string FollowingUsersNotMemberOfSite {
            get {
                return ResourceManager.GetString("FollowingUsersNotMemberOfSite", resourceCulture);
            }
        }
        
        public static string FollowGarvaVan {
            get {
                return ResourceManager.GetString("FollowGarvaVan", resourceCulture);
            }
        }
        
        public static string FollowCyrozo {
            get {
                return ResourceManager.GetString("FollowCyrozo", resourceCulture);
            }
        }
        
        public static string ForadurationofMins {
            get {
                return ResourceManager.GetString("ForadurationofMins", resourceCulture);
            }
        }
        
        public static string ForcePasswordChange {
            get {
                return ResourceManager.GetString("ForcePasswordChange", resourceCulture);
            }
        }
        
        public static string ForMoreDetailPleaseCheck {
            get {
                return ResourceManager.GetString("ForMoreDetailPleaseCheck", resourceCulture);
            }
        }
        
        public static string Forwarding {
            get {
                return ResourceManager.GetString("Forwarding", resourceCulture);
            }
        }
        
        public static string ForwardingEnabled {
            get {
                return ResourceManager.GetString("ForwardingEnabled", resourceCulture);
            }
        }
        
        public static string ForwardingRuleAlreadyExists {
            get {
                return ResourceManager.GetString("ForwardingRuleAlreadyExists", resourceCulture);
            }
        }
        
        public static string ForwardToExternalEmail {
            get {
                return ResourceManager.GetString("ForwardToExternalEmail", resourceCulture);
            }
        }
        
        public static string ForwardToInternalEmail {
            get {
                return ResourceManager.GetString("ForwardToInternalEmail", resourceCulture);
            }
        }
        
        public static string ForwardToNumber {
            get {
                return ResourceManager.GetString("ForwardToNumber", resourceCulture);
            }
        }
        
        public static string ForwardToNumberRequired {
            get {
                return ResourceManager.GetString("ForwardToNumberRequired", resourceCulture);
            }
        }
        
        public static string ForwardToRequired {
            get {
                return ResourceManager.GetString("ForwardToRequired", resourceCulture);
            }
        }
        
        public static string FourMonthsAgo {
            get {
                return ResourceManager.GetString("FourMonthsAgo", resourceCulture);
            }
        }
        
        public static string FQDN {
            get {
                return ResourceManager.GetString("FQDN", resourceCulture);
            }
        }
        
        public static string FQDNForApplicationServer {
            get {
                return ResourceManager.GetString("FQDNForApplicationServer", resourceCulture);
            }
        }
        
        public static string FQDNForPersistentChat {
            get {
                return ResourceManager.GetString("FQDNForPersistentChat", resourceCulture);
            }
        }
        
        public static string FQDNOrIPAlreadyExists {
            get {
                return ResourceManager.GetString("FQDNOrIPAlreadyExists", resourceCulture);
            }
        }
        
        public static string Free {
            get {
                return ResourceManager.GetString("Free", resourceCulture);
            }
        }
        
        public static string FreeSpaceGB {
            get {
                return ResourceManager.GetString("FreeSpaceGB", resourceCulture);
            }
        }
        
        public static string FromEmail {
            get {
                return ResourceManager.GetString("FromEmail", resourceCulture);
            }
        }
        
        public static string FullAccessPermissions {
            get {
                return ResourceManager.GetString("FullAccessPermissions", resourceCulture);
            }
        }
        
        public static string FullGroupName {
            get {
                return ResourceManager.GetString("FullGroupName", resourceCulture);
            }
        }
        
        public static string GatewayUrl {
            get {
                return ResourceManager.GetString("GatewayUrl", resourceCulture);
            }
        }
        
        public static string GAuthDetail {
            get {
                return ResourceManager.GetString("GAuthDetail", resourceCulture);
            }
        }
        
        public static string GAuthHelp {
            get {
                return ResourceManager.GetString("GAuthHelp", resourceCulture);
            }
        }
        
        public static string GDPRText {
            get {
                return ResourceManager.GetString("GDPRText", resourceCulture);
            }
        }
        
        public static string Gender {
            get {
                return ResourceManager.GetString("Gender", resourceCulture);
            }
        }
        
        public static string GeneralInformation {
            get {
                return ResourceManager.GetString("GeneralInformation", resourceCulture);
            }
        }
        
        public static string GenerateDirectDebit {
            get {
                return ResourceManager.GetString("GenerateDirectDebit", resourceCulture);
            }
        }
        
        public static string GenerateGroupsMembersReport {
            get {
                return ResourceManager.GetString("GenerateGroupsMembersReport", resourceCulture);
            }
        }
        
        public static string GenerateGroupsReport {
            get {
                return ResourceManager.GetString("GenerateGroupsReport", resourceCulture);
            }
        }
        
        public static string GenerateGroupsSizeReport {
            get {
                return ResourceManager.GetString("GenerateGroupsSizeReport", resourceCulture);
            }
        }
        
        public static string GenerateMailboxFeaturesReport {
            get {
                return ResourceManager.GetString("GenerateMailboxFeaturesReport", resourceCulture);
            }
        }
        
        public static string GenerateMailboxPermissionsReport {
            get {
                return ResourceManager.GetString("GenerateMailboxPermissionsReport", resourceCulture);
            }
        }
        
        public static string GenerateRandomGUID {
            get {
                return ResourceManager.GetString("GenerateRandomGUID", resourceCulture);
            }
        }
        
        public static string GenerateRandomGUIDHelpText {
            get {
                return ResourceManager.GetString("GenerateRandomGUIDHelpText", resourceCulture);
            }
        }
        
        public static string GenerateRandomTransId {
            get {
                return ResourceManager.GetString("GenerateRandomTransId", resourceCulture);
            }
        }
        
        public static string GenerateRecycleEventLogEntry {
            get {
                return ResourceManager.GetString("GenerateRecycleEventLogEntry", resourceCulture);
            }
        }
        
        public static string GetInTouchWithGarvaVan {
            get {
                return ResourceManager.GetString("GetInTouchWithGarvaVan", resourceCulture);
            }
        }
        
        public static string GetLogs {
            get {
                return ResourceManager.GetString("GetLogs", resourceCulture);
            }
        }
        
        public static string GetResellers {
            get {
                return ResourceManager.GetString("GetResellers", resourceCulture);
            }
        }
        
        public static string GJobsMgt {
            get {
                return ResourceManager.GetString("GJobsMgt", resourceCulture);
            }
        }
        
        public static string GN0000001 {
            get {
                return ResourceManager.GetString("GN0000001", resourceCulture);
            }
        }
        
        public static string GN0000002 {
            get {
                return ResourceManager.GetString("GN0000002", resourceCulture);
            }
        }
        
        public static string GN0000004 {
            get {
                return ResourceManager.GetString("GN0000004", resourceCulture);
            }
        }
        
        public static string GN0000005 {
            get {
                return ResourceManager.GetString("GN0000005", resourceCulture);
            }
        }
        
        public static string GN0000006 {
            get {
                return ResourceManager.GetString("GN0000006", resourceCulture);
            }
        }
        
        public static string GN0000007 {
            get {
                return ResourceManager.GetString("GN0000007", resourceCulture);
            }
        }
        
        public static string GN0000008 {
            get {
                return ResourceManager.GetString("GN0000008", resourceCulture);
            }
        }
        
        public static string GN0000009 {
            get {
                return ResourceManager.GetString("GN0000009", resourceCulture);
            }
        }
        
        public static string GN0000010 {
            get {
                return ResourceManager.GetString("GN0000010", resourceCulture);
            }
        }
        
        public static string GN0000011 {
            get {
                return ResourceManager.GetString("GN0000011", resourceCulture);
            }
        }
        
        public static string GN0000012 {
            get {
                return ResourceManager.GetString("GN0000012", resourceCulture);
            }
        }
        
        public static string GN0000013 {
            get {
                return ResourceManager.GetString("GN0000013", resourceCulture);
            }
        }
        
        public static string GN0000014 {
            get {
                return ResourceManager.GetString("GN0000014", resourceCulture);
            }
        }
        
        public static string GN0000015 {
            get {
                return ResourceManager.GetString("GN0000015", resourceCulture);
            }
        }
        
        public static string GN0000016 {
            get {
                return ResourceManager.GetString("GN0000016", resourceCulture);
            }
        }
        
        public static string GN0000017 {
            get {
                return ResourceManager.GetString("GN0000017", resourceCulture);
            }
        }
        
        public static string GN0000018 {
            get {
                return ResourceManager.GetString("GN0000018", resourceCulture);
            }
        }
        
        public static string GN0000019 {
            get {
                return ResourceManager.GetString("GN0000019", resourceCulture);
            }
        }
        
        public static string GN0000020 {
            get {
                return ResourceManager.GetString("GN0000020", resourceCulture);
            }
        }
        
        public static string GN0000100 {
            get {
                return ResourceManager.GetString("GN0000100", resourceCulture);
            }
        }
        
        public static string GN00001000 {
            get {
                return ResourceManager.GetString("GN00001000", resourceCulture);
            }
        }
        
        public static string GN00001001 {
            get {
                return ResourceManager.GetString("GN00001001", resourceCulture);
            }
        }
        
        public static string GN00001002 {
            get {
                return ResourceManager.GetString("GN00001002", resourceCulture);
            }
        }
        
        public static string GN0000101 {
            get {
                return ResourceManager.GetString("GN0000101", resourceCulture);
            }
        }
        
        public static string GN00001011 {
            get {
                return ResourceManager.GetString("GN00001011", resourceCulture);
            }
        }
        
        public static string GN00001012 {
            get {
                return ResourceManager.GetString("GN00001012", resourceCulture);
            }
        }
        
        public static string GN00001014 {
            get {
                return ResourceManager.GetString("GN00001014", resourceCulture);
            }
        }
        
        public static string GN00001016 {
            get {
                return ResourceManager.GetString("GN00001016", resourceCulture);
            }
        }
        
        public static string GN00001017 {
            get {
                return ResourceManager.GetString("GN00001017", resourceCulture);
            }
        }
        
        public static string GN00001018 {
            get {
                return ResourceManager.GetString("GN00001018", resourceCulture);
            }
        }
    }
}
