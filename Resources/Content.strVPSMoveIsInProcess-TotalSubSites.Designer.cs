namespace Resources {
    public partial class Content {
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS Move is in process..
        /// </summary>
        public static string strVPSMoveIsInProcess {
            get {
                return ResourceManager.GetString("strVPSMoveIsInProcess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS Move Job Cancelled Successfully..
        /// </summary>
        public static string strVPSMoveJobCancelledSuccessfully {
            get {
                return ResourceManager.GetString("strVPSMoveJobCancelledSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS Subscription Package UP/Down Grade.
        /// </summary>
        public static string strVPSSubscriptionPackageUPDown {
            get {
                return ResourceManager.GetString("strVPSSubscriptionPackageUPDown", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS Subscription Setup.
        /// </summary>
        public static string strVPSSubscriptionSetup {
            get {
                return ResourceManager.GetString("strVPSSubscriptionSetup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS UpTime Report.
        /// </summary>
        public static string strVPSUpTimeReport {
            get {
                return ResourceManager.GetString("strVPSUpTimeReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à VPS Usage Report.
        /// </summary>
        public static string strVPSUsageReport {
            get {
                return ResourceManager.GetString("strVPSUsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à was not found in list.
        /// </summary>
        public static string strWasNotFoundInList {
            get {
                return ResourceManager.GetString("strWasNotFoundInList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Water Board Area.
        /// </summary>
        public static string strWaterBoardArea {
            get {
                return ResourceManager.GetString("strWaterBoardArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web App Domain.
        /// </summary>
        public static string strWebAppDomain {
            get {
                return ResourceManager.GetString("strWebAppDomain", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web App Id.
        /// </summary>
        public static string strWebAppId {
            get {
                return ResourceManager.GetString("strWebAppId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web App Secret.
        /// </summary>
        public static string strWebAppSecret {
            get {
                return ResourceManager.GetString("strWebAppSecret", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web Shop.
        /// </summary>
        public static string strWebShop {
            get {
                return ResourceManager.GetString("strWebShop", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Weight.
        /// </summary>
        public static string strWeight {
            get {
                return ResourceManager.GetString("strWeight", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Welcome Team Message.
        /// </summary>
        public static string strWelcomeTeamMessage {
            get {
                return ResourceManager.GetString("strWelcomeTeamMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Welldone!, please proceed.
        /// </summary>
        public static string strWelldoneProceed {
            get {
                return ResourceManager.GetString("strWelldoneProceed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Cancel.
        /// </summary>
        public static string strWFHCancel {
            get {
                return ResourceManager.GetString("strWFHCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Edit.
        /// </summary>
        public static string strWFHEdit {
            get {
                return ResourceManager.GetString("strWFHEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Form Title.
        /// </summary>
        public static string strWFHForm {
            get {
                return ResourceManager.GetString("strWFHForm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Hosting Provider cannot be deleted as its in use!.
        /// </summary>
        public static string strWFHOrgCannotDelete {
            get {
                return ResourceManager.GetString("strWFHOrgCannotDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Override the website business page with your own subscription details.
        /// </summary>
        public static string strWFHostingDefaultText {
            get {
                return ResourceManager.GetString("strWFHostingDefaultText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Use this control panel to manage and automate your web hosting setup. Tenant Admins can start with a single click deployment of endless packages and services on the latest server hardware located closest to their customers.
        /// </summary>
        public static string strWFHostingDescription {
            get {
                return ResourceManager.GetString("strWFHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web Hosting.
        /// </summary>
        public static string strWFHostingMenu {
            get {
                return ResourceManager.GetString("strWFHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web Hosting Welcome.
        /// </summary>
        public static string strWFHostingTitle {
            get {
                return ResourceManager.GetString("strWFHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Products.
        /// </summary>
        public static string strWFHProducts {
            get {
                return ResourceManager.GetString("strWFHProducts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Provision.
        /// </summary>
        public static string strWFHProvision {
            get {
                return ResourceManager.GetString("strWFHProvision", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Resume.
        /// </summary>
        public static string strWFHResume {
            get {
                return ResourceManager.GetString("strWFHResume", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web hosting service has been enabled.
        /// </summary>
        public static string strWFHServiceEnabled {
            get {
                return ResourceManager.GetString("strWFHServiceEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Suspend.
        /// </summary>
        public static string strWFHSuspend {
            get {
                return ResourceManager.GetString("strWFHSuspend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WFH Usage Reports.
        /// </summary>
        public static string strWFHUsageReports {
            get {
                return ResourceManager.GetString("strWFHUsageReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Hosting Service 1 is disabled at service level. So requests originations are aborted.
        /// </summary>
        public static string strWFProviderDisabled {
            get {
                return ResourceManager.GetString("strWFProviderDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Web Hosting Usage Report.
        /// </summary>
        public static string strWFUsageReport {
            get {
                return ResourceManager.GetString("strWFUsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à What elementary school did you attend.
        /// </summary>
        public static string strWhatElementarySchoolAttend {
            get {
                return ResourceManager.GetString("strWhatElementarySchoolAttend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à What is the make of your first car.
        /// </summary>
        public static string strWhatFirstCar {
            get {
                return ResourceManager.GetString("strWhatFirstCar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à What was the name of your first pet.
        /// </summary>
        public static string strWhatFirstPet {
            get {
                return ResourceManager.GetString("strWhatFirstPet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à What is your mother&apos;s maiden name.
        /// </summary>
        public static string strWhatMaidenName {
            get {
                return ResourceManager.GetString("strWhatMaidenName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à What is the name of the town where you were born.
        /// </summary>
        public static string strWhatNameTownBorn {
            get {
                return ResourceManager.GetString("strWhatNameTownBorn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à When assigning roles the field Alternative Email is mandatory.
        /// </summary>
        public static string strWhenAssigningRolesAltEmailMandatory {
            get {
                return ResourceManager.GetString("strWhenAssigningRolesAltEmailMandatory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WHMCS Server Connector is compatible with all versions.
        /// </summary>
        public static string strWHMCSExNotes {
            get {
                return ResourceManager.GetString("strWHMCSExNotes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Windows.
        /// </summary>
        public static string strWindows {
            get {
                return ResourceManager.GetString("strWindows", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Windows License Key is not valid format, it should be xxxxx-xxxxx-xxxxx-xxxxx-xxxxx.
        /// </summary>
        public static string strWinLicenseKeyInvalidMsg {
            get {
                return ResourceManager.GetString("strWinLicenseKeyInvalidMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Wipe this device.
        /// </summary>
        public static string strWipeDevice {
            get {
                return ResourceManager.GetString("strWipeDevice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Wireless Provider Not Found for this Wireless Plan or All Active Wireless Providers are aleardy activated on This Mailbox.
        /// </summary>
        public static string strWirelessProviderNotFoundORAllActiveWirelessProviderAreAleardyActivatedOnThisMailbox {
            get {
                return ResourceManager.GetString("strWirelessProviderNotFoundORAllActiveWirelessProviderAreAleardyActivatedOnThisMailbox" +
                        "", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow.
        /// </summary>
        public static string strWorkflow {
            get {
                return ResourceManager.GetString("strWorkflow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Data.
        /// </summary>
        public static string strWorkflowData {
            get {
                return ResourceManager.GetString("strWorkflowData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Description.
        /// </summary>
        public static string strWorkflowDesc {
            get {
                return ResourceManager.GetString("strWorkflowDesc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Details.
        /// </summary>
        public static string strWorkflowDetails {
            get {
                return ResourceManager.GetString("strWorkflowDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Name.
        /// </summary>
        public static string strWorkflowName {
            get {
                return ResourceManager.GetString("strWorkflowName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Name is mandatory.
        /// </summary>
        public static string strWorkflowNameMandatory {
            get {
                return ResourceManager.GetString("strWorkflowNameMandatory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Remove Confirm Text.
        /// </summary>
        public static string strWorkflowRemoveConfirmText {
            get {
                return ResourceManager.GetString("strWorkflowRemoveConfirmText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Schedule date can not be earlier than current time.
        /// </summary>
        public static string strWorkflowScheduleEarlieThanCurrentTime {
            get {
                return ResourceManager.GetString("strWorkflowScheduleEarlieThanCurrentTime", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workflow Type.
        /// </summary>
        public static string strWorkflowType {
            get {
                return ResourceManager.GetString("strWorkflowType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workfolder Base Path.
        /// </summary>
        public static string strWorkfolderBasePath {
            get {
                return ResourceManager.GetString("strWorkfolderBasePath", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workfolder Providers.
        /// </summary>
        public static string strWorkfolderProviders {
            get {
                return ResourceManager.GetString("strWorkfolderProviders", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workfolder Servers.
        /// </summary>
        public static string strWorkfolderServers {
            get {
                return ResourceManager.GetString("strWorkfolderServers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Workfolder Size Cannot be less then used in MB.
        /// </summary>
        public static string strWorkfolderSizeMessageonEdit {
            get {
                return ResourceManager.GetString("strWorkfolderSizeMessageonEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Working on it.
        /// </summary>
        public static string strWorkingOnIt {
            get {
                return ResourceManager.GetString("strWorkingOnIt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Write.
        /// </summary>
        public static string StrWriteScope {
            get {
                return ResourceManager.GetString("StrWriteScope", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Write Scope containing.
        /// </summary>
        public static string StrWriteScopes {
            get {
                return ResourceManager.GetString("StrWriteScopes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à WWW Home Page.
        /// </summary>
        public static string strWWWHomePage {
            get {
                return ResourceManager.GetString("strWWWHomePage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Xelion ID.
        /// </summary>
        public static string strXelionID {
            get {
                return ResourceManager.GetString("strXelionID", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Yes.
        /// </summary>
        public static string strYes {
            get {
                return ResourceManager.GetString("strYes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Hello there! You do not have an Active Subscription and you can&apos;t submit a Ticket. Please Sign up.
        /// </summary>
        public static string strYouHaveNoActiveSubscriptionMsg {
            get {
                return ResourceManager.GetString("strYouHaveNoActiveSubscriptionMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Your Company Name.
        /// </summary>
        public static string StrYourCompanyName {
            get {
                return ResourceManager.GetString("StrYourCompanyName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Zip is not valid.
        /// </summary>
        public static string strZipIsNotValid {
            get {
                return ResourceManager.GetString("strZipIsNotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Zip / Postal Code is required.
        /// </summary>
        public static string strZipPostalCodeRequired {
            get {
                return ResourceManager.GetString("strZipPostalCodeRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Cancellation Request has approval pending.
        /// </summary>
        public static string SubCancelledApprovalPending {
            get {
                return ResourceManager.GetString("SubCancelledApprovalPending", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sub Category.
        /// </summary>
        public static string SubCategory {
            get {
                return ResourceManager.GetString("SubCategory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Max. Daily Credit Limit.
        /// </summary>
        public static string SubDCreditLimit {
            get {
                return ResourceManager.GetString("SubDCreditLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sub Domain cannot contain Spaces.
        /// </summary>
        public static string SubDomainCannotHaveSpaces {
            get {
                return ResourceManager.GetString("SubDomainCannotHaveSpaces", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sub Domain Required.
        /// </summary>
        public static string SubDomainRequired {
            get {
                return ResourceManager.GetString("SubDomainRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Max. Monthly Credit Limit.
        /// </summary>
        public static string SubMCreditLimit {
            get {
                return ResourceManager.GetString("SubMCreditLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Alerts.
        /// </summary>
        public static string SubsAlert {
            get {
                return ResourceManager.GetString("SubsAlert", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscriber Email Address.
        /// </summary>
        public static string SubsciberEmail {
            get {
                return ResourceManager.GetString("SubsciberEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscribe &amp; Create.
        /// </summary>
        public static string SubscribeAndCreate {
            get {
                return ResourceManager.GetString("SubscribeAndCreate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscribed Date.
        /// </summary>
        public static string Subscribed {
            get {
                return ResourceManager.GetString("Subscribed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscribers.
        /// </summary>
        public static string Subscribers {
            get {
                return ResourceManager.GetString("Subscribers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Id.
        /// </summary>
        public static string SubscriptionId {
            get {
                return ResourceManager.GetString("SubscriptionId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Information.
        /// </summary>
        public static string SubscriptionInformation {
            get {
                return ResourceManager.GetString("SubscriptionInformation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Key.
        /// </summary>
        public static string SubscriptionKey {
            get {
                return ResourceManager.GetString("SubscriptionKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Label.
        /// </summary>
        public static string SubscriptionLabel {
            get {
                return ResourceManager.GetString("SubscriptionLabel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription does not exists.
        /// </summary>
        public static string SubscriptionNotFound {
            get {
                return ResourceManager.GetString("SubscriptionNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Option.
        /// </summary>
        public static string SubscriptionOption {
            get {
                return ResourceManager.GetString("SubscriptionOption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Max. Credit Limit.
        /// </summary>
        public static string SubscriptionsCreditLimit {
            get {
                return ResourceManager.GetString("SubscriptionsCreditLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscriptions Report.
        /// </summary>
        public static string SubscriptionsReport {
            get {
                return ResourceManager.GetString("SubscriptionsReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Status.
        /// </summary>
        public static string SubscriptionStatus {
            get {
                return ResourceManager.GetString("SubscriptionStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Customer Credit Status.
        /// </summary>
        public static string SubscriptionSuspendNote {
            get {
                return ResourceManager.GetString("SubscriptionSuspendNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à [TopUp Notice] Important, Top Up Your Account To Avoid Suspension.
        /// </summary>
        public static string SubscriptionSuspendNote1 {
            get {
                return ResourceManager.GetString("SubscriptionSuspendNote1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à [Suspended] Notice for Suspended Service.
        /// </summary>
        public static string SubscriptionSuspendNote2 {
            get {
                return ResourceManager.GetString("SubscriptionSuspendNote2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Subscription Expires in.
        /// </summary>
        public static string SubsExpiresIn {
            get {
                return ResourceManager.GetString("SubsExpiresIn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sub Sites.
        /// </summary>
        public static string SubSites {
            get {
                return ResourceManager.GetString("SubSites", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suggest Alternatives.
        /// </summary>
        public static string SuggestAlternatives {
            get {
                return ResourceManager.GetString("SuggestAlternatives", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à You can add maximum 5 users in Super Administrator role on a single tenant. If you cross the max limit then the support might suspend your tenant to maintain the security recommendation..
        /// </summary>
        public static string SuperAdministratorRoleMax5Compliance {
            get {
                return ResourceManager.GetString("SuperAdministratorRoleMax5Compliance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Support.
        /// </summary>
        public static string Support {
            get {
                return ResourceManager.GetString("Support", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Support Department.
        /// </summary>
        public static string SupportDepartment {
            get {
                return ResourceManager.GetString("SupportDepartment", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Supported Authentication Types.
        /// </summary>
        public static string SupportedAuthenticationTypes {
            get {
                return ResourceManager.GetString("SupportedAuthenticationTypes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Support Phone Mobile.
        /// </summary>
        public static string SupportPhoneMobile {
            get {
                return ResourceManager.GetString("SupportPhoneMobile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspend AD Organization / BC.
        /// </summary>
        public static string suspendADOrg {
            get {
                return ResourceManager.GetString("suspendADOrg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspend Comment.
        /// </summary>
        public static string SuspendComment {
            get {
                return ResourceManager.GetString("SuspendComment", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspend CSP Sub.
        /// </summary>
        public static string SuspendCSPSub {
            get {
                return ResourceManager.GetString("SuspendCSPSub", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspended.
        /// </summary>
        public static string Suspended {
            get {
                return ResourceManager.GetString("Suspended", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspended Units.
        /// </summary>
        public static string SuspendedUnits {
            get {
                return ResourceManager.GetString("SuspendedUnits", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspend Mailbox Database Copy.
        /// </summary>
        public static string SuspendMailboxDatabaseCopy {
            get {
                return ResourceManager.GetString("SuspendMailboxDatabaseCopy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suspend RDS Hosting.
        /// </summary>
        public static string SuspendRDSHosting {
            get {
                return ResourceManager.GetString("SuspendRDSHosting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Access.
        /// </summary>
        public static string SyncAccess {
            get {
                return ResourceManager.GetString("SyncAccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Channels.
        /// </summary>
        public static string SyncAllChannels {
            get {
                return ResourceManager.GetString("SyncAllChannels", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Contacts with Microsoft CSP.
        /// </summary>
        public static string SyncAllContactsWithMicrosoftCSP {
            get {
                return ResourceManager.GetString("SyncAllContactsWithMicrosoftCSP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Groups with Microsoft CSP.
        /// </summary>
        public static string SyncAllGroupsWithMicrosoftCSP {
            get {
                return ResourceManager.GetString("SyncAllGroupsWithMicrosoftCSP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Sites.
        /// </summary>
        public static string SyncAllSPSites {
            get {
                return ResourceManager.GetString("SyncAllSPSites", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Teams.
        /// </summary>
        public static string SyncAllTeams {
            get {
                return ResourceManager.GetString("SyncAllTeams", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All Users with Microsoft CSP.
        /// </summary>
        public static string SyncAllUsersWithMicrosoftCSP {
            get {
                return ResourceManager.GetString("SyncAllUsersWithMicrosoftCSP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync All With Office365..
        /// </summary>
        public static string SyncAllWithO365 {
            get {
                return ResourceManager.GetString("SyncAllWithO365", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Channel.
        /// </summary>
        public static string SyncChannel {
            get {
                return ResourceManager.GetString("SyncChannel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Contact.
        /// </summary>
        public static string SyncContacts {
            get {
                return ResourceManager.GetString("SyncContacts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync DB With Backend.
        /// </summary>
        public static string SyncDatabaseWithBackend {
            get {
                return ResourceManager.GetString("SyncDatabaseWithBackend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Dial-In Conferencing Access.
        /// </summary>
        public static string SyncDialinConferenceAccess {
            get {
                return ResourceManager.GetString("SyncDialinConferenceAccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync DNS Zone.
        /// </summary>
        public static string SyncDNSZone {
            get {
                return ResourceManager.GetString("SyncDNSZone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Domains , Licenses, Roles &amp; Plans.
        /// </summary>
        public static string SyncDomainsLicensesPolicesRoles {
            get {
                return ResourceManager.GetString("SyncDomainsLicensesPolicesRoles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Synced.
        /// </summary>
        public static string Synced {
            get {
                return ResourceManager.GetString("Synced", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Syncing.
        /// </summary>
        public static string Syncing {
            get {
                return ResourceManager.GetString("Syncing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync job added successfully.
        /// </summary>
        public static string SyncJobAddedSuccessfully {
            get {
                return ResourceManager.GetString("SyncJobAddedSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Mail User.
        /// </summary>
        public static string SyncMailUser {
            get {
                return ResourceManager.GetString("SyncMailUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync the organization with its software licenses.&lt;br&gt;It&apos;s not quite as simple as that due to cross subscription changes and the complications it causes when dealing with 3rd party vendors wanting to modify our reseller licensing on existing organizations..
        /// </summary>
        public static string SyncOrgNote {
            get {
                return ResourceManager.GetString("SyncOrgNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Synchronizing RGS.
        /// </summary>
        public static string SyncRGSNote {
            get {
                return ResourceManager.GetString("SyncRGSNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync SFB Users From Backend.
        /// </summary>
        public static string SyncSFBUsersFromBackend {
            get {
                return ResourceManager.GetString("SyncSFBUsersFromBackend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Share Name.
        /// </summary>
        public static string SyncShareName {
            get {
                return ResourceManager.GetString("SyncShareName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Share Path.
        /// </summary>
        public static string SyncSharePath {
            get {
                return ResourceManager.GetString("SyncSharePath", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Single Site.
        /// </summary>
        public static string SyncSingleSPSite {
            get {
                return ResourceManager.GetString("SyncSingleSPSite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync State Upgrade Time.
        /// </summary>
        public static string SyncStateUpgradeTime {
            get {
                return ResourceManager.GetString("SyncStateUpgradeTime", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Status.
        /// </summary>
        public static string SyncStatus {
            get {
                return ResourceManager.GetString("SyncStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Team.
        /// </summary>
        public static string SyncTeam {
            get {
                return ResourceManager.GetString("SyncTeam", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Team Channels.
        /// </summary>
        public static string SyncTeamChannels {
            get {
                return ResourceManager.GetString("SyncTeamChannels", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Time.
        /// </summary>
        public static string SyncTime {
            get {
                return ResourceManager.GetString("SyncTime", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Time Stamp.
        /// </summary>
        public static string SyncTimeStamp {
            get {
                return ResourceManager.GetString("SyncTimeStamp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync VM.
        /// </summary>
        public static string SyncVM {
            get {
                return ResourceManager.GetString("SyncVM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync With O365.
        /// </summary>
        public static string SyncWithO365 {
            get {
                return ResourceManager.GetString("SyncWithO365", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à System Audit Logs loaded.
        /// </summary>
        public static string SystemAuditLogsLoaded {
            get {
                return ResourceManager.GetString("SystemAuditLogsLoaded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Target Name Authoritative.
        /// </summary>
        public static string targetNameAuthoritative {
            get {
                return ResourceManager.GetString("targetNameAuthoritative", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Target Organization.
        /// </summary>
        public static string TargetOrganization {
            get {
                return ResourceManager.GetString("TargetOrganization", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tariff Details.
        /// </summary>
        public static string TariffDetails {
            get {
                return ResourceManager.GetString("TariffDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tariffs.
        /// </summary>
        public static string Tariffs {
            get {
                return ResourceManager.GetString("Tariffs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Task Category.
        /// </summary>
        public static string TaskCategory {
            get {
                return ResourceManager.GetString("TaskCategory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à You are being charged a shifted VAT of &lt;b&gt;{0}%&lt;/b&gt;.
        /// </summary>
        public static string TaxVATShifted {
            get {
                return ResourceManager.GetString("TaxVATShifted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Teams Calling Signup Request.
        /// </summary>
        public static string TeamsCallingSignupRequest {
            get {
                return ResourceManager.GetString("TeamsCallingSignupRequest", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Team Status.
        /// </summary>
        public static string TeamStatus {
            get {
                return ResourceManager.GetString("TeamStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Teams Voice.
        /// </summary>
        public static string TeamsVoice {
            get {
                return ResourceManager.GetString("TeamsVoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Technical Contact ID.
        /// </summary>
        public static string TechContactId {
            get {
                return ResourceManager.GetString("TechContactId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Technical.
        /// </summary>
        public static string Technical {
            get {
                return ResourceManager.GetString("Technical", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Technical Email.
        /// </summary>
        public static string TechnicalEmail {
            get {
                return ResourceManager.GetString("TechnicalEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Telephony.
        /// </summary>
        public static string Telephony {
            get {
                return ResourceManager.GetString("Telephony", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Template.
        /// </summary>
        public static string Template {
            get {
                return ResourceManager.GetString("Template", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Template Group.
        /// </summary>
        public static string TemplateGroup {
            get {
                return ResourceManager.GetString("TemplateGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Template not found.
        /// </summary>
        public static string TemplateNotFound {
            get {
                return ResourceManager.GetString("TemplateNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Template Required.
        /// </summary>
        public static string TemplateRequired {
            get {
                return ResourceManager.GetString("TemplateRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Temp URL Management Allowed.
        /// </summary>
        public static string TempURLManageAllowed {
            get {
                return ResourceManager.GetString("TempURLManageAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Admin.
        /// </summary>
        public static string TenantAdmin {
            get {
                return ResourceManager.GetString("TenantAdmin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant API Key.
        /// </summary>
        public static string TenantAPIKey {
            get {
                return ResourceManager.GetString("TenantAPIKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Detail.
        /// </summary>
        public static string TenantDetail {
            get {
                return ResourceManager.GetString("TenantDetail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Customer Services cannot be enabled, until the first successful sync get completes.
        /// </summary>
        public static string TenantFirstSyncAlert {
            get {
                return ResourceManager.GetString("TenantFirstSyncAlert", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Groups.
        /// </summary>
        public static string TenantGroups {
            get {
                return ResourceManager.GetString("TenantGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant ID.
        /// </summary>
        public static string TenantId {
            get {
                return ResourceManager.GetString("TenantId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant&apos;s ID which is an SPNP Tenant, should be set on LOD (Linked Company) from backend.
        /// </summary>
        public static string TenantIDCSPPart {
            get {
                return ResourceManager.GetString("TenantIDCSPPart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Management.
        /// </summary>
        public static string TenantManagement {
            get {
                return ResourceManager.GetString("TenantManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à App passwords can be used with Outlook, Mail App and other apps to sign into your Microsoft account. App passwords are usually 16-digit codes generated in the &lt;a href=&quot;https://account.microsoft.com/security&quot; target=&quot;_blank&quot;&gt;Microsoft account security&lt;/a&gt;, not the current password to your Microsoft account..
        /// </summary>
        public static string TenantMFAAppPasswordNote {
            get {
                return ResourceManager.GetString("TenantMFAAppPasswordNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Name.
        /// </summary>
        public static string TenantName {
            get {
                return ResourceManager.GetString("TenantName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Name already exists.
        /// </summary>
        public static string TenantNameAlreadyExists {
            get {
                return ResourceManager.GetString("TenantNameAlreadyExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Password Policy.
        /// </summary>
        public static string TenantPasswordPolicy {
            get {
                return ResourceManager.GetString("TenantPasswordPolicy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant REST API URL.
        /// </summary>
        public static string TenantRESTAPIURL {
            get {
                return ResourceManager.GetString("TenantRESTAPIURL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenants.
        /// </summary>
        public static string Tenants {
            get {
                return ResourceManager.GetString("Tenants", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenants Listing.
        /// </summary>
        public static string TenantsListing {
            get {
                return ResourceManager.GetString("TenantsListing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tenant Sync Completed.
        /// </summary>
        public static string TenantSyncCompletedEmail {
            get {
                return ResourceManager.GetString("TenantSyncCompletedEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Term Duration.
        /// </summary>
        public static string TermDuration {
            get {
                return ResourceManager.GetString("TermDuration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Terminal ID.
        /// </summary>
        public static string TerminalID {
            get {
                return ResourceManager.GetString("TerminalID", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Terminate On Warning.
        /// </summary>
        public static string TerminateOnWarning {
            get {
                return ResourceManager.GetString("TerminateOnWarning", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Terms &amp; Conditions.
        /// </summary>
        public static string TermsAndConditions {
            get {
                return ResourceManager.GetString("TermsAndConditions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Terms N Cond.
        /// </summary>
        public static string TermsNCond {
            get {
                return ResourceManager.GetString("TermsNCond", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Customer must accept the Terms &amp; Conditions &amp; Policies.
        /// </summary>
        public static string TermsNConditionsPoliciesCompliance {
            get {
                return ResourceManager.GetString("TermsNConditionsPoliciesCompliance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Terms Of Use.
        /// </summary>
        public static string TermsOfUse {
            get {
                return ResourceManager.GetString("TermsOfUse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Test.
        /// </summary>
        public static string Test {
            get {
                return ResourceManager.GetString("Test", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Test API Key.
        /// </summary>
        public static string TestAPIKey {
            get {
                return ResourceManager.GetString("TestAPIKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Test Connection.
        /// </summary>
        public static string TestConnection {
            get {
                return ResourceManager.GetString("TestConnection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Test  Endpoint Connectivity.
        /// </summary>
        public static string TestEndpointConnectivity {
            get {
                return ResourceManager.GetString("TestEndpointConnectivity", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Test Service.
        /// </summary>
        public static string TestService {
            get {
                return ResourceManager.GetString("TestService", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Text Messaging.
        /// </summary>
        public static string TextMessaging {
            get {
                return ResourceManager.GetString("TextMessaging", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Text to show if Cheque is selected.
        /// </summary>
        public static string TexttoshowifChequeisselected {
            get {
                return ResourceManager.GetString("TexttoshowifChequeisselected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Text to show if Draft is selected.
        /// </summary>
        public static string TexttoshowifDraftisselected {
            get {
                return ResourceManager.GetString("TexttoshowifDraftisselected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TFAS.
        /// </summary>
        public static string TFAS {
            get {
                return ResourceManager.GetString("TFAS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à The folder.
        /// </summary>
        public static string TheFolder {
            get {
                return ResourceManager.GetString("TheFolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Themes.
        /// </summary>
        public static string Themes {
            get {
                return ResourceManager.GetString("Themes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à The Netherlands.
        /// </summary>
        public static string TheNetherlands {
            get {
                return ResourceManager.GetString("TheNetherlands", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à These are usually Exchange address.
        /// </summary>
        public static string TheseAreUsuallyExchangeAddress {
            get {
                return ResourceManager.GetString("TheseAreUsuallyExchangeAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Third Party Authentication.
        /// </summary>
        public static string thirdPartyAuthentication {
            get {
                return ResourceManager.GetString("thirdPartyAuthentication", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 3rd Party to CP Import.
        /// </summary>
        public static string ThirdPartyCPImportWizard {
            get {
                return ResourceManager.GetString("ThirdPartyCPImportWizard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 3rd Party Import.
        /// </summary>
        public static string ThirdPartyImport {
            get {
                return ResourceManager.GetString("ThirdPartyImport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Thirty Days.
        /// </summary>
        public static string ThirtyDays {
            get {
                return ResourceManager.GetString("ThirtyDays", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à This key will be used if you were not shown your key.
        /// </summary>
        public static string ThisKeyWillbeUsed {
            get {
                return ResourceManager.GetString("ThisKeyWillbeUsed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à This security code is temporary and will be valid only for 2 minutes.
        /// </summary>
        public static string ThisSecurityCode {
            get {
                return ResourceManager.GetString("ThisSecurityCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Thread Name.
        /// </summary>
        public static string ThreadName {
            get {
                return ResourceManager.GetString("ThreadName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sync Thread queued to run..
        /// </summary>
        public static string threadQueuedToRun {
            get {
                return ResourceManager.GetString("threadQueuedToRun", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Threads Manager.
        /// </summary>
        public static string ThreadsManager {
            get {
                return ResourceManager.GetString("ThreadsManager", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Thread status .
        /// </summary>
        public static string threadStatus {
            get {
                return ResourceManager.GetString("threadStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Three Months Ago.
        /// </summary>
        public static string ThreeMonthsAgo {
            get {
                return ResourceManager.GetString("ThreeMonthsAgo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Throttling Policy.
        /// </summary>
        public static string ThrottlingPolicy {
            get {
                return ResourceManager.GetString("ThrottlingPolicy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Through.
        /// </summary>
        public static string Through {
            get {
                return ResourceManager.GetString("Through", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Thumbnail Image.
        /// </summary>
        public static string ThumNailImage {
            get {
                return ResourceManager.GetString("ThumNailImage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Are you sure to delete this ticket.
        /// </summary>
        public static string TicketDeleteCofirmation {
            get {
                return ResourceManager.GetString("TicketDeleteCofirmation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Time Interval in Seconds.
        /// </summary>
        public static string timeIntervalInSeconds {
            get {
                return ResourceManager.GetString("timeIntervalInSeconds", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Time Management.
        /// </summary>
        public static string TimeManagement {
            get {
                return ResourceManager.GetString("TimeManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Times To Repeat is Mandatory.
        /// </summary>
        public static string TimesToRepeatMandatory {
            get {
                return ResourceManager.GetString("TimesToRepeatMandatory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Title.
        /// </summary>
        public static string Title {
            get {
                return ResourceManager.GetString("Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TLD Name.
        /// </summary>
        public static string TLDName {
            get {
                return ResourceManager.GetString("TLDName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à To.
        /// </summary>
        public static string To {
            get {
                return ResourceManager.GetString("To", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à to F-A Authentication.
        /// </summary>
        public static string ToFAAuth {
            get {
                return ResourceManager.GetString("ToFAAuth", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à to import CRM organization.
        /// </summary>
        public static string ToImportCRMOrganization {
            get {
                return ResourceManager.GetString("ToImportCRMOrganization", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Token Expires In.
        /// </summary>
        public static string TokenExpiresIn {
            get {
                return ResourceManager.GetString("TokenExpiresIn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Toll number is required.
        /// </summary>
        public static string TollRequired {
            get {
                return ResourceManager.GetString("TollRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Too Many Downloads.
        /// </summary>
        public static string TooManyDownloads {
            get {
                return ResourceManager.GetString("TooManyDownloads", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Top &apos;N&apos; by Size.
        /// </summary>
        public static string TopNBigGroups {
            get {
                return ResourceManager.GetString("TopNBigGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Active Mailboxes.
        /// </summary>
        public static string TotalActiveMailboxes {
            get {
                return ResourceManager.GetString("TotalActiveMailboxes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total (After Coupon &amp; Discount).
        /// </summary>
        public static string TotalAfterCouponDiscount {
            get {
                return ResourceManager.GetString("TotalAfterCouponDiscount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Batches.
        /// </summary>
        public static string TotalBatches {
            get {
                return ResourceManager.GetString("TotalBatches", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Charges For This Invoice.
        /// </summary>
        public static string TotalChargesForThisInvoice {
            get {
                return ResourceManager.GetString("TotalChargesForThisInvoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Count.
        /// </summary>
        public static string TotalCount {
            get {
                return ResourceManager.GetString("TotalCount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Disabled Mailboxes.
        /// </summary>
        public static string TotalDisabledMailboxes {
            get {
                return ResourceManager.GetString("TotalDisabledMailboxes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Document Libraries.
        /// </summary>
        public static string TotalDocumentLibraries {
            get {
                return ResourceManager.GetString("TotalDocumentLibraries", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Email Domains.
        /// </summary>
        public static string TotalDomains {
            get {
                return ResourceManager.GetString("TotalDomains", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total (excl. VAT).
        /// </summary>
        public static string TotalexclVAT {
            get {
                return ResourceManager.GetString("TotalexclVAT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Groups.
        /// </summary>
        public static string TotalGroups {
            get {
                return ResourceManager.GetString("TotalGroups", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Lists.
        /// </summary>
        public static string TotalLists {
            get {
                return ResourceManager.GetString("TotalLists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Mailboxes.
        /// </summary>
        public static string TotalMailboxes {
            get {
                return ResourceManager.GetString("TotalMailboxes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Mails.
        /// </summary>
        public static string TotalMails {
            get {
                return ResourceManager.GetString("TotalMails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Pages.
        /// </summary>
        public static string TotalPages {
            get {
                return ResourceManager.GetString("TotalPages", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Payments For This Invoice.
        /// </summary>
        public static string TotalPaymentsForThisInvoice {
            get {
                return ResourceManager.GetString("TotalPaymentsForThisInvoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total RAM in GBs.
        /// </summary>
        public static string TotalRAMInGBs {
            get {
                return ResourceManager.GetString("TotalRAMInGBs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Space in GB.
        /// </summary>
        public static string TotalSpaceInGB {
            get {
                return ResourceManager.GetString("TotalSpaceInGB", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Total Sub Sites.
        /// </summary>
        public static string TotalSubSites {
            get {
                return ResourceManager.GetString("TotalSubSites", resourceCulture);
            }
        }
    }
}
