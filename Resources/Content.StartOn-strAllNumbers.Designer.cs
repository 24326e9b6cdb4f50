namespace Resources {
    using System;
    
    
    public partial class Content {

        /// <summary>
        ///   Looks up a localized string similar to On.
        /// </summary>
        public static string StartOn {
            get {
                return ResourceManager.GetString("StartOn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Start the following programat log on:.
        /// </summary>
        public static string StartthefollingProgramatlogon {
            get {
                return ResourceManager.GetString("StartthefollingProgramatlogon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Start Time Custom Zone.
        /// </summary>
        public static string StartTimeCustZone {
            get {
                return ResourceManager.GetString("StartTimeCustZone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Start Time UTC.
        /// </summary>
        public static string StartTimeUTC {
            get {
                return ResourceManager.GetString("StartTimeUTC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This state is not supported.
        /// </summary>
        public static string StateNotSupported {
            get {
                return ResourceManager.GetString("StateNotSupported", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Static configured domain controllers:.
        /// </summary>
        public static string StaticConfigDomainControllers {
            get {
                return ResourceManager.GetString("StaticConfigDomainControllers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Static DHCP Mapping.
        /// </summary>
        public static string StaticDHCPMapping {
            get {
                return ResourceManager.GetString("StaticDHCPMapping", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Static domain controllers.
        /// </summary>
        public static string StaticDomainControllers {
            get {
                return ResourceManager.GetString("StaticDomainControllers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Static exclude domain controllers.
        /// </summary>
        public static string StaticExcludeDomainControllers {
            get {
                return ResourceManager.GetString("StaticExcludeDomainControllers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Static global catalogs.
        /// </summary>
        public static string StaticGlobalCatalogs {
            get {
                return ResourceManager.GetString("StaticGlobalCatalogs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Are you sure want to remove this static ip configuration?.
        /// </summary>
        public static string StaticIPRemoveConfirmMsg {
            get {
                return ResourceManager.GetString("StaticIPRemoveConfirmMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Status.
        /// </summary>
        public static string Status {
            get {
                return ResourceManager.GetString("Status", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Status301.
        /// </summary>
        public static string Status301 {
            get {
                return ResourceManager.GetString("Status301", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Status302.
        /// </summary>
        public static string Status302 {
            get {
                return ResourceManager.GetString("Status302", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error.
        /// </summary>
        public static string StatusError {
            get {
                return ResourceManager.GetString("StatusError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Note.
        /// </summary>
        public static string StatusNote {
            get {
                return ResourceManager.GetString("StatusNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Status Reason.
        /// </summary>
        public static string Statusreason {
            get {
                return ResourceManager.GetString("Statusreason", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable QualityDecam Service.
        /// </summary>
        public static string stEnableQualitySvc {
            get {
                return ResourceManager.GetString("stEnableQualitySvc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Direct Routing Configuration.
        /// </summary>
        public static string Step1DirectRoutingConfiguration {
            get {
                return ResourceManager.GetString("Step1DirectRoutingConfiguration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage Locations.
        /// </summary>
        public static string steStorageLocations {
            get {
                return ResourceManager.GetString("steStorageLocations", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to STICHTING.
        /// </summary>
        public static string STICHTING {
            get {
                return ResourceManager.GetString("STICHTING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Stop Processing more Rules.
        /// </summary>
        public static string StopProcessingMoreRules {
            get {
                return ResourceManager.GetString("StopProcessingMoreRules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage.
        /// </summary>
        public static string Storage {
            get {
                return ResourceManager.GetString("Storage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage Quota.
        /// </summary>
        public static string StorageQuota {
            get {
                return ResourceManager.GetString("StorageQuota", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage Quota (MB).
        /// </summary>
        public static string StorageQuotaMB {
            get {
                return ResourceManager.GetString("StorageQuotaMB", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage Stats.
        /// </summary>
        public static string StorageStats {
            get {
                return ResourceManager.GetString("StorageStats", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Storage Status.
        /// </summary>
        public static string StorageStatus {
            get {
                return ResourceManager.GetString("StorageStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Store does not contains product PackageId. Cannot sync with Store..
        /// </summary>
        public static string StorePackageMissingPGIdError {
            get {
                return ResourceManager.GetString("StorePackageMissingPGIdError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to A Security System Failure has occurred..
        /// </summary>
        public static string STP0034 {
            get {
                return ResourceManager.GetString("STP0034", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Authenticated Unsuccessfully. Please specify valid credentials..
        /// </summary>
        public static string STP0036 {
            get {
                return ResourceManager.GetString("STP0036", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Authenticated Unsuccessfully...
        /// </summary>
        public static string STP0037 {
            get {
                return ResourceManager.GetString("STP0037", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This account has not been activated. Please check email with link to activate the account for further assistance..
        /// </summary>
        public static string STP0038 {
            get {
                return ResourceManager.GetString("STP0038", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to An error has occured while sending email. Please contact administrator..
        /// </summary>
        public static string STP0039 {
            get {
                return ResourceManager.GetString("STP0039", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This account is currently Suspended. Please contact Admin for further assistance..
        /// </summary>
        public static string STP0040 {
            get {
                return ResourceManager.GetString("STP0040", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This account has been created already. If you have further issue please contact sales to resolve..
        /// </summary>
        public static string STP0041 {
            get {
                return ResourceManager.GetString("STP0041", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to An Invalid client secret was provided. The client secret must be the application secret for an App (Windows Platform) or the static DID secret for a Device (Web Platform)..
        /// </summary>
        public static string STP0050 {
            get {
                return ResourceManager.GetString("STP0050", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to An Unspecified Error has occured..
        /// </summary>
        public static string STP0051 {
            get {
                return ResourceManager.GetString("STP0051", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Access is Denied..
        /// </summary>
        public static string STP0052 {
            get {
                return ResourceManager.GetString("STP0052", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP registration key is either invalid or you don&apos;t have rights to access the resource..
        /// </summary>
        public static string STP0053 {
            get {
                return ResourceManager.GetString("STP0053", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invalid Payload..
        /// </summary>
        public static string STP0054 {
            get {
                return ResourceManager.GetString("STP0054", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cannot add this address. This email address has been accepted in our system..
        /// </summary>
        public static string STP0055 {
            get {
                return ResourceManager.GetString("STP0055", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This customer does not exist..
        /// </summary>
        public static string STP0056 {
            get {
                return ResourceManager.GetString("STP0056", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The specified is customer already under the specified distributor agreement..
        /// </summary>
        public static string STP0059 {
            get {
                return ResourceManager.GetString("STP0059", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel all operations completed with Error..
        /// </summary>
        public static string STP0065 {
            get {
                return ResourceManager.GetString("STP0065", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to An error occurred while processing this request..
        /// </summary>
        public static string STP0078 {
            get {
                return ResourceManager.GetString("STP0078", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to App Registration Failure.
        /// </summary>
        public static string STP0079 {
            get {
                return ResourceManager.GetString("STP0079", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Failed Add App.
        /// </summary>
        public static string STP0080 {
            get {
                return ResourceManager.GetString("STP0080", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to str.
        /// </summary>
        public static string str {
            get {
                return ResourceManager.GetString("str", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Str00089.
        /// </summary>
        public static string Str00089 {
            get {
                return ResourceManager.GetString("Str00089", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to STR00898.
        /// </summary>
        public static string STR00898 {
            get {
                return ResourceManager.GetString("STR00898", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to 100 Mins.
        /// </summary>
        public static string str100Mins {
            get {
                return ResourceManager.GetString("str100Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 10 Mins.
        /// </summary>
        public static string str10Mins {
            get {
                return ResourceManager.GetString("str10Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 120 Mins.
        /// </summary>
        public static string str120Mins {
            get {
                return ResourceManager.GetString("str120Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 20 Mins.
        /// </summary>
        public static string str20Mins {
            get {
                return ResourceManager.GetString("str20Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 3rd Party Prods.
        /// </summary>
        public static string Str3rdPartyProds {
            get {
                return ResourceManager.GetString("Str3rdPartyProds", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 40 Mins.
        /// </summary>
        public static string str40Mins {
            get {
                return ResourceManager.GetString("str40Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 60 Mins.
        /// </summary>
        public static string str60Mins {
            get {
                return ResourceManager.GetString("str60Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 80 Mins.
        /// </summary>
        public static string str80Mins {
            get {
                return ResourceManager.GetString("str80Mins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Added.
        /// </summary>
        public static string straAdded {
            get {
                return ResourceManager.GetString("straAdded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to * This information is used on your machine panel. This machine panel is where you will order software. If you do not specify it here it is taken from our customer table. *.
        /// </summary>
        public static string strAboutTalriRel {
            get {
                return ResourceManager.GetString("strAboutTalriRel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Auth Username.
        /// </summary>
        public static string strAccAuthenUserName {
            get {
                return ResourceManager.GetString("strAccAuthenUserName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Access Templetes.
        /// </summary>
        public static string strAccessTempletes {
            get {
                return ResourceManager.GetString("strAccessTempletes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The access token is invalid or expired. Please logout from your Mimecast account and re-authenticate again..
        /// </summary>
        public static string strAccessTokenExpiredOrAdminDisable {
            get {
                return ResourceManager.GetString("strAccessTokenExpiredOrAdminDisable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account.
        /// </summary>
        public static string strAccount {
            get {
                return ResourceManager.GetString("strAccount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Client Code.
        /// </summary>
        public static string strAccountCode {
            get {
                return ResourceManager.GetString("strAccountCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account created on Mimecast..
        /// </summary>
        public static string strAccountCreatedonMimecast {
            get {
                return ResourceManager.GetString("strAccountCreatedonMimecast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account created and updated on Mimecast..
        /// </summary>
        public static string strAccountCreatedUpdatedonMimecast {
            get {
                return ResourceManager.GetString("strAccountCreatedUpdatedonMimecast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Domain.
        /// </summary>
        public static string strAccountDomain {
            get {
                return ResourceManager.GetString("strAccountDomain", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account email already exist..
        /// </summary>
        public static string strAccountEmailExist {
            get {
                return ResourceManager.GetString("strAccountEmailExist", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Vista Panel Password.
        /// </summary>
        public static string strAccountPassword {
            get {
                return ResourceManager.GetString("strAccountPassword", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account saved in database successfully..
        /// </summary>
        public static string strAccountSavedInDBSuccessfully {
            get {
                return ResourceManager.GetString("strAccountSavedInDBSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account Signup via.
        /// </summary>
        public static string strAccountSignup {
            get {
                return ResourceManager.GetString("strAccountSignup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account SKU.
        /// </summary>
        public static string strAccountSKU {
            get {
                return ResourceManager.GetString("strAccountSKU", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account SKU code.
        /// </summary>
        public static string strAccountSKUConfig {
            get {
                return ResourceManager.GetString("strAccountSKUConfig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account updated on Mimecast..
        /// </summary>
        public static string strAccountUpdatedonMimecast {
            get {
                return ResourceManager.GetString("strAccountUpdatedonMimecast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Username.
        /// </summary>
        public static string strAccountUsername {
            get {
                return ResourceManager.GetString("strAccountUsername", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Number.
        /// </summary>
        public static string strACN_X {
            get {
                return ResourceManager.GetString("strACN_X", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Agreement Customer Number.
        /// </summary>
        public static string strACN_Y {
            get {
                return ResourceManager.GetString("strACN_Y", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Deny SendOnBehalf permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForDenySendOnBehalfPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForDenySendOnBehalfPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action for DistributionGroup is added successfully..
        /// </summary>
        public static string strActionAddedForDL {
            get {
                return ResourceManager.GetString("strActionAddedForDL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Grant FullAccess and Disable AutoMapping permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForGrantFullAccessPermissionAndDisableAutoMappingOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForGrantFullAccessPermissionAndDisableAutoMappingOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Grant FullAccess and Enable AutoMapping permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForGrantFullAccessPermissionAndEnableAutoMappingOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForGrantFullAccessPermissionAndEnableAutoMappingOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Grant FullAccess permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedforGrantFullAccessPermissiononMailbox {
            get {
                return ResourceManager.GetString("strActionAddedforGrantFullAccessPermissiononMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Grant SendAs permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForGrantSendAsPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForGrantSendAsPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Grant SendOnBehalf permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForGrantSendOnBehalfPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForGrantSendOnBehalfPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action for Mailbox is added successfully..
        /// </summary>
        public static string strActionAddedForMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Message copy settings of Grant SendOnBehalf permission for old value of SendOnBehalfOf and old value of deliverToMailboxAndForward flag on Mailbox {0} is added successfully..
        /// </summary>
        public static string strActionAddedForMessageCopySettingsOfGrantSendOnBehalfPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForMessageCopySettingsOfGrantSendOnBehalfPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Message copy settings of SendOnBehalf permission for old value of SendOnBehalfOf and old value of deliverToMailboxAndForward flag on Mailbox {0} is added successfully..
        /// </summary>
        public static string strActionAddedForMessageCopySettingsOfSendOnBehalfPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForMessageCopySettingsOfSendOnBehalfPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove FullAccess permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForRemoveFullAccessPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForRemoveFullAccessPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove SendAs permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForRemoveSendAsPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForRemoveSendAsPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove SendOnBehalf permission for {0} on mailbox {1} is added successfully. .
        /// </summary>
        public static string strActionAddedForRemoveSendOnBehalfPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedForRemoveSendOnBehalfPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Deny FullAccess permission on mailbox {0} is added successfully. .
        /// </summary>
        public static string strActionAddedToDenyFullAccessPermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedToDenyFullAccessPermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Deny SendAs permission on mailbox {0} is added successfully. .
        /// </summary>
        public static string strActionAddedToDenySendAspermissionOnMailbox {
            get {
                return ResourceManager.GetString("strActionAddedToDenySendAspermissionOnMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action added to set.
        /// </summary>
        public static string strActionAddedToSet {
            get {
                return ResourceManager.GetString("strActionAddedToSet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action for Mailbox is processed..
        /// </summary>
        public static string strActionProcessedForMailbox {
            get {
                return ResourceManager.GetString("strActionProcessedForMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action To set.
        /// </summary>
        public static string strActionToSet {
            get {
                return ResourceManager.GetString("strActionToSet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action to take if Threashold.
        /// </summary>
        public static string strActionToTakeifThreashold {
            get {
                return ResourceManager.GetString("strActionToTakeifThreashold", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Action Type.
        /// </summary>
        public static string strActionType {
            get {
                return ResourceManager.GetString("strActionType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activate Direct Routing.
        /// </summary>
        public static string strActivateDirectRouting {
            get {
                return ResourceManager.GetString("strActivateDirectRouting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active.
        /// </summary>
        public static string strActive {
            get {
                return ResourceManager.GetString("strActive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Only.
        /// </summary>
        public static string strActiveOnly {
            get {
                return ResourceManager.GetString("strActiveOnly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Or Suspended.
        /// </summary>
        public static string strActiveOrSuspended {
            get {
                return ResourceManager.GetString("strActiveOrSuspended", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Session Limit of {0} to this Account has exceded. Please wait for a while and retry. .
        /// </summary>
        public static string strActiveSessionLimtExceded {
            get {
                return ResourceManager.GetString("strActiveSessionLimtExceded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Subscriptions.
        /// </summary>
        public static string strActiveSubscriptions {
            get {
                return ResourceManager.GetString("strActiveSubscriptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active User Licenses.
        /// </summary>
        public static string strActiveUserLicenses {
            get {
                return ResourceManager.GetString("strActiveUserLicenses", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activites.
        /// </summary>
        public static string strActivites {
            get {
                return ResourceManager.GetString("strActivites", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activities.
        /// </summary>
        public static string strActivities {
            get {
                return ResourceManager.GetString("strActivities", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activity Notes.
        /// </summary>
        public static string strActivityNotes {
            get {
                return ResourceManager.GetString("strActivityNotes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activity Subject.
        /// </summary>
        public static string strActivitySubject {
            get {
                return ResourceManager.GetString("strActivitySubject", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activity Template.
        /// </summary>
        public static string strActivityTemplate {
            get {
                return ResourceManager.GetString("strActivityTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Activity Templates.
        /// </summary>
        public static string strActivityTemplates {
            get {
                return ResourceManager.GetString("strActivityTemplates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to AD.
        /// </summary>
        public static string strAD {
            get {
                return ResourceManager.GetString("strAD", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This Account is disabled for Active Directory. Please contact administrator..
        /// </summary>
        public static string strADAccDisabled {
            get {
                return ResourceManager.GetString("strADAccDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to day.
        /// </summary>
        public static string strADay {
            get {
                return ResourceManager.GetString("strADay", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add.
        /// </summary>
        public static string strAdd {
            get {
                return ResourceManager.GetString("strAdd", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Account.
        /// </summary>
        public static string strAddAccount {
            get {
                return ResourceManager.GetString("strAddAccount", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Add Activity Template.
        /// </summary>
        public static string strAddActivityTemplate {
            get {
                return ResourceManager.GetString("strAddActivityTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add AD Group.
        /// </summary>
        public static string strAddADGroup {
            get {
                return ResourceManager.GetString("strAddADGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Aditional Disk.
        /// </summary>
        public static string strAddAditionalDisk {
            get {
                return ResourceManager.GetString("strAddAditionalDisk", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add AdSync Template.
        /// </summary>
        public static string strAddAdSyncTemplate {
            get {
                return ResourceManager.GetString("strAddAdSyncTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add BandWidth Tier.
        /// </summary>
        public static string strAddBandWidthTier {
            get {
                return ResourceManager.GetString("strAddBandWidthTier", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Bulk Leads.
        /// </summary>
        public static string strAddBulkLeads {
            get {
                return ResourceManager.GetString("strAddBulkLeads", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Bulk Users.
        /// </summary>
        public static string strAddBulkUsers {
            get {
                return ResourceManager.GetString("strAddBulkUsers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Calendar Permissions Setting.
        /// </summary>
        public static string strAddCalendarPermissionsSetting {
            get {
                return ResourceManager.GetString("strAddCalendarPermissionsSetting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Categories.
        /// </summary>
        public static string strAddCategories {
            get {
                return ResourceManager.GetString("strAddCategories", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Channel.
        /// </summary>
        public static string strAddChannel {
            get {
                return ResourceManager.GetString("strAddChannel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add CSP Profile.
        /// </summary>
        public static string strAddCSPProfile {
            get {
                return ResourceManager.GetString("strAddCSPProfile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Customer ID as Prefix in VM Name.
        /// </summary>
        public static string strAddCusotmerIdasPrefixinVMName {
            get {
                return ResourceManager.GetString("strAddCusotmerIdasPrefixinVMName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Custom Tile.
        /// </summary>
        public static string strAddCustomeTile {
            get {
                return ResourceManager.GetString("strAddCustomeTile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Custom Permission.
        /// </summary>
        public static string strAddCustomPermission {
            get {
                return ResourceManager.GetString("strAddCustomPermission", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Custom Skin.
        /// </summary>
        public static string strAddCustomSkin {
            get {
                return ResourceManager.GetString("strAddCustomSkin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Custom Text.
        /// </summary>
        public static string strAddCustomText {
            get {
                return ResourceManager.GetString("strAddCustomText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Destination.
        /// </summary>
        public static string strAddDestination {
            get {
                return ResourceManager.GetString("strAddDestination", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Dial Plan.
        /// </summary>
        public static string strAddDialPlan {
            get {
                return ResourceManager.GetString("strAddDialPlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Added.
        /// </summary>
        public static string strAdded {
            get {
                return ResourceManager.GetString("strAdded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Edit IAM Role.
        /// </summary>
        public static string strAddEditIAMRole {
            get {
                return ResourceManager.GetString("strAddEditIAMRole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Edit License.
        /// </summary>
        public static string strAddEditLicense {
            get {
                return ResourceManager.GetString("strAddEditLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Edit Server.
        /// </summary>
        public static string strAddEditServer {
            get {
                return ResourceManager.GetString("strAddEditServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Edit Tier.
        /// </summary>
        public static string strAddEditTier {
            get {
                return ResourceManager.GetString("strAddEditTier", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Added Successfully.
        /// </summary>
        public static string strAddedSuccessfully {
            get {
                return ResourceManager.GetString("strAddedSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Email Alias using CSV.
        /// </summary>
        public static string strAddEmailAliasusingCSV {
            get {
                return ResourceManager.GetString("strAddEmailAliasusingCSV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Email Clients.
        /// </summary>
        public static string strAddEmailClients {
            get {
                return ResourceManager.GetString("strAddEmailClients", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Export PST Job.
        /// </summary>
        public static string strAddExportPSTJob {
            get {
                return ResourceManager.GetString("strAddExportPSTJob", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Filter.
        /// </summary>
        public static string strAddFilter {
            get {
                return ResourceManager.GetString("strAddFilter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Filter List (one per line) .
        /// </summary>
        public static string strAddFilterList {
            get {
                return ResourceManager.GetString("strAddFilterList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Group.
        /// </summary>
        public static string strAddGroup {
            get {
                return ResourceManager.GetString("strAddGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Group Member.
        /// </summary>
        public static string strAddGroupMember {
            get {
                return ResourceManager.GetString("strAddGroupMember", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Group Member Parameters.
        /// </summary>
        public static string strAddGroupMemberParameters {
            get {
                return ResourceManager.GetString("strAddGroupMemberParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Group Parameters.
        /// </summary>
        public static string strAddGroupParameters {
            get {
                return ResourceManager.GetString("strAddGroupParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add IAM Role.
        /// </summary>
        public static string strAddIAMRole {
            get {
                return ResourceManager.GetString("strAddIAMRole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Additional Settings.
        /// </summary>
        public static string strAdditionalSettings {
            get {
                return ResourceManager.GetString("strAdditionalSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Addition House Number.
        /// </summary>
        public static string strAdditionHouseNumber {
            get {
                return ResourceManager.GetString("strAdditionHouseNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add License.
        /// </summary>
        public static string strAddLicense {
            get {
                return ResourceManager.GetString("strAddLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Mailbox.
        /// </summary>
        public static string strAddMailbox {
            get {
                return ResourceManager.GetString("strAddMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Mailbox Parameters.
        /// </summary>
        public static string strAddMailboxParameters {
            get {
                return ResourceManager.GetString("strAddMailboxParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New CSP Product.
        /// </summary>
        public static string strAddNewCSPProduct {
            get {
                return ResourceManager.GetString("strAddNewCSPProduct", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New File Share.
        /// </summary>
        public static string strAddNewFileShare {
            get {
                return ResourceManager.GetString("strAddNewFileShare", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New Storage Location.
        /// </summary>
        public static string strAddNewStorageLocation {
            get {
                return ResourceManager.GetString("strAddNewStorageLocation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New VHD Path.
        /// </summary>
        public static string strAddNewVHDPath {
            get {
                return ResourceManager.GetString("strAddNewVHDPath", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New VM Path.
        /// </summary>
        public static string strAddNewVMPath {
            get {
                return ResourceManager.GetString("strAddNewVMPath", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add New Workfolder.
        /// </summary>
        public static string strAddNewWorkfolder {
            get {
                return ResourceManager.GetString("strAddNewWorkfolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Normalization Rule.
        /// </summary>
        public static string strAddNormalizationRule {
            get {
                return ResourceManager.GetString("strAddNormalizationRule", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Number Assignment.
        /// </summary>
        public static string strAddNumberAssignment {
            get {
                return ResourceManager.GetString("strAddNumberAssignment", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Addon.
        /// </summary>
        public static string strAddon {
            get {
                return ResourceManager.GetString("strAddon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add-on Custom Description.
        /// </summary>
        public static string strAddonCustomDescription {
            get {
                return ResourceManager.GetString("strAddonCustomDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add One Rule.
        /// </summary>
        public static string strAddOneRule {
            get {
                return ResourceManager.GetString("strAddOneRule", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add-on Name.
        /// </summary>
        public static string strAddonName {
            get {
                return ResourceManager.GetString("strAddonName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Selected Addon is not available in the selected offer to process transaction..
        /// </summary>
        public static string strAddOnOROfferForSelectedSubscriptionNotFound {
            get {
                return ResourceManager.GetString("strAddOnOROfferForSelectedSubscriptionNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add-on Subscription(s) Added Successfully.
        /// </summary>
        public static string strAddOnSubscriptionAddedSuccessfully {
            get {
                return ResourceManager.GetString("strAddOnSubscriptionAddedSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Organization Permissions.
        /// </summary>
        public static string strAddOrgPermissions {
            get {
                return ResourceManager.GetString("strAddOrgPermissions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Portal.
        /// </summary>
        public static string strAddPortal {
            get {
                return ResourceManager.GetString("strAddPortal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add PST Export jobs.
        /// </summary>
        public static string strAddPSTExportjobs {
            get {
                return ResourceManager.GetString("strAddPSTExportjobs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add RDP Custom Ports.
        /// </summary>
        public static string strAddRDPCustomPorts {
            get {
                return ResourceManager.GetString("strAddRDPCustomPorts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Resource.
        /// </summary>
        public static string strAddResource {
            get {
                return ResourceManager.GetString("strAddResource", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Resource Account.
        /// </summary>
        public static string strAddResourceAccount {
            get {
                return ResourceManager.GetString("strAddResourceAccount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Resource Number.
        /// </summary>
        public static string strAddResourceNumber {
            get {
                return ResourceManager.GetString("strAddResourceNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Address.
        /// </summary>
        public static string strAddress {
            get {
                return ResourceManager.GetString("strAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Address 1.
        /// </summary>
        public static string strAddress1 {
            get {
                return ResourceManager.GetString("strAddress1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Address 2.
        /// </summary>
        public static string strAddress2 {
            get {
                return ResourceManager.GetString("strAddress2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Address (Host or network).
        /// </summary>
        public static string strAddressHostOrNetwork {
            get {
                return ResourceManager.GetString("strAddressHostOrNetwork", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Address required.
        /// </summary>
        public static string strAddressRequired {
            get {
                return ResourceManager.GetString("strAddressRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Rule.
        /// </summary>
        public static string strAddRule {
            get {
                return ResourceManager.GetString("strAddRule", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Send Connector.
        /// </summary>
        public static string strAddSendConnector {
            get {
                return ResourceManager.GetString("strAddSendConnector", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Service Principal in Tenant.
        /// </summary>
        public static string strAddServicePrincipalInTenant {
            get {
                return ResourceManager.GetString("strAddServicePrincipalInTenant", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add ::SO:: in DL.
        /// </summary>
        public static string strAddSOBinDL {
            get {
                return ResourceManager.GetString("strAddSOBinDL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add SP Group.
        /// </summary>
        public static string strAddSPGroup {
            get {
                return ResourceManager.GetString("strAddSPGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add SP User.
        /// </summary>
        public static string strAddSPUser {
            get {
                return ResourceManager.GetString("strAddSPUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Storage Type.
        /// </summary>
        public static string strAddStorageType {
            get {
                return ResourceManager.GetString("strAddStorageType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Subscription.
        /// </summary>
        public static string strAddSubscription {
            get {
                return ResourceManager.GetString("strAddSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Subscriptions.
        /// </summary>
        public static string strAddSubscriptions {
            get {
                return ResourceManager.GetString("strAddSubscriptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Tax to Credit Adj rounding up the amount.
        /// </summary>
        public static string StrAddTaxToCreditAdj {
            get {
                return ResourceManager.GetString("StrAddTaxToCreditAdj", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Team.
        /// </summary>
        public static string strAddTeam {
            get {
                return ResourceManager.GetString("strAddTeam", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Tenant Domain.
        /// </summary>
        public static string strAddTenantDomain {
            get {
                return ResourceManager.GetString("strAddTenantDomain", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please add the product to the cart..
        /// </summary>
        public static string strAddToCartError {
            get {
                return ResourceManager.GetString("strAddToCartError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add TXT Record.
        /// </summary>
        public static string strAddTxtRecord {
            get {
                return ResourceManager.GetString("strAddTxtRecord", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Update Calendar Permission Settings.
        /// </summary>
        public static string strAddUpdateCalendarPermissionSettings {
            get {
                return ResourceManager.GetString("strAddUpdateCalendarPermissionSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Update Custom Tile.
        /// </summary>
        public static string strAddUpdateCustomTile {
            get {
                return ResourceManager.GetString("strAddUpdateCustomTile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/ Update users.
        /// </summary>
        public static string strAddUpdateUsers {
            get {
                return ResourceManager.GetString("strAddUpdateUsers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add/Update Users using CSV.
        /// </summary>
        public static string strAddUpdateUsersUsingCSV {
            get {
                return ResourceManager.GetString("strAddUpdateUsersUsingCSV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add User.
        /// </summary>
        public static string strAddUser {
            get {
                return ResourceManager.GetString("strAddUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add User Number.
        /// </summary>
        public static string strAddUserNumber {
            get {
                return ResourceManager.GetString("strAddUserNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add User Parameters.
        /// </summary>
        public static string strAddUserParameters {
            get {
                return ResourceManager.GetString("strAddUserParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add VM.
        /// </summary>
        public static string strAddVM {
            get {
                return ResourceManager.GetString("strAddVM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add vNet.
        /// </summary>
        public static string strAddVNet {
            get {
                return ResourceManager.GetString("strAddVNet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Workflow.
        /// </summary>
        public static string strAddWorkflow {
            get {
                return ResourceManager.GetString("strAddWorkflow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Write scope (one per line).
        /// </summary>
        public static string StrAddWriteScope {
            get {
                return ResourceManager.GetString("StrAddWriteScope", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to ADFS Login app URL.
        /// </summary>
        public static string StrADFSLoginAppUrl {
            get {
                return ResourceManager.GetString("StrADFSLoginAppUrl", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Hosting.
        /// </summary>
        public static string strADHostingDefaultText {
            get {
                return ResourceManager.GetString("strADHostingDefaultText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Hosting.
        /// </summary>
        public static string strADHostingDescription {
            get {
                return ResourceManager.GetString("strADHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Hosting.
        /// </summary>
        public static string strADHostingMenu {
            get {
                return ResourceManager.GetString("strADHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Hosting.
        /// </summary>
        public static string strADHostingTitle {
            get {
                return ResourceManager.GetString("strADHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Admin Email Entered is not valid..
        /// </summary>
        public static string strAdminEmailInvalid {
            get {
                return ResourceManager.GetString("strAdminEmailInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to User is Invalid, please try again or contact administrator..
        /// </summary>
        public static string strAdminLoginMsg {
            get {
                return ResourceManager.GetString("strAdminLoginMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Admin Login must be an email address..
        /// </summary>
        public static string strAdminLoginMustBeEmail {
            get {
                return ResourceManager.GetString("strAdminLoginMustBeEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Admin Login required..
        /// </summary>
        public static string strAdminLoginRequired {
            get {
                return ResourceManager.GetString("strAdminLoginRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Admin Notes.
        /// </summary>
        public static string strAdminNotes {
            get {
                return ResourceManager.GetString("strAdminNotes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Admin User.
        /// </summary>
        public static string strAdminUser {
            get {
                return ResourceManager.GetString("strAdminUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Password Policiy Mismatch. Please try a different password..
        /// </summary>
        public static string strADPasswordPolicyErrorMessage {
            get {
                return ResourceManager.GetString("strADPasswordPolicyErrorMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Sync Template.
        /// </summary>
        public static string strADSyncTemplate {
            get {
                return ResourceManager.GetString("strADSyncTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory Sync Template(s).
        /// </summary>
        public static string strADSyncTemplates {
            get {
                return ResourceManager.GetString("strADSyncTemplates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Assign Certificate.
        /// </summary>
        public static string strADUserAssignCertificate {
            get {
                return ResourceManager.GetString("strADUserAssignCertificate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to * If you do not enter any Alias. The system will take Firstname.Lastname@domain.com as the default alias. * Note: Do not add EMAIL: in front of the Proxy Email addresses.
        /// </summary>
        public static string strADUserProxyAddressesNote {
            get {
                return ResourceManager.GetString("strADUserProxyAddressesNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove Certificate.
        /// </summary>
        public static string strADUserRemoveCertificate {
            get {
                return ResourceManager.GetString("strADUserRemoveCertificate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Advanced logging enabled :.
        /// </summary>
        public static string strAdvancedLoggingEnabled {
            get {
                return ResourceManager.GetString("strAdvancedLoggingEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error occured while fetching latest license agreement for this user..
        /// </summary>
        public static string strAgreementFetchError {
            get {
                return ResourceManager.GetString("strAgreementFetchError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to && I Agree with the Terms and Conditions.
        /// </summary>
        public static string strAgreeWithTerms {
            get {
                return ResourceManager.GetString("strAgreeWithTerms", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Alias.
        /// </summary>
        public static string strAlias {
            get {
                return ResourceManager.GetString("strAlias", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Alieas in Use check completed at {0}..
        /// </summary>
        public static string strAlieasInUseCheckCompletedAt {
            get {
                return ResourceManager.GetString("strAlieasInUseCheckCompletedAt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All.
        /// </summary>
        public static string strAll {
            get {
                return ResourceManager.GetString("strAll", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All Invoices.
        /// </summary>
        public static string strAllInvoices {
            get {
                return ResourceManager.GetString("strAllInvoices", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All Numbers.
        /// </summary>
        public static string strAllNumbers {
            get {
                return ResourceManager.GetString("strAllNumbers", resourceCulture);
            }
        }
    }
}
