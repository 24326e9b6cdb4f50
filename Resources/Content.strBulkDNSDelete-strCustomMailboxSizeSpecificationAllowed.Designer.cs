namespace Resources {
    using System;
    
    
    public partial class Content {
        
        /// <summary>
        ///   Looks up a localized string similar to Delete.
        /// </summary>
        public static string strBulkDNSDelete {
            get {
                return ResourceManager.GetString("strBulkDNSDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Edit.
        /// </summary>
        public static string strBulkDNSEdit {
            get {
                return ResourceManager.GetString("strBulkDNSEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Delete.
        /// </summary>
        public static string strBulkDNSZonesDelete {
            get {
                return ResourceManager.GetString("strBulkDNSZonesDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable.
        /// </summary>
        public static string strBulkEnable {
            get {
                return ResourceManager.GetString("strBulkEnable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import.
        /// </summary>
        public static string strBulkImportChannels {
            get {
                return ResourceManager.GetString("strBulkImportChannels", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import.
        /// </summary>
        public static string strBulkImportTeams {
            get {
                return ResourceManager.GetString("strBulkImportTeams", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Index update.
        /// </summary>
        public static string strBulkIndexUpdate {
            get {
                return ResourceManager.GetString("strBulkIndexUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar To export a PST selecting this option will run the PST mailbox export.
        /// </summary>
        public static string strBulkPSTExportConfirmationNote {
            get {
                return ResourceManager.GetString("strBulkPSTExportConfirmationNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove.
        /// </summary>
        public static string strBulkRemoveNumberorExtension {
            get {
                return ResourceManager.GetString("strBulkRemoveNumberorExtension", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bundle.
        /// </summary>
        public static string strBundle {
            get {
                return ResourceManager.GetString("strBundle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Purchase.
        /// </summary>
        public static string strBundleAddonPurchase {
            get {
                return ResourceManager.GetString("strBundleAddonPurchase", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bundle is not available for purchase.
        /// </summary>
        public static string strBundleIsNotAvailable {
            get {
                return ResourceManager.GetString("strBundleIsNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to make sure that the invoice for purchase of this offer/bundle is not generated if vendor cannot bill for it.
        /// </summary>
        public static string strBundleIssue {
            get {
                return ResourceManager.GetString("strBundleIssue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bundle Price for Resellers.
        /// </summary>
        public static string strBundlePriceforResellers {
            get {
                return ResourceManager.GetString("strBundlePriceforResellers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bundles.
        /// </summary>
        public static string strBundles {
            get {
                return ResourceManager.GetString("strBundles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Business.
        /// </summary>
        public static string strBusiness {
            get {
                return ResourceManager.GetString("strBusiness", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Buy Add-on.
        /// </summary>
        public static string strBuyAddon {
            get {
                return ResourceManager.GetString("strBuyAddon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to By category.
        /// </summary>
        public static string StrByCategory {
            get {
                return ResourceManager.GetString("StrByCategory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to By level.
        /// </summary>
        public static string StrByLevel {
            get {
                return ResourceManager.GetString("StrByLevel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to By renewal.
        /// </summary>
        public static string StrByRenewal {
            get {
                return ResourceManager.GetString("StrByRenewal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to By status.
        /// </summary>
        public static string StrByStatus {
            get {
                return ResourceManager.GetString("StrByStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bytes Transferred.
        /// </summary>
        public static string StrBytesTransferred {
            get {
                return ResourceManager.GetString("StrBytesTransferred", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to By type.
        /// </summary>
        public static string StrByType {
            get {
                return ResourceManager.GetString("StrByType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Calculate Now.
        /// </summary>
        public static string strCalculateNow {
            get {
                return ResourceManager.GetString("strCalculateNow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Calendar.
        /// </summary>
        public static string strCalendar {
            get {
                return ResourceManager.GetString("strCalendar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Call Costs Exc. VAT.
        /// </summary>
        public static string strCallCostsExclVAT {
            get {
                return ResourceManager.GetString("strCallCostsExclVAT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Call forwarding should be disabled in case you&apos;re assigning call forwarding to any other feature.
        /// </summary>
        public static string strCallForwardingMsg {
            get {
                return ResourceManager.GetString("strCallForwardingMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Call queue.
        /// </summary>
        public static string strCallQueue {
            get {
                return ResourceManager.GetString("strCallQueue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Call rate plan.
        /// </summary>
        public static string strCallRatePlan {
            get {
                return ResourceManager.GetString("strCallRatePlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Update selected call rate plans.
        /// </summary>
        public static string strCallRatePlanUpdate {
            get {
                return ResourceManager.GetString("strCallRatePlanUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Call Records.
        /// </summary>
        public static string strCallRecords {
            get {
                return ResourceManager.GetString("strCallRecords", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Calls.
        /// </summary>
        public static string strCalls {
            get {
                return ResourceManager.GetString("strCalls", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel.
        /// </summary>
        public static string strCancel {
            get {
                return ResourceManager.GetString("strCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Retry failed jobs.
        /// </summary>
        public static string strCancelFailedJobs {
            get {
                return ResourceManager.GetString("strCancelFailedJobs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Hosted voice cancellation.
        /// </summary>
        public static string strCancelHostedVoice {
            get {
                return ResourceManager.GetString("strCancelHostedVoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancelled.
        /// </summary>
        public static string strCancelled {
            get {
                return ResourceManager.GetString("strCancelled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancelled/Expired.
        /// </summary>
        public static string strCancelledOrExpired {
            get {
                return ResourceManager.GetString("strCancelledOrExpired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel mailbox creation tasks.
        /// </summary>
        public static string StrCancelMailboxCreateJobError {
            get {
                return ResourceManager.GetString("StrCancelMailboxCreateJobError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel move.
        /// </summary>
        public static string strCancelMove {
            get {
                return ResourceManager.GetString("strCancelMove", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancelation request sent to Microsoft 365, please wait for 30 minutes before trying to change again.
        /// </summary>
        public static string strCancelO365CommandText {
            get {
                return ResourceManager.GetString("strCancelO365CommandText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You can not kill your own session if you are not Site Administrator.
        /// </summary>
        public static string strCanKillOwnSession {
            get {
                return ResourceManager.GetString("strCanKillOwnSession", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The operation cannot be performed at the moment, try again after 20 minutes. It is because, the subscription is on-hold/suspended..
        /// </summary>
        public static string strCanNotBeManagedDueToOnHoldSuspended {
            get {
                return ResourceManager.GetString("strCanNotBeManagedDueToOnHoldSuspended", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Can&apos;t connect to database server.
        /// </summary>
        public static string strCanNotConnectToDBServer {
            get {
                return ResourceManager.GetString("strCanNotConnectToDBServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to You cannot enter the same account as the &apos;Forward To&apos; address for the mailbox.
        /// </summary>
        public static string strCannotSetForwardingAddressForAMailboxToItself {
            get {
                return ResourceManager.GetString("strCannotSetForwardingAddressForAMailboxToItself", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Self-service password reset is not configured for the company, which is why all checkboxes for password reset settings are top-greyed.
        /// </summary>
        public static string strCanResetPasswordRecovNotConfig {
            get {
                return ResourceManager.GetString("strCanResetPasswordRecovNotConfig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cant&apos;t Mark/UnMark email for NDR because this option is only applicable on mail messages having NATTED contents..
        /// </summary>
        public static string strCantMarkNattedMsg {
            get {
                return ResourceManager.GetString("strCantMarkNattedMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cant not remove collection..
        /// </summary>
        public static string strCantNotRemoveCollection {
            get {
                return ResourceManager.GetString("strCantNotRemoveCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cant remove collection..
        /// </summary>
        public static string strCantRemoceCollection {
            get {
                return ResourceManager.GetString("strCantRemoceCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cant remove subscriber..
        /// </summary>
        public static string strCantRemoveSubscriber {
            get {
                return ResourceManager.GetString("strCantRemoveSubscriber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Card Expiry.
        /// </summary>
        public static string strCardExpiry {
            get {
                return ResourceManager.GetString("strCardExpiry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cardholder Name is required.
        /// </summary>
        public static string strCardholderNameRequired {
            get {
                return ResourceManager.GetString("strCardholderNameRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Card Number is required.
        /// </summary>
        public static string strCardNumberRequired {
            get {
                return ResourceManager.GetString("strCardNumberRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Card Type.
        /// </summary>
        public static string strCardType {
            get {
                return ResourceManager.GetString("strCardType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cascade setting for all resellers.
        /// </summary>
        public static string strCascadesettingforallresellers {
            get {
                return ResourceManager.GetString("strCascadesettingforallresellers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CASK.
        /// </summary>
        public static string strCASK {
            get {
                return ResourceManager.GetString("strCASK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Categories.
        /// </summary>
        public static string strCategories {
            get {
                return ResourceManager.GetString("strCategories", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Category aleady exists with given name.
        /// </summary>
        public static string strCategoryAlreadyExists {
            get {
                return ResourceManager.GetString("strCategoryAlreadyExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Category Name.
        /// </summary>
        public static string strCategoryName {
            get {
                return ResourceManager.GetString("strCategoryName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CC.
        /// </summary>
        public static string strCC {
            get {
                return ResourceManager.GetString("strCC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cloud Communications.
        /// </summary>
        public static string StrCCCPortalTItle {
            get {
                return ResourceManager.GetString("StrCCCPortalTItle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to C/Cost Exc. VAT.
        /// </summary>
        public static string StrCCostExclVat {
            get {
                return ResourceManager.GetString("StrCCostExclVat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CEBU CO Area.
        /// </summary>
        public static string strCEBUCOArea {
            get {
                return ResourceManager.GetString("strCEBUCOArea", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Certificate.
        /// </summary>
        public static string StrCertificate {
            get {
                return ResourceManager.GetString("StrCertificate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Change allowed.
        /// </summary>
        public static string strChangeBandwidthAllowed {
            get {
                return ResourceManager.GetString("strChangeBandwidthAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Change Details.
        /// </summary>
        public static string StrChangeDetails {
            get {
                return ResourceManager.GetString("StrChangeDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Changes Scheduled.
        /// </summary>
        public static string StrChangesScheduledOnRenewal {
            get {
                return ResourceManager.GetString("StrChangesScheduledOnRenewal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Channel.
        /// </summary>
        public static string strChannel {
            get {
                return ResourceManager.GetString("strChannel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Channel name already exists.
        /// </summary>
        public static string strChannelExists {
            get {
                return ResourceManager.GetString("strChannelExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to File upload is already in progress, please wait until current process completed.
        /// </summary>
        public static string strChannelIsPending {
            get {
                return ResourceManager.GetString("strChannelIsPending", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please enter channel name.
        /// </summary>
        public static string strChannelNameRequired {
            get {
                return ResourceManager.GetString("strChannelNameRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Channels.
        /// </summary>
        public static string strChannels {
            get {
                return ResourceManager.GetString("strChannels", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Charged from date.
        /// </summary>
        public static string strChargedFromDate {
            get {
                return ResourceManager.GetString("strChargedFromDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Charged to date.
        /// </summary>
        public static string strChargedToDate {
            get {
                return ResourceManager.GetString("strChargedToDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar To check sync first, a record in AD forest should already exists with same mailnick-name as subscriber email alias, else AD forest check will fail..
        /// </summary>
        public static string strCheckErrorOne {
            get {
                return ResourceManager.GetString("strCheckErrorOne", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar To check if CRM information is present for a customer/reseller, CRM verification should be enabled and customer/reseller should be syncd with CRM..
        /// </summary>
        public static string strCheckErrorThree {
            get {
                return ResourceManager.GetString("strCheckErrorThree", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar To check for a record in AD Forest, atleast one sync should have happened, atleast one sync means that while login to fusebill atleast one account creation should have been attempted..
        /// </summary>
        public static string strCheckErrorTwo {
            get {
                return ResourceManager.GetString("strCheckErrorTwo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Check Failed.
        /// </summary>
        public static string strCheckFailed {
            get {
                return ResourceManager.GetString("strCheckFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Check Items.
        /// </summary>
        public static string strCheckItems {
            get {
                return ResourceManager.GetString("strCheckItems", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Check point Time Limit.
        /// </summary>
        public static string strCheckpointLimit {
            get {
                return ResourceManager.GetString("strCheckpointLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar check point time is shown in UTC, adjust your local time with UTC time.
        /// </summary>
        public static string strCheckPointNote {
            get {
                return ResourceManager.GetString("strCheckPointNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to check points last verified.
        /// </summary>
        public static string strCheckpoints {
            get {
                return ResourceManager.GetString("strCheckpoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to To check SmartHost to be set in Mailbox Sync table for key.
        /// </summary>
        public static string strCheckSMSforKey {
            get {
                return ResourceManager.GetString("strCheckSMSforKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear Browser Cache.
        /// </summary>
        public static string strClearBrowserCache {
            get {
                return ResourceManager.GetString("strClearBrowserCache", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to clear data after.
        /// </summary>
        public static string strClearDataAfter {
            get {
                return ResourceManager.GetString("strClearDataAfter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Clear Instructions.
        /// </summary>
        public static string StrClearInstructions {
            get {
                return ResourceManager.GetString("StrClearInstructions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error while processing your request. Please try again later.
        /// </summary>
        public static string StrClearInstructionsErrorMsg {
            get {
                return ResourceManager.GetString("StrClearInstructionsErrorMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your request is in process. You will receive an email on request completion.
        /// </summary>
        public static string StrClearInstructionsSuccessMsg {
            get {
                return ResourceManager.GetString("StrClearInstructionsSuccessMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click for details.
        /// </summary>
        public static string strClick4Details {
            get {
                return ResourceManager.GetString("strClick4Details", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click link to generate Authentication Code.
        /// </summary>
        public static string strClickLinkAuthCode {
            get {
                return ResourceManager.GetString("strClickLinkAuthCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please save and Click this wizard link for configuring Skype 4B..
        /// </summary>
        public static string strClickLinkForSkype4B {
            get {
                return ResourceManager.GetString("strClickLinkForSkype4B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click OK to fix the selected subscriptions.
        /// </summary>
        public static string strClickToFixHomePage {
            get {
                return ResourceManager.GetString("strClickToFixHomePage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click here to sync the business units to the cloud. This may take a few seconds depending on the volume of the business units. .
        /// </summary>
        public static string strClickToSyncBUs {
            get {
                return ResourceManager.GetString("strClickToSyncBUs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click here to sync the users to the cloud. This may take a few seconds depending on the volume of the users. .
        /// </summary>
        public static string strClickToSyncUsers {
            get {
                return ResourceManager.GetString("strClickToSyncUsers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cloud PBX.
        /// </summary>
        public static string strCloudPBX {
            get {
                return ResourceManager.GetString("strCloudPBX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cloud PBX Enabled.
        /// </summary>
        public static string strCloudPBXEnabled {
            get {
                return ResourceManager.GetString("strCloudPBXEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cloud PBX Bundle.
        /// </summary>
        public static string strCloudPBXPurchaseBundle {
            get {
                return ResourceManager.GetString("strCloudPBXPurchaseBundle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cluster.
        /// </summary>
        public static string strCluster {
            get {
                return ResourceManager.GetString("strCluster", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please enter valid cluster name.
        /// </summary>
        public static string strClusterNameisnotvalid {
            get {
                return ResourceManager.GetString("strClusterNameisnotvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Comma separated domain names.
        /// </summary>
        public static string strCommaSepDomainNames {
            get {
                return ResourceManager.GetString("strCommaSepDomainNames", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Comma separated domain names/SLDs.
        /// </summary>
        public static string strCommaSepDomainNamesSLDs {
            get {
                return ResourceManager.GetString("strCommaSepDomainNamesSLDs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Constant Value of PickList item (Comma Seperated Values).
        /// </summary>
        public static string strCommaSepratedValues {
            get {
                return ResourceManager.GetString("strCommaSepratedValues", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Commercial SaaS Product.
        /// </summary>
        public static string StrCommercialSaaSProduct {
            get {
                return ResourceManager.GetString("StrCommercialSaaSProduct", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to If commission is enabled for reseller agreement, payment terms will not be applicable..
        /// </summary>
        public static string strCommissionResellerAgrTermMsg {
            get {
                return ResourceManager.GetString("strCommissionResellerAgrTermMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Old Domain.
        /// </summary>
        public static string strCommonDomain {
            get {
                return ResourceManager.GetString("strCommonDomain", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company name in CoC.
        /// </summary>
        public static string strCompanyNameInCOC {
            get {
                return ResourceManager.GetString("strCompanyNameInCOC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company Name Mandatory.
        /// </summary>
        public static string strCompanyNameMandatory {
            get {
                return ResourceManager.GetString("strCompanyNameMandatory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company Name is required.
        /// </summary>
        public static string strCompanyNameRequired {
            get {
                return ResourceManager.GetString("strCompanyNameRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company registration number.
        /// </summary>
        public static string strCompanyRegistrationNumber {
            get {
                return ResourceManager.GetString("strCompanyRegistrationNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Complete After.
        /// </summary>
        public static string strCompleteAfter {
            get {
                return ResourceManager.GetString("strCompleteAfter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Compliance.
        /// </summary>
        public static string strCompliance {
            get {
                return ResourceManager.GetString("strCompliance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conferencing policies not found for the tenant in Microsoft 365..
        /// </summary>
        public static string strConferencingPoliciesNotFoundForTheResellerSubscription {
            get {
                return ResourceManager.GetString("strConferencingPoliciesNotFoundForTheResellerSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuring... please wait.
        /// </summary>
        public static string strConfigInProcess {
            get {
                return ResourceManager.GetString("strConfigInProcess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configure Tax Zones.
        /// </summary>
        public static string strConfigTaxZones {
            get {
                return ResourceManager.GetString("strConfigTaxZones", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configuration.
        /// </summary>
        public static string strConfiguration {
            get {
                return ResourceManager.GetString("strConfiguration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configure As Trunk Port.
        /// </summary>
        public static string StrConfigureAsTrunkPort {
            get {
                return ResourceManager.GetString("StrConfigureAsTrunkPort", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configured.
        /// </summary>
        public static string strConfigured {
            get {
                return ResourceManager.GetString("strConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configure Direct Routing.
        /// </summary>
        public static string strConfigureDirectRouting {
            get {
                return ResourceManager.GetString("strConfigureDirectRouting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Configure SmartHost.
        /// </summary>
        public static string strConfigureSmartHost {
            get {
                return ResourceManager.GetString("strConfigureSmartHost", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Note: If you do not update the Public IP immediately, your service may become non-compliant with local regulations. Please make sure you update the Public IP promptly.
        ///Note: If your Public IP is updated automatically based on your device location, changing your device settings to perform a fix location may change your IP address.
        ///In some cases, it may take up to 24 hours for service  [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strConfirmMsgOnFixSecurityPermission {
            get {
                return ResourceManager.GetString("strConfirmMsgOnFixSecurityPermission", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Requestor .
        /// </summary>
        public static string strConflictingCreatorDeniedList {
            get {
                return ResourceManager.GetString("strConflictingCreatorDeniedList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conflict survey response MailItems.
        /// </summary>
        public static string strConflictPercentageAllowed {
            get {
                return ResourceManager.GetString("strConflictPercentageAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Connect Mailbox.
        /// </summary>
        public static string strConnectMailbox {
            get {
                return ResourceManager.GetString("strConnectMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mail connector with same cost already exists for same domain. Please assign different cost to make your entry unique or Reset the exiting jobs.
        /// </summary>
        public static string StrConnectorCostError {
            get {
                return ResourceManager.GetString("StrConnectorCostError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mail connector with same name already exists for same domain. Please assign different Name to make your entry unique or Reset the exiting jobs.
        /// </summary>
        public static string strConnectorNameExist {
            get {
                return ResourceManager.GetString("strConnectorNameExist", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mail connector with same smart host already exists for same domain. Please assign different smart host to make your entry unique or Reset the exiting jobs.
        /// </summary>
        public static string strConnectorWithSameSmartHost {
            get {
                return ResourceManager.GetString("strConnectorWithSameSmartHost", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error in generating consent URL for the resellers.
        /// </summary>
        public static string StrConsentError {
            get {
                return ResourceManager.GetString("StrConsentError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to One or more resellers have accepted consent and granted the required permissions.
        /// </summary>
        public static string StrConsentGrantedSuccessfully {
            get {
                return ResourceManager.GetString("StrConsentGrantedSuccessfully", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invalid request.
        /// </summary>
        public static string StrConsentPermissions {
            get {
                return ResourceManager.GetString("StrConsentPermissions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Console RDP.
        /// </summary>
        public static string strConsoleRDP {
            get {
                return ResourceManager.GetString("strConsoleRDP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Console RDP needs to be disabled for VMs before stopping.
        /// </summary>
        public static string strConsoleRDPMsg {
            get {
                return ResourceManager.GetString("strConsoleRDPMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consumed.
        /// </summary>
        public static string strConsumed {
            get {
                return ResourceManager.GetString("strConsumed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consumed Quantity.
        /// </summary>
        public static string strConsumedQuantity {
            get {
                return ResourceManager.GetString("strConsumedQuantity", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Consumed Size.
        /// </summary>
        public static string strConsumedSize {
            get {
                return ResourceManager.GetString("strConsumedSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Code.
        /// </summary>
        public static string strContactCode {
            get {
                return ResourceManager.GetString("strContactCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Email.
        /// </summary>
        public static string strContactEmail {
            get {
                return ResourceManager.GetString("strContactEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Function.
        /// </summary>
        public static string strContactPFunction {
            get {
                return ResourceManager.GetString("strContactPFunction", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Gender.
        /// </summary>
        public static string strContactPGender {
            get {
                return ResourceManager.GetString("strContactPGender", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Infix.
        /// </summary>
        public static string strContactPInfix {
            get {
                return ResourceManager.GetString("strContactPInfix", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Initial.
        /// </summary>
        public static string strContactPInitial {
            get {
                return ResourceManager.GetString("strContactPInitial", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Lastname.
        /// </summary>
        public static string strContactPLastName {
            get {
                return ResourceManager.GetString("strContactPLastName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contact Title.
        /// </summary>
        public static string strContactPTitle {
            get {
                return ResourceManager.GetString("strContactPTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contract End Date .
        /// </summary>
        public static string strContractEndDate {
            get {
                return ResourceManager.GetString("strContractEndDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Contract Period ( Changes reflect after confirmation )..
        /// </summary>
        public static string strContractPeriodActive {
            get {
                return ResourceManager.GetString("strContractPeriodActive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Control Panel(HA).
        /// </summary>
        public static string strControlPanelHA {
            get {
                return ResourceManager.GetString("strControlPanelHA", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conversion Date.
        /// </summary>
        public static string StrConversionDate {
            get {
                return ResourceManager.GetString("StrConversionDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conversion Details.
        /// </summary>
        public static string StrConversionDetails {
            get {
                return ResourceManager.GetString("StrConversionDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Convert Mailbox Type .
        /// </summary>
        public static string StrConvertMailboxType {
            get {
                return ResourceManager.GetString("StrConvertMailboxType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Convert To.
        /// </summary>
        public static string strConvertTo {
            get {
                return ResourceManager.GetString("strConvertTo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Convert To Paid.
        /// </summary>
        public static string StrConvertToPaid {
            get {
                return ResourceManager.GetString("StrConvertToPaid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Convert reseller and all customer services to paid.
        /// </summary>
        public static string StrConvertToPaidResellerAndAllCustomerServices {
            get {
                return ResourceManager.GetString("StrConvertToPaidResellerAndAllCustomerServices", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Copy By File.
        /// </summary>
        public static string strCopyVMFileMethod {
            get {
                return ResourceManager.GetString("strCopyVMFileMethod", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to COROP Region Code.
        /// </summary>
        public static string strCOROPRegionCode {
            get {
                return ResourceManager.GetString("strCOROPRegionCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Count.
        /// </summary>
        public static string strCount {
            get {
                return ResourceManager.GetString("strCount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to C\Min. Cost Exc. VAT.
        /// </summary>
        public static string StrCPerMinuteCostExclVat {
            get {
                return ResourceManager.GetString("StrCPerMinuteCostExclVat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CPU.
        /// </summary>
        public static string strCPU {
            get {
                return ResourceManager.GetString("strCPU", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Number of CPUs allocated can not be greater than the maximum allowed CPU. Allocated CPU for this VM will be set to the upper threshold Maximum CPU value automatically..
        /// </summary>
        public static string strCPUCanNotBeGreaterThanMaxCPU {
            get {
                return ResourceManager.GetString("strCPUCanNotBeGreaterThanMaxCPU", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CPU Usage Report.
        /// </summary>
        public static string strCPUUsageReport {
            get {
                return ResourceManager.GetString("strCPUUsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create new &amp; update existing.
        /// </summary>
        public static string strCreateNewUpdateExisting {
            get {
                return ResourceManager.GetString("strCreateNewUpdateExisting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create Reseller OU in HostedNOC.
        /// </summary>
        public static string strCreateResellerOU {
            get {
                return ResourceManager.GetString("strCreateResellerOU", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Create VM.
        /// </summary>
        public static string strCreateVM {
            get {
                return ResourceManager.GetString("strCreateVM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Creating job for User :.
        /// </summary>
        public static string strCreatingjobforUser {
            get {
                return ResourceManager.GetString("strCreatingjobforUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to sCreation failed Because.
        /// </summary>
        public static string strCreationFailedBecause {
            get {
                return ResourceManager.GetString("strCreationFailedBecause", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Creation failed please enter valid country code, e.g NL.
        /// </summary>
        public static string strCreationFailedCorrectCountryLetterCode {
            get {
                return ResourceManager.GetString("strCreationFailedCorrectCountryLetterCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Credit Limit.
        /// </summary>
        public static string strCreditLimit {
            get {
                return ResourceManager.GetString("strCreditLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Credit Limit used or any.
        /// </summary>
        public static string strCreditLimitUsedAny {
            get {
                return ResourceManager.GetString("strCreditLimitUsedAny", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Credit Profile.
        /// </summary>
        public static string strCreditProfile {
            get {
                return ResourceManager.GetString("strCreditProfile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to C\Setup Cost Exc. VAT.
        /// </summary>
        public static string StrCSetupCostExclVat {
            get {
                return ResourceManager.GetString("StrCSetupCostExclVat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP 3rd Party Products.
        /// </summary>
        public static string StrCSP3rdPartyProducts {
            get {
                return ResourceManager.GetString("StrCSP3rdPartyProducts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP Auth Request.
        /// </summary>
        public static string strCSPAuthRequest {
            get {
                return ResourceManager.GetString("strCSPAuthRequest", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP Billing.
        /// </summary>
        public static string strCSPBilling {
            get {
                return ResourceManager.GetString("strCSPBilling", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP subscriptions expiring before the next 45 days and having a parent subscription.
        /// </summary>
        public static string strCSPCommitmentEndingSubsMonthly {
            get {
                return ResourceManager.GetString("strCSPCommitmentEndingSubsMonthly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP Group Actions Log.
        /// </summary>
        public static string strCSPGroupActionsLog {
            get {
                return ResourceManager.GetString("strCSPGroupActionsLog", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSP Group Jobs.
        /// </summary>
        public static string strCSPGroupJobs {
            get {
                return ResourceManager.GetString("strCSPGroupJobs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error occurred while importing subscription, please contact support..
        /// </summary>
        public static string strCSPImportSubsError {
            get {
                return ResourceManager.GetString("strCSPImportSubsError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Tenant Limit.
        /// </summary>
        public static string StrCSPImportTenantLimit {
            get {
                return ResourceManager.GetString("StrCSPImportTenantLimit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mention the tenants to be imported. This will override the default tenants count provided while tenant upload.
        /// </summary>
        public static string StrCSPImportTenantLimitNote {
            get {
                return ResourceManager.GetString("StrCSPImportTenantLimitNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to For moving subscription from one reseller to the another..
        /// </summary>
        public static string StrCSPMoveSubscription {
            get {
                return ResourceManager.GetString("StrCSPMoveSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show failed batch items request detail..
        /// </summary>
        public static string strCSPShowImportSubsError {
            get {
                return ResourceManager.GetString("strCSPShowImportSubsError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No subscriptions selected for import..
        /// </summary>
        public static string strCSPSubsImportNoSubsSelected {
            get {
                return ResourceManager.GetString("strCSPSubsImportNoSubsSelected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Subscription Count is mandatory for selected subscriptions..
        /// </summary>
        public static string strCSPSubsQtyIsMandatory {
            get {
                return ResourceManager.GetString("strCSPSubsQtyIsMandatory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SUBSCRIPTIONS SUMMARY.
        /// </summary>
        public static string StrCSPSubsSummary {
            get {
                return ResourceManager.GetString("StrCSPSubsSummary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Tenant import feature is disabled because at least one of the Partner/Distributor Tenant Upload Limit is supported by Microsoft365 CSP..
        /// </summary>
        public static string strCSPTenantImportBatchItemsConstraint {
            get {
                return ResourceManager.GetString("strCSPTenantImportBatchItemsConstraint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please mark a package and offer to proceed with customer creation..
        /// </summary>
        public static string strCSPTenantImportPackageOfferReq {
            get {
                return ResourceManager.GetString("strCSPTenantImportPackageOfferReq", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please mark one package to proceed with customer creation..
        /// </summary>
        public static string strCSPTenantImportPackageReq {
            get {
                return ResourceManager.GetString("strCSPTenantImportPackageReq", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please mark an offer to proceed with customer creation..
        /// </summary>
        public static string strCSPTenantImportResellerOfferReq {
            get {
                return ResourceManager.GetString("strCSPTenantImportResellerOfferReq", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Tenant Creation Error.
        /// </summary>
        public static string strCSPTenantImportTitle {
            get {
                return ResourceManager.GetString("strCSPTenantImportTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customers Creation Wizard.
        /// </summary>
        public static string strCSPTenantsImportWizard {
            get {
                return ResourceManager.GetString("strCSPTenantsImportWizard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSR Seal of approval.
        /// </summary>
        public static string strCSRSealOfApproval {
            get {
                return ResourceManager.GetString("strCSRSealOfApproval", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSV data is invalid for row number.
        /// </summary>
        public static string strCSVDataIsInvalidForRowNumber {
            get {
                return ResourceManager.GetString("strCSVDataIsInvalidForRowNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSV hosted domain names.
        /// </summary>
        public static string StrCSVDomainNames {
            get {
                return ResourceManager.GetString("StrCSVDomainNames", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSV format is invalid.
        /// </summary>
        public static string strCSVFormatInvalid {
            get {
                return ResourceManager.GetString("strCSVFormatInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CSV format is not valid.
        /// </summary>
        public static string strCSVFormatnotValid {
            get {
                return ResourceManager.GetString("strCSVFormatnotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Current .
        /// </summary>
        public static string strCurrent {
            get {
                return ResourceManager.GetString("strCurrent", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Custom Category Name.
        /// </summary>
        public static string strCustomCategoryName {
            get {
                return ResourceManager.GetString("strCustomCategoryName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Custom Home page link beyond the maximum limit is not permissible, kindly reduce/delete the existing link to proceed further.
        /// </summary>
        public static string strCustomeHomePageError {
            get {
                return ResourceManager.GetString("strCustomeHomePageError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer.
        /// </summary>
        public static string strCustomer {
            get {
                return ResourceManager.GetString("strCustomer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to In case there is an agreement in place between you and the customer on the selected subscriptions, we highly recommend that you let the customer &apos;accept&apos; the new subscription via a separate process before you submit the order..
        /// </summary>
        public static string strCustomerAcceptMsg {
            get {
                return ResourceManager.GetString("strCustomerAcceptMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer has already created a subscription with us.
        /// </summary>
        public static string strCustomeralreadySubscribedMsg {
            get {
                return ResourceManager.GetString("strCustomeralreadySubscribedMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer and Sub-Reseller not belong to same Company.
        /// </summary>
        public static string strCustomerAndSubResellerNotBelongToSameCompany {
            get {
                return ResourceManager.GetString("strCustomerAndSubResellerNotBelongToSameCompany", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer is associated with different Owner, cannot proceed further more.
        /// </summary>
        public static string strCustomerBelongToDifferentOwnerCannotContinue {
            get {
                return ResourceManager.GetString("strCustomerBelongToDifferentOwnerCannotContinue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer can not be removed now Because of some active Virtual Hard Disk exists..
        /// </summary>
        public static string strCustomerCanNotRemovefromVHDPath {
            get {
                return ResourceManager.GetString("strCustomerCanNotRemovefromVHDPath", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Charges.
        /// </summary>
        public static string strCustomerCharges {
            get {
                return ResourceManager.GetString("strCustomerCharges", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to customer Company Name.
        /// </summary>
        public static string StrCustomerCompanyName {
            get {
                return ResourceManager.GetString("StrCustomerCompanyName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Cost.
        /// </summary>
        public static string StrCustomerCost {
            get {
                return ResourceManager.GetString("StrCustomerCost", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Email.
        /// </summary>
        public static string strCustomerEmail {
            get {
                return ResourceManager.GetString("strCustomerEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer has accepted the order while submitting if switch.
        /// </summary>
        public static string strCustomerHasAccepted {
            get {
                return ResourceManager.GetString("strCustomerHasAccepted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer ID.
        /// </summary>
        public static string strCustomerId {
            get {
                return ResourceManager.GetString("strCustomerId", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Id is missing.
        /// </summary>
        public static string strCustomerIDIsMissing {
            get {
                return ResourceManager.GetString("strCustomerIDIsMissing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Mobile.
        /// </summary>
        public static string StrCustomerMobile {
            get {
                return ResourceManager.GetString("StrCustomerMobile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer has still not accepted the order, resend will triggger acceptance notification.
        /// </summary>
        public static string strCustomerNoSign {
            get {
                return ResourceManager.GetString("strCustomerNoSign", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer is not Active.
        /// </summary>
        public static string strCustomernotActive {
            get {
                return ResourceManager.GetString("strCustomernotActive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer is not Belong to Reseller.
        /// </summary>
        public static string strCustomerNotBelongToReseller {
            get {
                return ResourceManager.GetString("strCustomerNotBelongToReseller", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Packages.
        /// </summary>
        public static string StrCustomerPackages {
            get {
                return ResourceManager.GetString("StrCustomerPackages", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Phone.
        /// </summary>
        public static string strCustomerPhone {
            get {
                return ResourceManager.GetString("strCustomerPhone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Price.
        /// </summary>
        public static string strCustomerPrice {
            get {
                return ResourceManager.GetString("strCustomerPrice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Rate.
        /// </summary>
        public static string strCustomerRate {
            get {
                return ResourceManager.GetString("strCustomerRate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Reseller Confirmation.
        /// </summary>
        public static string strCustomerResellerConfirmation {
            get {
                return ResourceManager.GetString("strCustomerResellerConfirmation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Reseller invoices are pending or deferred, please try again later.
        /// </summary>
        public static string strCustomerResellerPendingInvoices {
            get {
                return ResourceManager.GetString("strCustomerResellerPendingInvoices", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Sale Price.
        /// </summary>
        public static string strCustomerSalePrice {
            get {
                return ResourceManager.GetString("strCustomerSalePrice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customers created using this order form.
        /// </summary>
        public static string strCustomersCreatedUsingThisOrderForm {
            get {
                return ResourceManager.GetString("strCustomersCreatedUsingThisOrderForm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Select with Tenants Cannot Be Deleted.
        /// </summary>
        public static string strCustomerSelectWithTENANTS {
            get {
                return ResourceManager.GetString("strCustomerSelectWithTENANTS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Total Charges.
        /// </summary>
        public static string StrCustomerTotalCharges {
            get {
                return ResourceManager.GetString("StrCustomerTotalCharges", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Custom Tiles.
        /// </summary>
        public static string strCustomeTiles {
            get {
                return ResourceManager.GetString("strCustomeTiles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Custom Links.
        /// </summary>
        public static string strCustomLinks {
            get {
                return ResourceManager.GetString("strCustomLinks", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Custom Mailbox Size Specification Allowed.
        /// </summary>
        public static string strCustomMailboxSizeSpecificationAllowed {
            get {
                return ResourceManager.GetString("strCustomMailboxSizeSpecificationAllowed", resourceCulture);
            }
        }
    }
}
