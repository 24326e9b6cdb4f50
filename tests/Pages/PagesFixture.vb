''' <summary>
''' The panel's database with what the page tests read: reseller company 2 (its account 20 with company 1),
''' end customers 21 (Acme) and 22 (Bolt) of company 1, each with an Exchange subscription and organisation
''' (acme: a user and a shared mailbox; bolt: one user mailbox), and a billing-only role 3 of company 1 held by
''' employee 11; reseller company 2's customer 23 (Gamma) with Exchange organisation gamma (one mailbox), and its API
''' user "beta-api" / "Beta-Pass1"; a CRM organisation for each of customers 21 and 22; and Skype4B organisation boltchat of customer 22 (an Enterprise
''' Voice user and a disabled one); Microsoft 365 tenant acme.onmicrosoft.com of customer 21 with its licences, two days of Azure
''' consumption (2 and 40 days ago) and a day of Direct Routing calls.
''' </summary>
Public Class PagesFixture
    Inherits ApiFixture

    ''' <summary>
    ''' Inserts the page tests' rows with fixed ids, each after the rows it refers to: subscriptions
    ''' name customers 21 to 23, organisations name subscriptions, and the Office 365 rows name
    ''' hosting 51. PagesTests and ReportsTests assert counts derived from exactly these rows, so
    ''' adding a customer, subscription or mailbox changes their expected numbers.
    ''' </summary>
    Public Sub New()
        ' SQL Server allows IDENTITY_INSERT on only one table per session at a time, so each batch
        ' turns it off again before the next table. Company 2, with ParentCompanyId 1, is the
        ' single reseller the staff dashboard expects.
        Execute("SET IDENTITY_INSERT HB_tblCompanies ON; " &
                "INSERT INTO HB_tblCompanies (CompanyId, ParentCompanyId, CName, CompanyName, FirstName, LastName, ResellerType) VALUES (2, 1, N'Beta', N'Beta Hosting', N'Bea', N'Ta', 1); " &
                "SET IDENTITY_INSERT HB_tblCompanies OFF")
        Execute("SET IDENTITY_INSERT HB_tblRoles ON; INSERT INTO HB_tblRoles (RoleId, CompanyId, RoleName) VALUES (3, 1, N'Billing'); SET IDENTITY_INSERT HB_tblRoles OFF")
        ' Permission 202 is role 3's only grant. The dashboard test expects employee 11 to see the
        ' Billing card but neither Customers nor Hosted Exchange.
        Execute("INSERT INTO HB_tblRolePermissions (RoleId, PermissionId) VALUES (3, 202)")
        ' Employee 10 belongs to reseller company 2. Employee 11 is the company 1 staff member
        ' that SignIn("11") uses, and holds role 3.
        Execute("SET IDENTITY_INSERT HB_tblEmployees ON; " &
                "INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName, LastName, IsDefault) VALUES (10, 2, 0, N'Bea', N'Ta', 1); " &
                "INSERT INTO HB_tblEmployees (EmployeeId, CompanyId, RoleId, FirstName, LastName) VALUES (11, 1, 3, N'Bill', N'Ing'); " &
                "SET IDENTITY_INSERT HB_tblEmployees OFF")
        ' Customer 20 is company 2's own account with company 1 (OwnerId 2). The drop-down and
        ' dashboard tests leave it out and count only 21 and 22 as company 1's end customers.
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; " &
                "INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CompanyName) VALUES (20, 1, 2, N'Bea', N'Ta', N'Beta Hosting'); " &
                "INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CompanyName) VALUES (21, 1, 0, N'Ann', N'Acme', N'Acme'); " &
                "INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CompanyName) VALUES (22, 1, 0, N'Bob', N'Bolt', N'Bolt'); " &
                "SET IDENTITY_INSERT HB_tblCustomers OFF")
        Execute("SET IDENTITY_INSERT HB_tblSubscriptions ON; " &
                "INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (31, 16, 21, 1, N'Acme mail'); " &
                "INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (32, 16, 22, 1, N'Bolt mail'); " &
                "SET IDENTITY_INSERT HB_tblSubscriptions OFF")
        ' ExchHostingId holds the subscription id, tying acme to subscription 31 of customer 21
        ' and bolt to subscription 32 of customer 22.
        Execute("SET IDENTITY_INSERT HB_tblExchangeOrganizations ON; " &
                "INSERT INTO HB_tblExchangeOrganizations (OrganizationId, ExchHostingId, OrganizationName) VALUES (41, 31, N'acme'); " &
                "INSERT INTO HB_tblExchangeOrganizations (OrganizationId, ExchHostingId, OrganizationName) VALUES (42, 32, N'bolt'); " &
                "SET IDENTITY_INSERT HB_tblExchangeOrganizations OFF")
        ' Acme gets one user and one shared mailbox and bolt one user mailbox. These give the
        ' reports' acme:2:1:1 and bolt:1:1:0 and the dashboard's three mailboxes.
        Execute("INSERT INTO HB_tblExchangeMailboxes (OrganizationId, MailboxDisplayName, UPN, EmailAddress, MailboxType) VALUES (41, N'Ann', N'ann@acme.test', N'ann@acme.test', N'User Mailbox')")
        Execute("INSERT INTO HB_tblExchangeMailboxes (OrganizationId, MailboxDisplayName, UPN, EmailAddress, MailboxType) VALUES (41, N'Info', N'info@acme.test', N'info@acme.test', N'Shared Mailbox')")
        Execute("INSERT INTO HB_tblExchangeMailboxes (OrganizationId, MailboxDisplayName, UPN, EmailAddress, MailboxType) VALUES (42, N'Bob', N'bob@bolt.test', N'bob@bolt.test', N'User Mailbox')")
        ' Customer 23, subscription 33 and organisation gamma belong to company 2, so the
        ' reseller's API user sees only gamma.
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CompanyName) VALUES (23, 2, 0, N'Gil', N'Gamma', N'Gamma'); SET IDENTITY_INSERT HB_tblCustomers OFF")
        Execute("SET IDENTITY_INSERT HB_tblSubscriptions ON; INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (33, 16, 23, 2, N'Gamma mail'); " &
                "INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (34, 14, 21, 1, N'Acme CRM'); " &
                "INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (35, 14, 22, 1, N'Bolt CRM'); SET IDENTITY_INSERT HB_tblSubscriptions OFF")
        Execute("SET IDENTITY_INSERT HB_tblExchangeOrganizations ON; INSERT INTO HB_tblExchangeOrganizations (OrganizationId, ExchHostingId, OrganizationName) VALUES (43, 33, N'gamma'); SET IDENTITY_INSERT HB_tblExchangeOrganizations OFF")
        Execute("INSERT INTO HB_tblExchangeMailboxes (OrganizationId, MailboxDisplayName, UPN, EmailAddress, MailboxType) VALUES (43, N'Gil', N'gil@gamma.test', N'gil@gamma.test', N'User Mailbox')")
        Execute("INSERT INTO HB_tblCRMOrganizations (SubscriptionId, OrganizationName, DisplayName) VALUES (34, N'acmecrm', N'Acme Sales'); " &
                "INSERT INTO HB_tblCRMOrganizations (SubscriptionId, OrganizationName, DisplayName) VALUES (35, N'boltcrm', N'Bolt Service')")
        ' Only acme's CRM subscription 34 has a usage row, so the reports show 7 users for acmecrm
        ' and 0 for boltcrm.
        Execute("INSERT INTO HB_tblSubscriptionResourceUsage (SubscriptionId, ResourceKind, Used) VALUES (34, N'CRMUser', 7)")
        Execute("SET IDENTITY_INSERT HB_tblSubscriptions ON; INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (36, 18, 22, 1, N'Bolt chat'); SET IDENTITY_INSERT HB_tblSubscriptions OFF")
        ' Company 1 now has six subscriptions, 31, 32, 34, 35, 36 and 37, matching the dashboard's
        ' Active Subscriptions of 6; 33 is company 2's.
        Execute("SET IDENTITY_INSERT HB_tblSubscriptions ON; INSERT INTO HB_tblSubscriptions (Id, PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (37, 21, 21, 1, N'Acme 365'); SET IDENTITY_INSERT HB_tblSubscriptions OFF")
        ' Hosting 51 is the key that every following tenant, licence and usage row refers to.
        Execute("SET IDENTITY_INSERT HB_tblO365Hosting ON; INSERT INTO HB_tblO365Hosting (O365HostingId, SubscriptionId) VALUES (51, 37); SET IDENTITY_INSERT HB_tblO365Hosting OFF")
        Execute("INSERT INTO HB_tblO365Tenants (O365HostingId, TenantName) VALUES (51, N'acme.onmicrosoft.com')")
        ' With 10 licences and 7 assigned, the detailed CSP report's AvailableLicenses is 10 − 7 =
        ' 3.
        Execute("INSERT INTO HB_tblCSPSubscriptionUsage (O365HostingId, OfferId, OfferName, Quantity, AssignedLicenses) VALUES (51, N'O-1', N'Business Standard', 10, 7)")
        ' The two dates sit on either side of a seven-day window. A report starting seven days ago
        ' returns only the row of two days ago (quantity 2, cost 2.5).
        Execute("INSERT INTO HB_tblAzureUsage (O365HostingId, UsageDate, MeterCategory, Quantity, Cost) VALUES (51, @p0, N'Storage', 2, 2.5); " &
                "INSERT INTO HB_tblAzureUsage (O365HostingId, UsageDate, MeterCategory, Quantity, Cost) VALUES (51, @p1, N'Storage', 3, 1.5)", Date.Today.AddDays(-2), Date.Today.AddDays(-40))
        Execute("INSERT INTO HB_tblTeamsDirectRoutingUsage (O365HostingId, CallDate, Calls, Minutes) VALUES (51, @p0, 3, 12.5)", Date.Today)
        Execute("INSERT INTO HB_tblLyncHosting (SubscriptionId, OrgName) VALUES (36, N'boltchat')")
        ' Bob is enabled with Enterprise Voice and Old has both off. The Skype report therefore
        ' counts one user and one voice user, and lists only bob.
        Execute("INSERT INTO HB_tblLyncUsers (SubscriptionId, SIPAddress, DisplayName, EnterpriseVoiceEnabled, IsEnabled) VALUES (36, N'bob@bolt.test', N'Bob', 1, 1); " &
                "INSERT INTO HB_tblLyncUsers (SubscriptionId, SIPAddress, DisplayName, EnterpriseVoiceEnabled, IsEnabled) VALUES (36, N'old@bolt.test', N'Old', 0, 0)")
        ' This employee has no fixed id, so the table generates it. Login and password are stored
        ' through the panel's own EncryptLogin and Encrypt, so that signing in as beta-api /
        ' Beta-Pass1 matches.
        Execute("INSERT INTO HB_tblEmployees (CompanyId, RoleId, FirstName, LastName, PassportLogin, PassportPassword, IsAPIUser) VALUES (2, 0, N'API', N'Beta', @p0, @p1, 1)",
                RendaVik.TalriRel.DBCore.SystemSettings.EncryptLogin("beta-api"), RendaVik.TalriRel.Utility.Utility.Encrypt("Beta-Pass1"))
    End Sub
End Class
