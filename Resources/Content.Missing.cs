namespace Resources {
    public partial class Content {
        
        /// <summary>
        ///   Looks up a localized string similar to Hosted Exchange.
        /// </summary>
        public static string CMP00001 {
            get {
                return ResourceManager.GetString("CMP00001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SharePoint.
        /// </summary>
        public static string CMP00002 {
            get {
                return ResourceManager.GetString("CMP00002", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The current quantity is less than the Skype for Business users linked to it. Please make the appropriate changes..
        /// </summary>
        public static string DEV1242 {
            get {
                return ResourceManager.GetString("DEV1242", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The value is not in the required format..
        /// </summary>
        public static string DGN1110042 {
            get {
                return ResourceManager.GetString("DGN1110042", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mailboxes.
        /// </summary>
        public static string DGN1110339 {
            get {
                return ResourceManager.GetString("DGN1110339", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set Full Access.
        /// </summary>
        public static string DGN1110356 {
            get {
                return ResourceManager.GetString("DGN1110356", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Organization.
        /// </summary>
        public static string DGN1110357 {
            get {
                return ResourceManager.GetString("DGN1110357", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Forward To.
        /// </summary>
        public static string DGN1110366 {
            get {
                return ResourceManager.GetString("DGN1110366", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mailboxes.
        /// </summary>
        public static string DGN1110429 {
            get {
                return ResourceManager.GetString("DGN1110429", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the file.
        /// </summary>
        public static string DGN1110431 {
            get {
                return ResourceManager.GetString("DGN1110431", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Shared mailboxes.
        /// </summary>
        public static string DGN1110528 {
            get {
                return ResourceManager.GetString("DGN1110528", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set Read Access (No Mail).
        /// </summary>
        public static string DGN1110533 {
            get {
                return ResourceManager.GetString("DGN1110533", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Update Mail Folder Permission.
        /// </summary>
        public static string DGN1110540 {
            get {
                return ResourceManager.GetString("DGN1110540", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to User mailboxes.
        /// </summary>
        public static string DGN1110570 {
            get {
                return ResourceManager.GetString("DGN1110570", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Resource mailboxes.
        /// </summary>
        public static string DGN1110579 {
            get {
                return ResourceManager.GetString("DGN1110579", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mailbox Type.
        /// </summary>
        public static string DGN1110617 {
            get {
                return ResourceManager.GetString("DGN1110617", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SIP Trunking.
        /// </summary>
        public static string GarvaVanCommunication {
            get {
                return ResourceManager.GetString("GarvaVanCommunication", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company Name.
        /// </summary>
        public static string GN00001077 {
            get {
                return ResourceManager.GetString("GN00001077", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company.
        /// </summary>
        public static string GN00001134 {
            get {
                return ResourceManager.GetString("GN00001134", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to add-on.
        /// </summary>
        public static string GN00001489 {
            get {
                return ResourceManager.GetString("GN00001489", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Billing.
        /// </summary>
        public static string GN00001490 {
            get {
                return ResourceManager.GetString("GN00001490", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Payment Group.
        /// </summary>
        public static string GN0000196 {
            get {
                return ResourceManager.GetString("GN0000196", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please select at least one member..
        /// </summary>
        public static string GN0000311 {
            get {
                return ResourceManager.GetString("GN0000311", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Bonuses.
        /// </summary>
        public static string GN0000319 {
            get {
                return ResourceManager.GetString("GN0000319", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select.
        /// </summary>
        public static string GN0000370 {
            get {
                return ResourceManager.GetString("GN0000370", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Permissions.
        /// </summary>
        public static string GN0000622 {
            get {
                return ResourceManager.GetString("GN0000622", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Id.
        /// </summary>
        public static string GN0000678 {
            get {
                return ResourceManager.GetString("GN0000678", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Invoices.
        /// </summary>
        public static string GN0000683 {
            get {
                return ResourceManager.GetString("GN0000683", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Payments.
        /// </summary>
        public static string GN0000684 {
            get {
                return ResourceManager.GetString("GN0000684", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Balance.
        /// </summary>
        public static string GN0000693 {
            get {
                return ResourceManager.GetString("GN0000693", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to and.
        /// </summary>
        public static string GN00008017 {
            get {
                return ResourceManager.GetString("GN00008017", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The subscription could not be processed..
        /// </summary>
        public static string GN00008058 {
            get {
                return ResourceManager.GetString("GN00008058", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The vendor reseller is not valid for this license..
        /// </summary>
        public static string GN00008060 {
            get {
                return ResourceManager.GetString("GN00008060", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to User already available..
        /// </summary>
        public static string GN00008061 {
            get {
                return ResourceManager.GetString("GN00008061", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to License already added..
        /// </summary>
        public static string GN00008062 {
            get {
                return ResourceManager.GetString("GN00008062", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customers.
        /// </summary>
        public static string GN0000850 {
            get {
                return ResourceManager.GetString("GN0000850", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Persistent Chat pool.
        /// </summary>
        public static string GN0000862 {
            get {
                return ResourceManager.GetString("GN0000862", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Unlimited.
        /// </summary>
        public static string GN0000908 {
            get {
                return ResourceManager.GetString("GN0000908", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to None.
        /// </summary>
        public static string GN0000918 {
            get {
                return ResourceManager.GetString("GN0000918", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All Customers.
        /// </summary>
        public static string GN0000934 {
            get {
                return ResourceManager.GetString("GN0000934", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Payments.
        /// </summary>
        public static string GN000120 {
            get {
                return ResourceManager.GetString("GN000120", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Client Name.
        /// </summary>
        public static string GN000170 {
            get {
                return ResourceManager.GetString("GN000170", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Exchange Hosting.
        /// </summary>
        public static string GN0002000 {
            get {
                return ResourceManager.GetString("GN0002000", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customer Account Number.
        /// </summary>
        public static string GN000924 {
            get {
                return ResourceManager.GetString("GN000924", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sync Skype for Business User.
        /// </summary>
        public static string GroupJobs001 {
            get {
                return ResourceManager.GetString("GroupJobs001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add Skype for Business User.
        /// </summary>
        public static string GroupJobs002 {
            get {
                return ResourceManager.GetString("GroupJobs002", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Update Skype for Business User.
        /// </summary>
        public static string GroupJobs003 {
            get {
                return ResourceManager.GetString("GroupJobs003", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable Skype for Business Users.
        /// </summary>
        public static string GroupJobs004 {
            get {
                return ResourceManager.GetString("GroupJobs004", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Disable Skype for Business Users.
        /// </summary>
        public static string GroupJobs005 {
            get {
                return ResourceManager.GetString("GroupJobs005", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Send Skype for Business Password Change.
        /// </summary>
        public static string GroupJobs006 {
            get {
                return ResourceManager.GetString("GroupJobs006", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Remove Skype for Business User.
        /// </summary>
        public static string GroupJobs007 {
            get {
                return ResourceManager.GetString("GroupJobs007", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Set Skype for Business Permissions.
        /// </summary>
        public static string GroupJobs008 {
            get {
                return ResourceManager.GetString("GroupJobs008", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Release Skype for Business Permissions.
        /// </summary>
        public static string GroupJobs009 {
            get {
                return ResourceManager.GetString("GroupJobs009", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sync Skype for Business Users.
        /// </summary>
        public static string GroupJobs010 {
            get {
                return ResourceManager.GetString("GroupJobs010", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Process Skype for Business Users.
        /// </summary>
        public static string GroupJobs011 {
            get {
                return ResourceManager.GetString("GroupJobs011", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Sync CRM User.
        /// </summary>
        public static string GroupJobs012 {
            get {
                return ResourceManager.GetString("GroupJobs012", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add CRM User.
        /// </summary>
        public static string GroupJobs013 {
            get {
                return ResourceManager.GetString("GroupJobs013", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Update CRM User.
        /// </summary>
        public static string GroupJobs014 {
            get {
                return ResourceManager.GetString("GroupJobs014", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable CRM Users.
        /// </summary>
        public static string GroupJobs015 {
            get {
                return ResourceManager.GetString("GroupJobs015", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Disable CRM Users.
        /// </summary>
        public static string GroupJobs016 {
            get {
                return ResourceManager.GetString("GroupJobs016", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Microsoft 365 verification failed..
        /// </summary>
        public static string L0027 {
            get {
                return ResourceManager.GetString("L0027", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to License Usage Report.
        /// </summary>
        public static string LicenseUsageReport {
            get {
                return ResourceManager.GetString("LicenseUsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your locale is not supported..
        /// </summary>
        public static string LocaleNotSupported {
            get {
                return ResourceManager.GetString("LocaleNotSupported", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to A chat category with this name already exists..
        /// </summary>
        public static string Lync036 {
            get {
                return ResourceManager.GetString("Lync036", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to A queue with this name already exists..
        /// </summary>
        public static string Lync228 {
            get {
                return ResourceManager.GetString("Lync228", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to A chat room with this name already exists..
        /// </summary>
        public static string Lync304 {
            get {
                return ResourceManager.GetString("Lync304", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active Directory.
        /// </summary>
        public static string M0104 {
            get {
                return ResourceManager.GetString("M0104", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CRM.
        /// </summary>
        public static string M0130 {
            get {
                return ResourceManager.GetString("M0130", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skype for Business.
        /// </summary>
        public static string M0901 {
            get {
                return ResourceManager.GetString("M0901", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Mailbox.
        /// </summary>
        public static string Mailbox {
            get {
                return ResourceManager.GetString("Mailbox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Disable Mailbox Audit.
        /// </summary>
        public static string MailBox_Disable_Audit {
            get {
                return ResourceManager.GetString("MailBox_Disable_Audit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable Mailbox Audit.
        /// </summary>
        public static string MailBox_Enable_Audit {
            get {
                return ResourceManager.GetString("MailBox_Enable_Audit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Export Mailbox to PST.
        /// </summary>
        public static string MailBox_ExportPST {
            get {
                return ResourceManager.GetString("MailBox_ExportPST", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import PST to Mailbox.
        /// </summary>
        public static string Mailbox_ImportPST {
            get {
                return ResourceManager.GetString("Mailbox_ImportPST", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Usage Report.
        /// </summary>
        public static string O365UsageReport {
            get {
                return ResourceManager.GetString("O365UsageReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The organization quota has been reached..
        /// </summary>
        public static string OrgQuotaReached {
            get {
                return ResourceManager.GetString("OrgQuotaReached", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Owner Name.
        /// </summary>
        public static string OwnerName {
            get {
                return ResourceManager.GetString("OwnerName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Payment group %pg% cannot be removed because subscriptions still use it..
        /// </summary>
        public static string PGRemoveErrorText {
            get {
                return ResourceManager.GetString("PGRemoveErrorText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to End Customers.
        /// </summary>
        public static string SM200001 {
            get {
                return ResourceManager.GetString("SM200001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Help Desk.
        /// </summary>
        public static string SM400000 {
            get {
                return ResourceManager.GetString("SM400000", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The user domain name is not available..
        /// </summary>
        public static string SMI00805 {
            get {
                return ResourceManager.GetString("SMI00805", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Could not upload.
        /// </summary>
        public static string SMI00859 {
            get {
                return ResourceManager.GetString("SMI00859", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The quantity has to be greater than zero and cannot exceed the quantity sold..
        /// </summary>
        public static string SMI5075 {
            get {
                return ResourceManager.GetString("SMI5075", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to + unlimited add-on.
        /// </summary>
        public static string SMI5962 {
            get {
                return ResourceManager.GetString("SMI5962", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Microsoft 365 sign-up failed..
        /// </summary>
        public static string SMI5983 {
            get {
                return ResourceManager.GetString("SMI5983", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The chat category cannot be removed while chat rooms are still present in it..
        /// </summary>
        public static string SMI6110 {
            get {
                return ResourceManager.GetString("SMI6110", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to does not match any pool with persistent chat installed.
        /// </summary>
        public static string SMI6111 {
            get {
                return ResourceManager.GetString("SMI6111", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No Persistent Chat pool is installed..
        /// </summary>
        public static string SMI6113 {
            get {
                return ResourceManager.GetString("SMI6113", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This domain already exists in Microsoft 365..
        /// </summary>
        public static string SMI6126 {
            get {
                return ResourceManager.GetString("SMI6126", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The user principal name is not available:.
        /// </summary>
        public static string SMI6171 {
            get {
                return ResourceManager.GetString("SMI6171", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All Roles.
        /// </summary>
        public static string SMI687 {
            get {
                return ResourceManager.GetString("SMI687", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Customers.
        /// </summary>
        public static string SMI758 {
            get {
                return ResourceManager.GetString("SMI758", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Resellers.
        /// </summary>
        public static string SMI759 {
            get {
                return ResourceManager.GetString("SMI759", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Disable Users.
        /// </summary>
        public static string SPT002010 {
            get {
                return ResourceManager.GetString("SPT002010", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Open Tickets.
        /// </summary>
        public static string SPT002580 {
            get {
                return ResourceManager.GetString("SPT002580", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Reseller Name.
        /// </summary>
        public static string SPT002811 {
            get {
                return ResourceManager.GetString("SPT002811", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Control Panel.
        /// </summary>
        public static string SPT002977 {
            get {
                return ResourceManager.GetString("SPT002977", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CRM service enabled.
        /// </summary>
        public static string String034 {
            get {
                return ResourceManager.GetString("String034", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SharePoint service enabled.
        /// </summary>
        public static string String035 {
            get {
                return ResourceManager.GetString("String035", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Skype for Business service enabled.
        /// </summary>
        public static string String036 {
            get {
                return ResourceManager.GetString("String036", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Exchange service enabled.
        /// </summary>
        public static string String037 {
            get {
                return ResourceManager.GetString("String037", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Inactive.
        /// </summary>
        public static string String038 {
            get {
                return ResourceManager.GetString("String038", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Active.
        /// </summary>
        public static string String039 {
            get {
                return ResourceManager.GetString("String039", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to All.
        /// </summary>
        public static string String040 {
            get {
                return ResourceManager.GetString("String040", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The zip code is not valid..
        /// </summary>
        public static string String1000 {
            get {
                return ResourceManager.GetString("String1000", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Web Hosting Accounts.
        /// </summary>
        public static string String288 {
            get {
                return ResourceManager.GetString("String288", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Pay Now.
        /// </summary>
        public static string String301 {
            get {
                return ResourceManager.GetString("String301", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to of.
        /// </summary>
        public static string String308 {
            get {
                return ResourceManager.GetString("String308", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Domain Names.
        /// </summary>
        public static string String345 {
            get {
                return ResourceManager.GetString("String345", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Required data is missing..
        /// </summary>
        public static string String348 {
            get {
                return ResourceManager.GetString("String348", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The credit card could not be deleted, so it has been disabled instead..
        /// </summary>
        public static string String356 {
            get {
                return ResourceManager.GetString("String356", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Account Status.
        /// </summary>
        public static string String385 {
            get {
                return ResourceManager.GetString("String385", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Databases.
        /// </summary>
        public static string String49 {
            get {
                return ResourceManager.GetString("String49", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select Reseller Type.
        /// </summary>
        public static string String547 {
            get {
                return ResourceManager.GetString("String547", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Update Microsoft 365 User Settings.
        /// </summary>
        public static string String575 {
            get {
                return ResourceManager.GetString("String575", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to contain at least one special character,.
        /// </summary>
        public static string String623 {
            get {
                return ResourceManager.GetString("String623", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to contain at least one number,.
        /// </summary>
        public static string String624 {
            get {
                return ResourceManager.GetString("String624", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to contain at least one uppercase letter, contain at least one lowercase letter,.
        /// </summary>
        public static string String626 {
            get {
                return ResourceManager.GetString("String626", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Minimum of %length% characters.
        /// </summary>
        public static string String627 {
            get {
                return ResourceManager.GetString("String627", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to %item% is selected in both the allowed and the denied list..
        /// </summary>
        public static string strItemExistsInBoth {
            get {
                return ResourceManager.GetString("strItemExistsInBoth", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The domain name contains a reserved word..
        /// </summary>
        public static string USM0082 {
            get {
                return ResourceManager.GetString("USM0082", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Total Income.
        /// </summary>
        public static string USM0098 {
            get {
                return ResourceManager.GetString("USM0098", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Net Income.
        /// </summary>
        public static string USM0100 {
            get {
                return ResourceManager.GetString("USM0100", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Reseller Commission Summary.
        /// </summary>
        public static string USM0101 {
            get {
                return ResourceManager.GetString("USM0101", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Deductions.
        /// </summary>
        public static string USM0105 {
            get {
                return ResourceManager.GetString("USM0105", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to WHMCS User ID.
        /// </summary>
        public static string USM0159 {
            get {
                return ResourceManager.GetString("USM0159", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enable Litigation Hold.
        /// </summary>
        public static string USM0163 {
            get {
                return ResourceManager.GetString("USM0163", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Company ID.
        /// </summary>
        public static string USM0184 {
            get {
                return ResourceManager.GetString("USM0184", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to View Report.
        /// </summary>
        public static string ViewReport {
            get {
                return ResourceManager.GetString("ViewReport", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The workflow was not found..
        /// </summary>
        public static string WorkflowNotFound {
            get {
                return ResourceManager.GetString("WorkflowNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Work Folders.
        /// </summary>
        public static string Workfolder {
            get {
                return ResourceManager.GetString("Workfolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Shared Work Folders.
        /// </summary>
        public static string Workfolders {
            get {
                return ResourceManager.GetString("Workfolders", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Yes.
        /// </summary>
        public static string Yes {
            get {
                return ResourceManager.GetString("Yes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The zip code is not valid..
        /// </summary>
        public static string ZipInvalid {
            get {
                return ResourceManager.GetString("ZipInvalid", resourceCulture);
            }
        }
    }
}
