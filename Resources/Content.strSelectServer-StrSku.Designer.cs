namespace Resources {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    public partial class Content {
        
        /// <summary>
        ///   Looks up a localized string similar to &quot;Please select server&quot;.
        /// </summary>
        public static string strSelectServer {
            get {
                return ResourceManager.GetString("strSelectServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select service plan.
        /// </summary>
        public static string strSelectServicePlan {
            get {
                return ResourceManager.GetString("strSelectServicePlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select sign-in status.
        /// </summary>
        public static string strSelectSigninStatus {
            get {
                return ResourceManager.GetString("strSelectSigninStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select sip plan.
        /// </summary>
        public static string strSelectSIPPlan {
            get {
                return ResourceManager.GetString("strSelectSIPPlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select subscriber.
        /// </summary>
        public static string strSelectSubscriber {
            get {
                return ResourceManager.GetString("strSelectSubscriber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select subscription.
        /// </summary>
        public static string strSelectSubscription {
            get {
                return ResourceManager.GetString("strSelectSubscription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select subscriptions.
        /// </summary>
        public static string strSelectSubscriptions {
            get {
                return ResourceManager.GetString("strSelectSubscriptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select team.
        /// </summary>
        public static string strSelectTeam {
            get {
                return ResourceManager.GetString("strSelectTeam", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select tenant.
        /// </summary>
        public static string StrSelectTenant {
            get {
                return ResourceManager.GetString("StrSelectTenant", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select tenants.
        /// </summary>
        public static string strSelectTenants {
            get {
                return ResourceManager.GetString("strSelectTenants", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to If you select trunk port encapsulation, please select the VLAN(s) associated with this circuit. Otherwise, only the service plan default VLAN and the first additional VLAN will be used to order.
        /// </summary>
        public static string StrSelectTrunkPortVLansWarning {
            get {
                return ResourceManager.GetString("StrSelectTrunkPortVLansWarning", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select usage location.
        /// </summary>
        public static string strSelectUsageLocation {
            get {
                return ResourceManager.GetString("strSelectUsageLocation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select group.
        /// </summary>
        public static string strSelectUserGroupForWF {
            get {
                return ResourceManager.GetString("strSelectUserGroupForWF", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select VLAN.
        /// </summary>
        public static string StrSelectVLans {
            get {
                return ResourceManager.GetString("StrSelectVLans", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select WorkHere plan.
        /// </summary>
        public static string strSelectWFHPlan {
            get {
                return ResourceManager.GetString("strSelectWFHPlan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select workflow type.
        /// </summary>
        public static string strSelectWorkflowType {
            get {
                return ResourceManager.GetString("strSelectWorkflowType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Your Choice.
        /// </summary>
        public static string strSelectYourChoice {
            get {
                return ResourceManager.GetString("strSelectYourChoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sell to.
        /// </summary>
        public static string strSelltolocation {
            get {
                return ResourceManager.GetString("strSelltolocation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send &apos;Account Created&apos; email to alternate email address.
        /// </summary>
        public static string strSendADUserCreateEmailToAlternateEmail {
            get {
                return ResourceManager.GetString("strSendADUserCreateEmailToAlternateEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send code in email.
        /// </summary>
        public static string strSendCodeInEmail {
            get {
                return ResourceManager.GetString("strSendCodeInEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send code in SMS.
        /// </summary>
        public static string strSendCodeInSMS {
            get {
                return ResourceManager.GetString("strSendCodeInSMS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send connector.
        /// </summary>
        public static string StrSendConnector {
            get {
                return ResourceManager.GetString("StrSendConnector", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send connector is addd for {0}..
        /// </summary>
        public static string strSendConnectorfor {
            get {
                return ResourceManager.GetString("strSendConnectorfor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send connector is added for {0}..
        /// </summary>
        public static string strSendConnectorforRelay {
            get {
                return ResourceManager.GetString("strSendConnectorforRelay", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send CSP level invitation.
        /// </summary>
        public static string strSendCSPInvite {
            get {
                return ResourceManager.GetString("strSendCSPInvite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send email.
        /// </summary>
        public static string strSendEmail {
            get {
                return ResourceManager.GetString("strSendEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send &apos;Account Created&apos; email to alternate email address.
        /// </summary>
        public static string strSendEmailCheckboxChecked {
            get {
                return ResourceManager.GetString("strSendEmailCheckboxChecked", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send email to address is not valid..
        /// </summary>
        public static string strSendEmailToIsNotValid {
            get {
                return ResourceManager.GetString("strSendEmailToIsNotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Notification cannot be sent less than 7 days prior to delete date..
        /// </summary>
        public static string strSendingNotificationLessThanDelete {
            get {
                return ResourceManager.GetString("strSendingNotificationLessThanDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Notification cannot be sent less than 24 hours prior to account recovery date. Please choose a date one day from now..
        /// </summary>
        public static string strSendingNotificationLessThanRecovery {
            get {
                return ResourceManager.GetString("strSendingNotificationLessThanRecovery", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send &apos;Password Reset&apos; email to alternate email address.
        /// </summary>
        public static string strSendPassEmailToAlternateEmail {
            get {
                return ResourceManager.GetString("strSendPassEmailToAlternateEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send secret in email.
        /// </summary>
        public static string strSendSecretInEmail {
            get {
                return ResourceManager.GetString("strSendSecretInEmail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Email address is wrong. The email address should be a single valid email address..
        /// </summary>
        public static string strSendToEmailNotValid {
            get {
                return ResourceManager.GetString("strSendToEmailNotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send to rendavik.
        /// </summary>
        public static string strSendToRendavik {
            get {
                return ResourceManager.GetString("strSendToRendavik", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send warning email when daily usage reaches.
        /// </summary>
        public static string strSendWarningEmailWhenDailyUsageReaches {
            get {
                return ResourceManager.GetString("strSendWarningEmailWhenDailyUsageReaches", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to &lt;br /&gt; Sent notification to &lt;strong&gt; {0}&lt;/strong&gt;.
        /// </summary>
        public static string strSentNotificationTo {
            get {
                return ResourceManager.GetString("strSentNotificationTo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server.
        /// </summary>
        public static string strServer {
            get {
                return ResourceManager.GetString("strServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server group.
        /// </summary>
        public static string strServerGroup {
            get {
                return ResourceManager.GetString("strServerGroup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server Group is in Use.
        /// </summary>
        public static string strServerGroupIsInUse {
            get {
                return ResourceManager.GetString("strServerGroupIsInUse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server must have {0} MB memory to create virtual machine on it..
        /// </summary>
        public static string strServerHasNotEnoughMemory {
            get {
                return ResourceManager.GetString("strServerHasNotEnoughMemory", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server is in Use.
        /// </summary>
        public static string strServerIsInUse {
            get {
                return ResourceManager.GetString("strServerIsInUse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server node.
        /// </summary>
        public static string strServerNode {
            get {
                return ResourceManager.GetString("strServerNode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Servers.
        /// </summary>
        public static string strServers {
            get {
                return ResourceManager.GetString("strServers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Server side DKIM signatures enabled.
        /// </summary>
        public static string strServerSideSignaturesEnabled {
            get {
                return ResourceManager.GetString("strServerSideSignaturesEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service.
        /// </summary>
        public static string strService {
            get {
                return ResourceManager.GetString("strService", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service Health.
        /// </summary>
        public static string strServiceHealth {
            get {
                return ResourceManager.GetString("strServiceHealth", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service plan friendly name.
        /// </summary>
        public static string strServicePlanFriendlyName {
            get {
                return ResourceManager.GetString("strServicePlanFriendlyName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service Plan ID.
        /// </summary>
        public static string strServicePlanID {
            get {
                return ResourceManager.GetString("strServicePlanID", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service Plan LookUPs.
        /// </summary>
        public static string strServicePlanLookUPs {
            get {
                return ResourceManager.GetString("strServicePlanLookUPs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Service queue settings.
        /// </summary>
        public static string strServiceQueueSettings {
            get {
                return ResourceManager.GetString("strServiceQueueSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to  Session &lt;b&gt;end date&lt;/b&gt;.
        /// </summary>
        public static string strSessionEndDate {
            get {
                return ResourceManager.GetString("strSessionEndDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Session Management.
        /// </summary>
        public static string strSessionManagement {
            get {
                return ResourceManager.GetString("strSessionManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sessions.
        /// </summary>
        public static string strSessions {
            get {
                return ResourceManager.GetString("strSessions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sessions Detail.
        /// </summary>
        public static string strSessionsDetail {
            get {
                return ResourceManager.GetString("strSessionsDetail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Session settings.
        /// </summary>
        public static string strSessionSettings {
            get {
                return ResourceManager.GetString("strSessionSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to  Session &lt;b&gt;start date&lt;/b&gt;.
        /// </summary>
        public static string strSessionStartDate {
            get {
                return ResourceManager.GetString("strSessionStartDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Session successfully deleted..
        /// </summary>
        public static string strSessionSuccessfullyDeleted {
            get {
                return ResourceManager.GetString("strSessionSuccessfullyDeleted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Session successfully killed..
        /// </summary>
        public static string strSessionSuccessfullyKilled {
            get {
                return ResourceManager.GetString("strSessionSuccessfullyKilled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set alias and forward settings completed at[{0}].
        /// </summary>
        public static string strSetAliasAndForwardSettingsCompletedAt {
            get {
                return ResourceManager.GetString("strSetAliasAndForwardSettingsCompletedAt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set archive enabled disable.
        /// </summary>
        public static string strSetArchiveEnabledDisable {
            get {
                return ResourceManager.GetString("strSetArchiveEnabledDisable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt; 
        /// &lt;br /&gt; ArchiveEnabled. ([{0}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetArchiveEnabledDisableParameters {
            get {
                return ResourceManager.GetString("strSetArchiveEnabledDisableParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set as default.
        /// </summary>
        public static string strSetAsDefault {
            get {
                return ResourceManager.GetString("strSetAsDefault", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set as default for porting.
        /// </summary>
        public static string strSetasDefaultForPorting {
            get {
                return ResourceManager.GetString("strSetasDefaultForPorting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set as default template.
        /// </summary>
        public static string strSetAsDefaultTemplate {
            get {
                return ResourceManager.GetString("strSetAsDefaultTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set as home page.
        /// </summary>
        public static string strSetAsHomePage {
            get {
                return ResourceManager.GetString("strSetAsHomePage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set booking options.
        /// </summary>
        public static string strSetBookingOptions {
            get {
                return ResourceManager.GetString("strSetBookingOptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt; 
        ///  &lt;br /&gt; Parameter(Identity). ([{0}]) 
        ///  &lt;br /&gt; Parameter(AutomateProcessing). ([{1}]) 
        ///  &lt;br /&gt; Parameter(AllowConflicts). ([{2}]) 
        ///  &lt;br /&gt; Parameter(BookingWindowInDays). ([{3}]) 
        ///  &lt;br /&gt; Parameter(MaximumDurationInMinutes). ([{4}]) 
        ///  &lt;br /&gt; Parameter(MACRentavo.Exchange.Admin.WebApp)(ForwardRequestsToDelegates). ([{5}]) 
        ///  &lt;br /&gt; Parameter(MACRentavo.Exchange.Admin.WebApp)(SetBookingWindowInDays). ([{6}]), ([{7}]) 
        ///  &lt;br /&gt; Parameter(MACRentavo.Exchange.Admin.WebAp [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetBookingOptionsParameters {
            get {
                return ResourceManager.GetString("strSetBookingOptionsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set CAS mailbox settings.
        /// </summary>
        public static string strSetCASMailboxSettings {
            get {
                return ResourceManager.GetString("strSetCASMailboxSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///  Parameter(Identity). ([{0}]) 
        ///  &lt;br /&gt; Parameter(ActiveSyncEnabled). ([{1}]) 
        ///  &lt;br /&gt; Parameter(ImapEnabled). ([{2}]) 
        ///  &lt;br /&gt; Parameter(MapiEnabled). ([{3}])
        ///  &lt;br /&gt; Parameter(OWAEnabled). ([{4}])
        ///  &lt;br /&gt; Parameter(PopEnabled). ([{5}])
        ///  &lt;br /&gt; Parameter(ImapEnableExactRFC822Size). ([{6}])
        ///  &lt;br /&gt; Parameter(ImapUseProtocolDefaults). ([{7}])
        ///  &lt;br /&gt; Parameter(ImapMessageRetrievalMimeFormat). ([{8}])
        ///  &lt;br /&gt; Parameter(ImapSuppress [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetCASMailboxSettingsParameters {
            get {
                return ResourceManager.GetString("strSetCASMailboxSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to set gateway from nic ip pool.
        /// </summary>
        public static string strSetGatewayFromNICIPPool {
            get {
                return ResourceManager.GetString("strSetGatewayFromNICIPPool", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group delegation.
        /// </summary>
        public static string strSetGroupDelegation {
            get {
                return ResourceManager.GetString("strSetGroupDelegation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///  Parameter(Identity). ([{0}]) 
        ///  &lt;br /&gt; Parameter(ManagedBy). ([{1}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetGroupDelegationParameters {
            get {
                return ResourceManager.GetString("strSetGroupDelegationParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group email options.
        /// </summary>
        public static string strSetGroupEmailOptions {
            get {
                return ResourceManager.GetString("strSetGroupEmailOptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}])
        ///   Parameter(Alias). ([{1}]) 
        ///   Parameter(DisplayName). ([{2}]) 
        ///   Parameter(EmailAddresses). ([{3}])
        ///   Parameter(EmailAddressPolicyEnabled). ([{4}])
        ///   Parameter(GrantSendOnBehalfToWithAdd). ([{5}]) 
        ///   Parameter(GrantSendOnBehalfToWithRemove). ([{6}])
        ///   Parameter(HiddenFromAddressListsEnabled). ([{7}]) 
        ///   Parameter(PrimarySmtpAddress). ( [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetGroupEmailOptionsParameters {
            get {
                return ResourceManager.GetString("strSetGroupEmailOptionsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group general settings.
        /// </summary>
        public static string strSetGroupGeneralSettings {
            get {
                return ResourceManager.GetString("strSetGroupGeneralSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}])
        ///   &lt;br /&gt; Parameter(DisplayName). ([{1}]) 
        ///   &lt;br /&gt; Parameter(Department). ([{2}]) 
        ///   &lt;br /&gt; Parameter(GroupType). ([{3}]) 
        ///   &lt;br /&gt; Parameter(AddCustomAttribute13-15). ([{4}])
        ///   &lt;br /&gt; Parameter(Office). ([{5}])
        ///   &lt;br /&gt; Parameter(Bussiness). ([{6}])
        ///   &lt;br /&gt; Parameter(Notes). ([{7}]);.
        /// </summary>
        public static string strSetGroupGeneralSettingsParameter {
            get {
                return ResourceManager.GetString("strSetGroupGeneralSettingsParameter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group mail delivery settings.
        /// </summary>
        public static string strSetGroupMailDeliverySettings {
            get {
                return ResourceManager.GetString("strSetGroupMailDeliverySettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(MaxReceiveSize). ([{1}]) 
        ///   &lt;br /&gt; Parameter(MaxSendSize). ([{2}])
        ///   &lt;br /&gt; Parameter(ModerationEnabled). ([{3}])
        ///   &lt;br /&gt; Parameter(SendModerationNotifications). ([{4}])
        ///   &lt;br /&gt; Parameter(AcceptMessagesOnlyFrom). ([{5}])
        ///   &lt;br /&gt; Parameter(AcceptMessagesOnlyFromDLMembers). ([{6}])
        ///   &lt;br /&gt; Parameter(AcceptMessagesOnlyFromSendersOrMembers). ([{7 [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetGroupMailDeliverySettingsParameters {
            get {
                return ResourceManager.GetString("strSetGroupMailDeliverySettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group members.
        /// </summary>
        public static string strSetGroupMembers {
            get {
                return ResourceManager.GetString("strSetGroupMembers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set Group Membership settings.
        /// </summary>
        public static string strSetGroupMembershipsettings {
            get {
                return ResourceManager.GetString("strSetGroupMembershipsettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(aaddmembers). ([{1}])
        ///   &lt;br /&gt; Parameter(removemembers). ([{2}])
        ///   &lt;br /&gt; Parameter(BypassSecurityGroupManagerCheck). ([{3}]) .
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetGroupMembersParameters {
            get {
                return ResourceManager.GetString("strSetGroupMembersParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group message Aprroval Settings completed at[{0}].
        /// </summary>
        public static string strSetGroupMessageApprovalSettings {
            get {
                return ResourceManager.GetString("strSetGroupMessageApprovalSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(ModeratedBy). ([{1}])
        ///   &lt;br /&gt; Parameter(RequireSenderAuthenticationEnabled). ([{2}])
        ///   &lt;br /&gt; Parameter(BypassModerationFromSendersOrMembers). ([{3}])
        ///   &lt;br /&gt; Parameter(BypassModerationFromSendersOrMembersWithAdd). ([{4}])
        ///   &lt;br /&gt; Parameter(Bypas [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetGroupMessageApprovalSettingsParameters {
            get {
                return ResourceManager.GetString("strSetGroupMessageApprovalSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set group owners.
        /// </summary>
        public static string strSetGroupOwners {
            get {
                return ResourceManager.GetString("strSetGroupOwners", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(Add Owners). ([{1}]) 
        ///   &lt;br /&gt; Parameter(Remove Owners). ([{2}]) .
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetGroupOwnersParameters {
            get {
                return ResourceManager.GetString("strSetGroupOwnersParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set mailbox archive quota.
        /// </summary>
        public static string strSetMailboxArchiveQuota {
            get {
                return ResourceManager.GetString("strSetMailboxArchiveQuota", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///  &lt;br /&gt; Parameter(Identity). ([{0}]) 
        ///  &lt;br /&gt; Parameter(ArchiveQuota). ([{1}]) 
        ///  &lt;br /&gt; Parameter(ArchiveWarningQuota). ([{2}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetMailboxArchiveQuotaParameters {
            get {
                return ResourceManager.GetString("strSetMailboxArchiveQuotaParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set mailbox delegates.
        /// </summary>
        public static string strSetMailboxDelegates {
            get {
                return ResourceManager.GetString("strSetMailboxDelegates", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(send as(trustee)). ([{1}]) 
        ///   &lt;br /&gt; Parameter(send as(accessRights)). ([{2}])
        ///   &lt;br /&gt; Parameter(send as(deny)). ([{3}])
        ///   &lt;br /&gt; Parameter(send as(inheritanceType)). ([{4}])
        ///   &lt;br /&gt; Parameter(send as(inheritedObjectType)). ([{5}]) 
        ///   &lt;br /&gt; Parameter(send as(objectType)). ([{6 [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetMailboxDelegatesParameters {
            get {
                return ResourceManager.GetString("strSetMailboxDelegatesParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set mailbox regional settings.
        /// </summary>
        public static string strSetMailboxRegionalSettings {
            get {
                return ResourceManager.GetString("strSetMailboxRegionalSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt; 
        ///  &lt;br /&gt; Parameter(Identity). ([{0}]) 
        ///  &lt;br /&gt; Parameter(LocalizeDefaultFolderName). ([{1}]) 
        ///  &lt;br /&gt; Parameter(Language). ([{2}]) 
        ///  &lt;br /&gt; Parameter(TimeZone). ([{3}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetMailboxRegionalSettingsParameters {
            get {
                return ResourceManager.GetString("strSetMailboxRegionalSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set mailbox settings.
        /// </summary>
        public static string strSetMailboxSettings {
            get {
                return ResourceManager.GetString("strSetMailboxSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(Alias). ([{1}]) 
        ///   &lt;br /&gt; Parameter(DisplayName). ([{2}]) 
        ///   &lt;br /&gt; Parameter(HiddenFromAddressListsEnabled). ([{3}]) 
        ///   &lt;br /&gt; Parameter(EmailAddresses). ([{4}]) 
        ///   &lt;br /&gt; Parameter(PrimarySmtpAddress). ([{5}]) 
        ///   &lt;br /&gt; Parameter(Microsoft.Exchange.Mana [rest of string was truncated]&quot;;.
        /// </summary>
        public static string strSetMailboxSettingsParameters {
            get {
                return ResourceManager.GetString("strSetMailboxSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set mailbox UM settings.
        /// </summary>
        public static string strSetMailboxUMSettings {
            get {
                return ResourceManager.GetString("strSetMailboxUMSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(UMDialPlan). ([{1}]) 
        ///   &lt;br /&gt; Parameter(UMMailboxPolicy). ([{2}])
        ///   &lt;br /&gt; Parameter(CallAnsweringRulesEnabled). ([{3}])
        ///   &lt;br /&gt; Parameter(OperatorNumber). ([{4}]).
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetMailboxUMSettingsParameters {
            get {
                return ResourceManager.GetString("strSetMailboxUMSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Password never expires.
        /// </summary>
        public static string StrSetPasswordNeverExpires {
            get {
                return ResourceManager.GetString("StrSetPasswordNeverExpires", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set quota to zero.
        /// </summary>
        public static string strSetQuotaToZero {
            get {
                return ResourceManager.GetString("strSetQuotaToZero", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set RDS user settings.
        /// </summary>
        public static string strSetSfBUserSettings {
            get {
                return ResourceManager.GetString("strSetSfBUserSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Action). ([{0}])
        ///   &lt;br /&gt; Parameter(Identity). ([{1}])
        ///   &lt;br /&gt; Parameter(RegistraPrimaryUri). ([{2}])
        ///   &lt;br /&gt; Parameter(RegistraPoolName). ([{3}])
        ///   &lt;br /&gt; Parameter(EnterpriseVoiceEnabled). ([{4}])
        ///   &lt;br /&gt; Parameter(HostedVoiceMail). ([{5}])
        ///   &lt;br /&gt; Parameter(OnPremLineURI). ([{6}])
        ///   &lt;br /&gt; Parameter(OnPremLineURIManuallySet). ([{7}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetSfBUserSettingsParameters {
            get {
                return ResourceManager.GetString("strSetSfBUserSettingsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set team members.
        /// </summary>
        public static string StrSetTeamMembers {
            get {
                return ResourceManager.GetString("StrSetTeamMembers", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///  &lt;br /&gt; Parameter(Identity) ([{0}]) 
        ///  &lt;br /&gt; Parameter(AddUsers). ([{1}]) 
        ///  &lt;br /&gt; Parameter(RemoveUsers). ([{2}]).
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetTeamMembersParameters {
            get {
                return ResourceManager.GetString("strSetTeamMembersParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Settings.
        /// </summary>
        public static string strSettings {
            get {
                return ResourceManager.GetString("strSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Failed to save SMS Gateway configurations..
        /// </summary>
        public static string strSettingSaveConfigSMSGatway {
            get {
                return ResourceManager.GetString("strSettingSaveConfigSMSGatway", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Settings saved successfully.
        /// </summary>
        public static string strSettingSavedSucc {
            get {
                return ResourceManager.GetString("strSettingSavedSucc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Setup From Date.
        /// </summary>
        public static string StrSetupFromDate {
            get {
                return ResourceManager.GetString("StrSetupFromDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Setup Invoice.
        /// </summary>
        public static string strSetupInvoice {
            get {
                return ResourceManager.GetString("strSetupInvoice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Setup To Date.
        /// </summary>
        public static string StrSetupToDate {
            get {
                return ResourceManager.GetString("StrSetupToDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set user general details.
        /// </summary>
        public static string strSetUserGeneralDetails {
            get {
                return ResourceManager.GetString("strSetUserGeneralDetails", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(FirstName). ([{1}]) 
        ///   &lt;br /&gt; Parameter(LastName). ([{2}])
        ///   &lt;br /&gt; Parameter(Initials). ([{3}])
        ///   &lt;br /&gt; Parameter(DisplayName). ([{4}])
        ///   &lt;br /&gt; Parameter(DisplayNamePrintableOnly). ([{5}])
        ///   &lt;br /&gt; Parameter(SamAccountName). ([{6}])
        ///   &lt;br /&gt; Parameter(UserPrincipalName). ([{7}]) .
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetUserGeneralDetailsParameters {
            get {
                return ResourceManager.GetString("strSetUserGeneralDetailsParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set User License.
        /// </summary>
        public static string strSetUserLicenses {
            get {
                return ResourceManager.GetString("strSetUserLicenses", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(Add:AddLicenses). ([{1}]) 
        ///   &lt;br /&gt; Parameter(Remove:RemoveLicenses). ([{2}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetUserLicensesParameters {
            get {
                return ResourceManager.GetString("strSetUserLicensesParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set user password.
        /// </summary>
        public static string strSetUserPassword {
            get {
                return ResourceManager.GetString("strSetUserPassword", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt; 
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(NewPassword). ([{1}]) 
        ///   &lt;br /&gt; Parameter(ForceChangePassword). ([{2}]) 
        ///   &lt;br /&gt; Parameter(Surpress). ([{3}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetUserPasswordParameters {
            get {
                return ResourceManager.GetString("strSetUserPasswordParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set user password completed..
        /// </summary>
        public static string strSetUserPasswordParametrs {
            get {
                return ResourceManager.GetString("strSetUserPasswordParametrs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set User Roles.
        /// </summary>
        public static string strSetUserRoles {
            get {
                return ResourceManager.GetString("strSetUserRoles", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt;
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(Add:AddRoles). ([{1}]) 
        ///   &lt;br /&gt; Remove:RemoveRoles. ([{2}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetUserRolesParameters {
            get {
                return ResourceManager.GetString("strSetUserRolesParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set User Sign-in Status.
        /// </summary>
        public static string strSetUserSignInStatus {
            get {
                return ResourceManager.GetString("strSetUserSignInStatus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p &gt; 
        ///   Parameter(Identity). ([{0}]) 
        ///   &lt;br /&gt; Parameter(AccountDisabled). ([{1}]) 
        ///   &lt;br /&gt; Parameter(SignInStatus). ([{2}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSetUserSignInStatusParameters {
            get {
                return ResourceManager.GetString("strSetUserSignInStatusParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set RD server mapping.
        /// </summary>
        public static string strSetVMServerMapping {
            get {
                return ResourceManager.GetString("strSetVMServerMapping", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to RDS.
        /// </summary>
        public static string strSFB {
            get {
                return ResourceManager.GetString("strSFB", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Click here for help to create authorization code.
        /// </summary>
        public static string StrSFBAuthCodeLink {
            get {
                return ResourceManager.GetString("StrSFBAuthCodeLink", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Authorization Code missing, please provide correct Authorization Code.
        /// </summary>
        public static string StrSFBCodeMandatoryMsg {
            get {
                return ResourceManager.GetString("StrSFBCodeMandatoryMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Communication System specifications also known as skype for business lets people start and enjoy meetings with HD audio, video and content sharing from practically anywhere.
        /// </summary>
        public static string strsfbLyncHostingDescription {
            get {
                return ResourceManager.GetString("strsfbLyncHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company Authorization Code.
        /// </summary>
        public static string strsfbLyncHostingMenu {
            get {
                return ResourceManager.GetString("strsfbLyncHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to RDS Hosting.
        /// </summary>
        public static string strsfbLyncHostingTitle {
            get {
                return ResourceManager.GetString("strsfbLyncHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///&lt;p&gt; 
        ///  &lt;br /&gt; Parameter(CompanyAuthorizationKey). ([{0}]) 
        ///  &lt;br /&gt; Parameter(SIPDomain). ([{1}]) 
        ///  &lt;br /&gt; Parameter(DisplayName). ([{2}])
        ///  &lt;br /&gt; Parameter(EnterpriseVoiceEnabled). ([{3}])
        ///  &lt;br /&gt; Parameter(SfBUsers). ([{4}])
        ///&lt;/p&gt;.
        /// </summary>
        public static string strSFBUsersFromBackendParameters {
            get {
                return ResourceManager.GetString("strSFBUsersFromBackendParameters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Shared Hosting manages websites to share the resource of a server instead of having a server for individual customers.
        /// </summary>
        public static string strSharedHostingDescription {
            get {
                return ResourceManager.GetString("strSharedHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Shared Account.
        /// </summary>
        public static string strSharedHostingMenu {
            get {
                return ResourceManager.GetString("strSharedHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to RDS.
        /// </summary>
        public static string strSharedHostingTitle {
            get {
                return ResourceManager.GetString("strSharedHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Shared mailboxes.
        /// </summary>
        public static string strSharedmailbox {
            get {
                return ResourceManager.GetString("strSharedmailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SharePoint will help you to address your most important needs like making easier for people working together over slow cellular networks.
        /// </summary>
        public static string strSharePointdHostingDescription {
            get {
                return ResourceManager.GetString("strSharePointdHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SharePoint Account.
        /// </summary>
        public static string strSharePointdHostingMenu {
            get {
                return ResourceManager.GetString("strSharePointdHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SharePoint.
        /// </summary>
        public static string strSharePointdHostingTitle {
            get {
                return ResourceManager.GetString("strSharePointdHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The value ([{0}]) is not valid for the 'Gateway Database Space'. It should be between 1 and 2097151..
        /// </summary>
        public static string strshouldbebetween1and2097151 {
            get {
                return ResourceManager.GetString("strshouldbebetween1and2097151", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Should be less than or equal to the total amount [{0}].
        /// </summary>
        public static string strShouldBeLessThanOrEqualTo {
            get {
                return ResourceManager.GetString("strShouldBeLessThanOrEqualTo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show accounts.
        /// </summary>
        public static string strShowAccounts {
            get {
                return ResourceManager.GetString("strShowAccounts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show additional offers.
        /// </summary>
        public static string strShowAddons {
            get {
                return ResourceManager.GetString("strShowAddons", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show AD profile tab.
        /// </summary>
        public static string strShowADProfileTab {
            get {
                return ResourceManager.GetString("strShowADProfileTab", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show AD reports.
        /// </summary>
        public static string strShowADReports {
            get {
                return ResourceManager.GetString("strShowADReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show call records.
        /// </summary>
        public static string strShowCallRecords {
            get {
                return ResourceManager.GetString("strShowCallRecords", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show cloud PBX.
        /// </summary>
        public static string strShowCloudPBX {
            get {
                return ResourceManager.GetString("strShowCloudPBX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show contacts to customer.
        /// </summary>
        public static string strShowContactsToCustomer {
            get {
                return ResourceManager.GetString("strShowContactsToCustomer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show CRM Reports Section in Customer Portal.
        /// </summary>
        public static string strShowCRMReports {
            get {
                return ResourceManager.GetString("strShowCRMReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show CSP Reports Section in Customer Portal.
        /// </summary>
        public static string strShowCSPReports {
            get {
                return ResourceManager.GetString("strShowCSPReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show destinations.
        /// </summary>
        public static string strShowDestinations {
            get {
                return ResourceManager.GetString("strShowDestinations", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show direct routing policies.
        /// </summary>
        public static string strShowDirectRouting {
            get {
                return ResourceManager.GetString("strShowDirectRouting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Disk Management.
        /// </summary>
        public static string strShowDiskManagement {
            get {
                return ResourceManager.GetString("strShowDiskManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show domains.
        /// </summary>
        public static string strShowDomains {
            get {
                return ResourceManager.GetString("strShowDomains", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Exchange report.
        /// </summary>
        public static string strShowExchReports {
            get {
                return ResourceManager.GetString("strShowExchReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Expired Only.
        /// </summary>
        public static string strShowExpiredOnly {
            get {
                return ResourceManager.GetString("strShowExpiredOnly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Expiring Only.
        /// </summary>
        public static string strShowExpiringdOnly {
            get {
                return ResourceManager.GetString("strShowExpiringdOnly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show filter lists.
        /// </summary>
        public static string strShowFilterLists {
            get {
                return ResourceManager.GetString("strShowFilterLists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show forwarding.
        /// </summary>
        public static string strShowForwarding {
            get {
                return ResourceManager.GetString("strShowForwarding", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show ISO image management.
        /// </summary>
        public static string strShowISOImageManagement {
            get {
                return ResourceManager.GetString("strShowISOImageManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show logon on CP header tab.
        /// </summary>
        public static string StrShowLogonOnCPHeader {
            get {
                return ResourceManager.GetString("StrShowLogonOnCPHeader", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show NIC management.
        /// </summary>
        public static string strShowNICManagement {
            get {
                return ResourceManager.GetString("strShowNICManagement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show phone number.
        /// </summary>
        public static string strShowPhoneNumber {
            get {
                return ResourceManager.GetString("strShowPhoneNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show RDS Reports Section in Customer Portal.
        /// </summary>
        public static string strShowRDSReports {
            get {
                return ResourceManager.GetString("strShowRDSReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show SharePoint Reports Section in Customer Portal.
        /// </summary>
        public static string strShowSharePointReports {
            get {
                return ResourceManager.GetString("strShowSharePointReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show SkyPe4 Biz Reports Section in Customer Portal.
        /// </summary>
        public static string strShowSkype4BReports {
            get {
                return ResourceManager.GetString("strShowSkype4BReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show To 4th.
        /// </summary>
        public static string strShowTo4th {
            get {
                return ResourceManager.GetString("strShowTo4th", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show To Customer.
        /// </summary>
        public static string strShowToCustomer {
            get {
                return ResourceManager.GetString("strShowToCustomer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show to reseller.
        /// </summary>
        public static string strShowToReseller {
            get {
                return ResourceManager.GetString("strShowToReseller", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show to staff.
        /// </summary>
        public static string strShowToStaff {
            get {
                return ResourceManager.GetString("strShowToStaff", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show trial products.
        /// </summary>
        public static string StrShowTrialProducts {
            get {
                return ResourceManager.GetString("StrShowTrialProducts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show trunks.
        /// </summary>
        public static string strShowTrunks {
            get {
                return ResourceManager.GetString("strShowTrunks", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show voice Billing.
        /// </summary>
        public static string strShowVoiceBilling {
            get {
                return ResourceManager.GetString("strShowVoiceBilling", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Voice Reports Section in Customer Portal.
        /// </summary>
        public static string strShowVoiceReports {
            get {
                return ResourceManager.GetString("strShowVoiceReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show VPS Reports Section in Customer Portal.
        /// </summary>
        public static string strShowVPSReports {
            get {
                return ResourceManager.GetString("strShowVPSReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show WebHosting Reports Section in Customer Portal.
        /// </summary>
        public static string strShowWebHostingReports {
            get {
                return ResourceManager.GetString("strShowWebHostingReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Workflow Reports Section in Customer Portal.
        /// </summary>
        public static string strShowWFReports {
            get {
                return ResourceManager.GetString("strShowWFReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Signing key.
        /// </summary>
        public static string strSigningKey {
            get {
                return ResourceManager.GetString("strSigningKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Single VM.
        /// </summary>
        public static string strSingleVM {
            get {
                return ResourceManager.GetString("strSingleVM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SIP.
        /// </summary>
        public static string strSIP {
            get {
                return ResourceManager.GetString("strSIP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel.
        /// </summary>
        public static string strSIPCancel {
            get {
                return ResourceManager.GetString("strSIPCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SIP is not valid..
        /// </summary>
        public static string strSipDomainNotValidMsg {
            get {
                return ResourceManager.GetString("strSipDomainNotValidMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Edit.
        /// </summary>
        public static string strSIPEdit {
            get {
                return ResourceManager.GetString("strSIPEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SIP Form.
        /// </summary>
        public static string strSIPForm {
            get {
                return ResourceManager.GetString("strSIPForm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Provides all the  features of the cloud-based Skype for Business services.
        /// </summary>
        public static string strSIPHostingDefaultText {
            get {
                return ResourceManager.GetString("strSIPHostingDefaultText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This is a cloud-based service that allows real-time instant messaging and collaboration in an always connected environment. It also allows for improved business communications between remote locations and can unify voice services into a fast and simple, cost effective communications channel.
        /// </summary>
        public static string strSIPHostingDescription {
            get {
                return ResourceManager.GetString("strSIPHostingDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skype for Business.
        /// </summary>
        public static string strSIPHostingMenu {
            get {
                return ResourceManager.GetString("strSIPHostingMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SKYPE FOR BUSINESS.
        /// </summary>
        public static string strSIPHostingTitle {
            get {
                return ResourceManager.GetString("strSIPHostingTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Products.
        /// </summary>
        public static string strSIPHProducts {
            get {
                return ResourceManager.GetString("strSIPHProducts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select group name..
        /// </summary>
        public static string strSipimportPGroupMsg {
            get {
                return ResourceManager.GetString("strSipimportPGroupMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Should Contain less than 25 character..
        /// </summary>
        public static string strSipNameInvalid {
            get {
                return ResourceManager.GetString("strSipNameInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SIP Provision.
        /// </summary>
        public static string strSIPProvision {
            get {
                return ResourceManager.GetString("strSIPProvision", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Registration SIP.
        /// </summary>
        public static string strSipRegistration {
            get {
                return ResourceManager.GetString("strSipRegistration", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to resume.
        /// </summary>
        public static string strSIPResume {
            get {
                return ResourceManager.GetString("strSIPResume", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to  Service successfully {0}.
        /// </summary>
        public static string strSIPServiceEnabled {
            get {
                return ResourceManager.GetString("strSIPServiceEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Suspend.
        /// </summary>
        public static string strSIPSuspend {
            get {
                return ResourceManager.GetString("strSIPSuspend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sip Usage Report.
        /// </summary>
        public static string strSIPUsageReport {
            get {
                return ResourceManager.GetString("strSIPUsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sip Usage Reports.
        /// </summary>
        public static string strSIPUsageReports {
            get {
                return ResourceManager.GetString("strSIPUsageReports", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Site Sync of Active Directory is still in pending state, settings will only take effect after completion of site sync..
        /// </summary>
        public static string strSiteSyncIsPending {
            get {
                return ResourceManager.GetString("strSiteSyncIsPending", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Size.
        /// </summary>
        public static string strSize {
            get {
                return ResourceManager.GetString("strSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Can not be less then current value.
        /// </summary>
        public static string strSizeCanNotLessThen {
            get {
                return ResourceManager.GetString("strSizeCanNotLessThen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Can not be zero.
        /// </summary>
        public static string strSizeCantBeZero {
            get {
                return ResourceManager.GetString("strSizeCantBeZero", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skins.
        /// </summary>
        public static string strSkins {
            get {
                return ResourceManager.GetString("strSkins", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skin Settings.
        /// </summary>
        public static string strSkinSettings {
            get {
                return ResourceManager.GetString("strSkinSettings", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skip.
        /// </summary>
        public static string StrSkip {
            get {
                return ResourceManager.GetString("StrSkip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to skipped as Did not add any text.
        /// </summary>
        public static string strSkipDidNotAddText {
            get {
                return ResourceManager.GetString("strSkipDidNotAddText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to skipped as: Did not selected a condition..
        /// </summary>
        public static string strSkipDidNotSelectacondition {
            get {
                return ResourceManager.GetString("strSkipDidNotSelectacondition", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skiping the user and moving  to the next One..
        /// </summary>
        public static string strSkipingTheUserAndMoveToNext {
            get {
                return ResourceManager.GetString("strSkipingTheUserAndMoveToNext", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skiping user and move to next.
        /// </summary>
        public static string strSkipingUserAndmoveToNext {
            get {
                return ResourceManager.GetString("strSkipingUserAndmoveToNext", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to skipped.
        /// </summary>
        public static string strSkipped {
            get {
                return ResourceManager.GetString("strSkipped", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to skipped as.
        /// </summary>
        public static string strskippedas {
            get {
                return ResourceManager.GetString("strskippedas", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as it cannot be added..
        /// </summary>
        public static string strSkippedAsItCannotBeAdded {
            get {
                return ResourceManager.GetString("strSkippedAsItCannotBeAdded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to skipped as it is.
        /// </summary>
        public static string strskippedasitis {
            get {
                return ResourceManager.GetString("strskippedasitis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as it is a resource mailbox..
        /// </summary>
        public static string strSkippedAsItIsAResourceMailbox {
            get {
                return ResourceManager.GetString("strSkippedAsItIsAResourceMailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as it is Disabled!.
        /// </summary>
        public static string strSkippedAsItIsDisabled {
            get {
                return ResourceManager.GetString("strSkippedAsItIsDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as it is not MAPI.
        /// </summary>
        public static string strSkippedAsItIsNotMAPI {
            get {
                return ResourceManager.GetString("strSkippedAsItIsNotMAPI", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as litigation Hold is already Disabled..
        /// </summary>
        public static string strSkippedAsLitigationHoldAlreadyDisabled {
            get {
                return ResourceManager.GetString("strSkippedAsLitigationHoldAlreadyDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as Mailbox is Disabled.
        /// </summary>
        public static string strSkippedAsMailboxIsDisabled {
            get {
                return ResourceManager.GetString("strSkippedAsMailboxIsDisabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as Mailbox is Disabled or cannotbe used with customer plans.
        /// </summary>
        public static string strSkippedAsMailboxIsDisabledOrCannotbeUsed {
            get {
                return ResourceManager.GetString("strSkippedAsMailboxIsDisabledOrCannotbeUsed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as SMTPDomain Is Not Valid.
        /// </summary>
        public static string strSkippedAsSMTPDomainIsNotValid {
            get {
                return ResourceManager.GetString("strSkippedAsSMTPDomainIsNotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped as UM already enabled.
        /// </summary>
        public static string strSkippedAsUMAlreadyEnabled {
            get {
                return ResourceManager.GetString("strSkippedAsUMAlreadyEnabled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped because UM only enable on user and linked mailboxes.
        /// </summary>
        public static string strSkippedBecauseUMOnlyEnableOnUserAndLinkedMailboxes {
            get {
                return ResourceManager.GetString("strSkippedBecauseUMOnlyEnableOnUserAndLinkedMailboxes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped As Given Details Not Allowed By Assigned Template..
        /// </summary>
        public static string strSkippedDetailsNotAllowedByAssignedTemplate {
            get {
                return ResourceManager.GetString("strSkippedDetailsNotAllowedByAssignedTemplate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipped due to some exception.
        /// </summary>
        public static string strSkippedDueToException {
            get {
                return ResourceManager.GetString("strSkippedDueToException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skipping User.
        /// </summary>
        public static string strSkippingUser {
            get {
                return ResourceManager.GetString("strSkippingUser", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SKU.
        /// </summary>
        public static string StrSku {
            get {
                return ResourceManager.GetString("StrSku", resourceCulture);
            }
        }
    }
}
