Imports System.Web
Imports RendaVik.TalriRel.BusinessObjects.Arguments
Imports RendaVik.TalriRel.BusinessObjects.Responses
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.Utility
Imports Newtonsoft.Json
Imports System.Security.AccessControl
Imports RendaVik.TalriRel.DataModels.Common

Partial Public Class Helper

    ''' <summary>
    ''' For each feature flag, this passes the flag's current template value to
    ''' GetEffectivePermission. It also passes whether the staff member's list holds that flag's
    ''' numeric id, and assigns the result back to the flag. Obj is ByRef, so the caller sees the
    ''' new values whether AccessTemplates is a class or a structure. Only properties are assigned
    ''' and Obj itself is never replaced.
    ''' </summary>
    Private Shared Sub OverrideEmployeePermissions(ByRef Obj As AccessTemplates)
        ' This needs a live request with session state. Outside one, HttpContext.Current or its
        ' Session is Nothing, and this line throws. The list is read once, so every check below
        ' tests the same string. If the list is Nothing, the first Contains call throws. An empty
        ' list matches no id.
        Dim ListEmpAllowedPermissionsAccessTemplate As String = SystemSettings.AccessAllowedList(CStr(HttpContext.Current.Session.Item("EmployeeId")))
        ' An id counts as granted only when the list holds it with a comma on each side. With the
        ' list ",25,440,", the pattern ",25," matches, but ",44," and ",2," do not. So a short id
        ' never matches inside a longer one. The first and last ids in the list therefore need a
        ' leading and a trailing comma, or they are never found. For example, "25,440" matches
        ' neither 25 nor 440.
        Obj.AllowToManagePasswordLessAuthentication = GetEffectivePermission(Obj.AllowToManagePasswordLessAuthentication, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 578 & ","))
        ' The ids from here down to DomainNameManageAllowed run downward from 577 to 565, opposite
        ' to line order.
        Obj.MailUserManagementAllowed = GetEffectivePermission(Obj.MailUserManagementAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 577 & ","))
        ' DomainDNSManageAllowed tests 574 straight after 577, so 575 and 576 are not tested
        ' anywhere in this method. With the list ",574,575,", only this flag gets True as its
        ' second argument.
        Obj.DomainDNSManageAllowed = GetEffectivePermission(Obj.DomainDNSManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 574 & ","))
        ' TransferCodeManageAllowed reads its own current value before the assignment.
        ' GetEffectivePermission therefore receives the template's value as the first argument,
        ' not a default.
        Obj.TransferCodeManageAllowed = GetEffectivePermission(Obj.TransferCodeManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 573 & ","))
        ' The & operator joins the number literal with commas, so the search text is the five
        ' characters ",572,". A list entry written with a space, as ", 572,", does not match.
        Obj.CustomNameServerManageAllowed = GetEffectivePermission(Obj.CustomNameServerManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 572 & ","))
        ' A list holding 571 more than once, as ",571,571,", still yields a single True here.
        ' Contains only reports whether the text occurs, so duplicates change nothing.
        Obj.DomainNameServerManageAllowed = GetEffectivePermission(Obj.DomainNameServerManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 571 & ","))
        ' Position in the list does not matter. Both ",570,565," and ",565,570," give True for
        ' this line and for DomainNameManageAllowed below.
        Obj.LockUnLockManageAllowed = GetEffectivePermission(Obj.LockUnLockManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 570 & ","))
        ' ContactRemoveAllowed uses 569 and ContactEditAllowed uses 568, so the remove grant has
        ' the higher id of the two.
        Obj.ContactRemoveAllowed = GetEffectivePermission(Obj.ContactRemoveAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 569 & ","))
        ' Each line is computed on its own. Granting 566 for ContactManageAllowed feeds nothing
        ' into this call, which sees only whether ",568," occurs.
        Obj.ContactEditAllowed = GetEffectivePermission(Obj.ContactEditAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 568 & ","))
        ' With the list ",5676,", this test gives False. The text ",567" occurs, but no comma
        ' follows it.
        Obj.ContactAddAllowed = GetEffectivePermission(Obj.ContactAddAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 567 & ","))
        Obj.ContactManageAllowed = GetEffectivePermission(Obj.ContactManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 566 & ","))
        ' DomainNameManageAllowed closes the downward run at 565. The next id down, 564, is tested
        ' for AllowToAddUserMailbox among the Exchange lines.
        Obj.DomainNameManageAllowed = GetEffectivePermission(Obj.DomainNameManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 565 & ","))
        ' OrgRemoveAllowed shares id 361 with ADOrganizationRemove further down.
        Obj.OrgRemoveAllowed = GetEffectivePermission(Obj.OrgRemoveAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 361 & ","))
        ' ShowAuditLogs tests 73, one of only five ids below 100 here, with 25, 31, 94 and 99. A
        ' list ",730," gives False because the comma must come right after 73.
        Obj.ShowAuditLogs = GetEffectivePermission(Obj.ShowAuditLogs, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 73 & ","))
        ' RecoveryManagementAllowed uses 521 and ManageRecycleBin on the next line uses 520, so
        ' these two also run downward.
        Obj.RecoveryManagementAllowed = GetEffectivePermission(Obj.RecoveryManagementAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 521 & ","))
        ' For the list ",520,", ManageRecycleBin receives True. RecoveryManagementAllowed above
        ' receives False, because ",521," does not occur.
        Obj.ManageRecycleBin = GetEffectivePermission(Obj.ManageRecycleBin, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 520 & ","))
        ' AllowCustomerToChangePassword tests 94. AllowContactToChangePassword below tests the
        ' same text, so changing the id on only one of the two lines would split their grants.
        Obj.AllowCustomerToChangePassword = GetEffectivePermission(Obj.AllowCustomerToChangePassword, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 94 & ","))
        ' Id 94 is tested for both the customer and the contact password flag, so the two always
        ' get the same grant.
        Obj.AllowContactToChangePassword = GetEffectivePermission(Obj.AllowContactToChangePassword, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 94 & ","))
        ' AllowResellerToProcessSQ tests 31. Of all ids tested in this method, only 25 is lower.
        Obj.AllowResellerToProcessSQ = GetEffectivePermission(Obj.AllowResellerToProcessSQ, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 31 & ","))

        'NameSpace Permissions
        Obj.DigiCertSSLManageAllowed = GetEffectivePermission(Obj.DigiCertSSLManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 468 & ","))
        ' From here through ShowWebHostingReports, ids stay within 440 to 481. SSLCert reuses 468
        ' from the DigiCert line above.
        Obj.AllowWebHostingManage = GetEffectivePermission(Obj.AllowWebHostingManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 440 & ","))
        ' WebAccountsManageAllowed tests 25, the lowest id in the method, even though the lines
        ' around it use 440 and up. With the list ",25,440,", both this flag and
        ' AllowWebHostingManage above get True as their second argument.
        Obj.WebAccountsManageAllowed = GetEffectivePermission(Obj.WebAccountsManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 25 & ","))
        ' DomainAddAllowed and DomainEditAllowed use 451 and 452. RenameDomain uses 450 and
        ' DomainDeletion uses 453 further down.
        Obj.DomainAddAllowed = GetEffectivePermission(Obj.DomainAddAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 451 & ","))
        ' DomainEditAllowed passes True only for ",452,". A list with just ",451," grants the add
        ' flag above but not this one.
        Obj.DomainEditAllowed = GetEffectivePermission(Obj.DomainEditAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 452 & ","))
        ' DedicatedIPManageAllowed uses 479. Id 480 is not tested anywhere in this method, and 481
        ' goes to ShowWebHostingReports.
        Obj.DedicatedIPManageAllowed = GetEffectivePermission(Obj.DedicatedIPManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 479 & ","))

        ' The three limited hosting account flags use 442 to 444 in line order. Id 441 is not
        ' tested in this method.
        Obj.DNSOnlyHostingAccounts = GetEffectivePermission(Obj.DNSOnlyHostingAccounts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 442 & ","))
        Obj.DBOnlyHostingAccounts = GetEffectivePermission(Obj.DBOnlyHostingAccounts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 443 & ","))
        ' MailOnlyHostingAccounts uses 444. The mail domain flags further down use 473 to 475, so
        ' this flag is granted apart from them.
        Obj.MailOnlyHostingAccounts = GetEffectivePermission(Obj.MailOnlyHostingAccounts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 444 & ","))
        ' TempURLManageAllowed uses 472, and the two mail domain flags after it use 474 and 475.
        ' The 473 between them belongs to MailDomains further down, so these lines are not in id
        ' order.
        Obj.TempURLManageAllowed = GetEffectivePermission(Obj.TempURLManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 472 & ","))
        Obj.MailDomainTurnOnOffAllowed = GetEffectivePermission(Obj.MailDomainTurnOnOffAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 474 & ","))
        ' MailDomainAliasesAllowed uses 475. It stands apart from DomainAlias, which uses 446 a
        ' few lines down.
        Obj.MailDomainAliasesAllowed = GetEffectivePermission(Obj.MailDomainAliasesAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 475 & ","))
        ' SubDomain, DomainAlias and DomainLimits use 445 to 447 in line order. They continue from
        ' the 442 to 444 account flags above.
        Obj.SubDomain = GetEffectivePermission(Obj.SubDomain, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 445 & ","))
        Obj.DomainAlias = GetEffectivePermission(Obj.DomainAlias, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 446 & ","))
        Obj.DomainLimits = GetEffectivePermission(Obj.DomainLimits, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 447 & ","))
        ' FTPUsers uses 449, right after DomainLimits at 447. Id 448 is not tested anywhere in
        ' this method.
        Obj.FTPUsers = GetEffectivePermission(Obj.FTPUsers, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 449 & ","))
        ' RenameDomain uses 450, one below DomainAddAllowed at 451 near the top of this group.
        Obj.RenameDomain = GetEffectivePermission(Obj.RenameDomain, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 450 & ","))
        ' DomainDeletion and DomainTurnOff use 453 and 454, carrying on from DomainEditAllowed at
        ' 452.
        Obj.DomainDeletion = GetEffectivePermission(Obj.DomainDeletion, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 453 & ","))
        Obj.DomainTurnOff = GetEffectivePermission(Obj.DomainTurnOff, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 454 & ","))
        ' From URLRedirection to FileManager, the ids run 455 to 467, one per line in line order.
        Obj.URLRedirection = GetEffectivePermission(Obj.URLRedirection, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 455 & ","))
        Obj.DefaultDoc = GetEffectivePermission(Obj.DefaultDoc, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 456 & ","))
        Obj.CustomError = GetEffectivePermission(Obj.CustomError, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 457 & ","))
        Obj.MIMEType = GetEffectivePermission(Obj.MIMEType, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 458 & ","))
        Obj.VirtualFolders = GetEffectivePermission(Obj.VirtualFolders, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 459 & ","))
        ' Each scripting flag from ASPScripting to ColdFusionScripting tests its own id, 460 to
        ' 464. A list that holds only ",462," passes True just for PHPScripting.
        Obj.ASPScripting = GetEffectivePermission(Obj.ASPScripting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 460 & ","))
        Obj.ASPNetScripting = GetEffectivePermission(Obj.ASPNetScripting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 461 & ","))
        Obj.PHPScripting = GetEffectivePermission(Obj.PHPScripting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 462 & ","))
        Obj.PerlScripting = GetEffectivePermission(Obj.PerlScripting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 463 & ","))
        Obj.ColdFusionScripting = GetEffectivePermission(Obj.ColdFusionScripting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 464 & ","))
        ' Databases uses 465 and ODBCDSN uses 466. A list ",4650," gives False here because no
        ' comma follows 465.
        Obj.Databases = GetEffectivePermission(Obj.Databases, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 465 & ","))
        Obj.ODBCDSN = GetEffectivePermission(Obj.ODBCDSN, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 466 & ","))
        ' FileManager uses 467, the last id before the 468 that SSLCert and
        ' DigiCertSSLManageAllowed both test.
        Obj.FileManager = GetEffectivePermission(Obj.FileManager, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 467 & ","))
        ' Id 468 is also tested for DigiCertSSLManageAllowed above, so one grant drives both
        ' flags.
        Obj.SSLCert = GetEffectivePermission(Obj.SSLCert, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 468 & ","))
        ' SharedSSL uses 469, apart from the shared 468, so SSLCert and SharedSSL can be granted
        ' separately.
        Obj.SharedSSL = GetEffectivePermission(Obj.SharedSSL, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 469 & ","))
        ' WebsiteStats and DNSZone use 470 and 471. The next id, 472, is tested for
        ' TempURLManageAllowed above.
        Obj.WebsiteStats = GetEffectivePermission(Obj.WebsiteStats, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 470 & ","))
        Obj.DNSZone = GetEffectivePermission(Obj.DNSZone, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 471 & ","))

        ' MailDomains uses 473. That id falls between TempURLManageAllowed at 472 and
        ' MailDomainTurnOnOffAllowed at 474 above.
        Obj.MailDomains = GetEffectivePermission(Obj.MailDomains, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 473 & ","))

        ' The three mail account flags use 476 to 478 in line order, just past the mail domain
        ' alias flag at 475.
        Obj.EmailAccounts = GetEffectivePermission(Obj.EmailAccounts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 476 & ","))
        Obj.EmailLists = GetEffectivePermission(Obj.EmailLists, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 477 & ","))
        Obj.EmailGroups = GetEffectivePermission(Obj.EmailGroups, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 478 & ","))

        ' ShowWebHostingReports uses 481, the highest id among the hosting lines.
        Obj.ShowWebHostingReports = GetEffectivePermission(Obj.ShowWebHostingReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 481 & ","))

        'Exchange Permissions
        Obj.ExchPublicFolderManage = GetEffectivePermission(Obj.ExchPublicFolderManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 104 & ","))
        ' ExchWirelessManage and ExchDisclaimerManage use 108 and 109. The public folder add, edit
        ' and remove flags further down take 105 to 107.
        Obj.ExchWirelessManage = GetEffectivePermission(Obj.ExchWirelessManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 108 & ","))
        Obj.ExchDisclaimerManage = GetEffectivePermission(Obj.ExchDisclaimerManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 109 & ","))
        ' ExchSignatureManage and ExchTransportRulesManage use 579 and 580, far from the 104 to
        ' 111 ids on the Exchange lines around them.
        Obj.ExchSignatureManage = GetEffectivePermission(Obj.ExchSignatureManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 579 & ","))
        Obj.ExchTransportRulesManage = GetEffectivePermission(Obj.ExchTransportRulesManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 580 & ","))
        ' MailFlowMoniteringAllowed shares id 122 with ExchMailFlowSettings further down.
        Obj.MailFlowMoniteringAllowed = GetEffectivePermission(Obj.MailFlowMoniteringAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 122 & ","))
        ' ExchRetentionManage and ExchMobileDevicePolicy use 110 and 111, following 108 and 109 on
        ' the wireless and disclaimer lines.
        Obj.ExchRetentionManage = GetEffectivePermission(Obj.ExchRetentionManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 110 & ","))
        Obj.ExchMobileDevicePolicy = GetEffectivePermission(Obj.ExchMobileDevicePolicy, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 111 & ","))
        ' ExchMailboxPermissions shares id 129 with ExchMBPermissionManage further down.
        Obj.ExchMailboxPermissions = GetEffectivePermission(Obj.ExchMailboxPermissions, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 129 & ","))

        ' ExchMailboxRemove uses 114, while ExchApplicationImpersonation further down uses 113. No
        ' other line tests either id.
        Obj.ExchMailboxRemove = GetEffectivePermission(Obj.ExchMailboxRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 114 & ","))
        ' MailboxAuditLogManagementAllowed uses 184. That is one above ExchangeRBACManageAllowed
        ' at 183, though the two lines sit far apart.
        Obj.MailboxAuditLogManagementAllowed = GetEffectivePermission(Obj.MailboxAuditLogManagementAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 184 & ","))
        ' ExchLitigationHold uses 117. The four mailbox type flags after it take 118 to 121 in
        ' line order.
        Obj.ExchLitigationHold = GetEffectivePermission(Obj.ExchLitigationHold, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 117 & ","))
        Obj.ExchLinkedMBManage = GetEffectivePermission(Obj.ExchLinkedMBManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 118 & ","))
        Obj.ExchSharedMBManage = GetEffectivePermission(Obj.ExchSharedMBManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 119 & ","))
        Obj.ExchRoomMBManage = GetEffectivePermission(Obj.ExchRoomMBManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 120 & ","))
        ' ExchEquipmentMBManage uses 121. The next Exchange id, 122, is the one tested for both
        ' MailFlowMoniteringAllowed and ExchMailFlowSettings.
        Obj.ExchEquipmentMBManage = GetEffectivePermission(Obj.ExchEquipmentMBManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 121 & ","))
        ' Id 122 also drives MailFlowMoniteringAllowed above, so both flags follow one grant.
        Obj.ExchMailFlowSettings = GetEffectivePermission(Obj.ExchMailFlowSettings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 122 & ","))
        ' ExchaForwardingManage, ExchLimitsManage and ExchRestrictionsManage use 123 to 125 in
        ' line order.
        Obj.ExchaForwardingManage = GetEffectivePermission(Obj.ExchaForwardingManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 123 & ","))
        Obj.ExchLimitsManage = GetEffectivePermission(Obj.ExchLimitsManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 124 & ","))
        Obj.ExchRestrictionsManage = GetEffectivePermission(Obj.ExchRestrictionsManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 125 & ","))
        ' Id 129 is shared with ExchMailboxPermissions above, so both flags follow one grant.
        Obj.ExchMBPermissionManage = GetEffectivePermission(Obj.ExchMBPermissionManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 129 & ","))
        ' The mailbox settings flags from ExchMBAdvanceManage to ExchAutoReplyManage use 130 to
        ' 135 in line order. Ids 126 to 128 are tested further down for retention, mobile devices
        ' and the calendar.
        Obj.ExchMBAdvanceManage = GetEffectivePermission(Obj.ExchMBAdvanceManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 130 & ","))
        Obj.ExchStorageQuotaManage = GetEffectivePermission(Obj.ExchStorageQuotaManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 131 & ","))
        Obj.ExchMBFeaturesManage = GetEffectivePermission(Obj.ExchMBFeaturesManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 132 & ","))
        Obj.ExchMBPersonalArchive = GetEffectivePermission(Obj.ExchMBPersonalArchive, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 133 & ","))
        Obj.ExchUMManage = GetEffectivePermission(Obj.ExchUMManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 134 & ","))
        Obj.ExchAutoReplyManage = GetEffectivePermission(Obj.ExchAutoReplyManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 135 & ","))
        ' ExchApplicationImpersonation uses 113, out of order among the 130 to 135 lines around
        ' it.
        Obj.ExchApplicationImpersonation = GetEffectivePermission(Obj.ExchApplicationImpersonation, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 113 & ","))
        ' ExchangeRBACManageAllowed uses 183, one below MailboxAuditLogManagementAllowed at 184.
        Obj.ExchangeRBACManageAllowed = GetEffectivePermission(Obj.ExchangeRBACManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 183 & ","))

        ' These ids run 550, 541, 544, 542, 543 and then 545 to 548, not in line order.
        Obj.SyncFromBackendAllowed = GetEffectivePermission(Obj.SyncFromBackendAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 550 & ","))
        ' AllowExportMailboxForwarding uses 541, the lowest id in this export and compliance run.
        Obj.AllowExportMailboxForwarding = GetEffectivePermission(Obj.AllowExportMailboxForwarding, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 541 & ","))
        ' With the list ",542,543,", the two export lines below get True. AllowExportMembersReport
        ' gets False, because it needs ",544,".
        Obj.AllowExportMembersReport = GetEffectivePermission(Obj.AllowExportMembersReport, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 544 & ","))
        Obj.AllowExportDynamicDistributionLists = GetEffectivePermission(Obj.AllowExportDynamicDistributionLists, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 542 & ","))
        Obj.AllowExportDLToExcel = GetEffectivePermission(Obj.AllowExportDLToExcel, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 543 & ","))
        ' AllowUpdateReceiptSetting uses 545. No other line in the method tests any of 545 to 548,
        ' so each of these four flags has its own grant.
        Obj.AllowUpdateReceiptSetting = GetEffectivePermission(Obj.AllowUpdateReceiptSetting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 545 & ","))
        Obj.AllowComplianceManagement = GetEffectivePermission(Obj.AllowComplianceManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 546 & ","))
        ' AllowInPlaceHold tests 547, while AllowToManageInPlaceHold further down tests 561, so
        ' the two hold flags are granted separately.
        Obj.AllowInPlaceHold = GetEffectivePermission(Obj.AllowInPlaceHold, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 547 & ","))
        Obj.AllowAuditing = GetEffectivePermission(Obj.AllowAuditing, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 548 & ","))
        ' ExchMailBoxMobileDevices uses 127, separate from ExchMobileDevicePolicy at 111.
        Obj.ExchMailBoxMobileDevices = GetEffectivePermission(Obj.ExchMailBoxMobileDevices, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 127 & ","))
        ' ShowDomainUserName uses 115, one above ExchMailboxRemove at 114.
        Obj.ShowDomainUserName = GetEffectivePermission(Obj.ShowDomainUserName, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 115 & ","))
        ' AllowCustomMBTemplate uses 137. MailboxTemplateCreationAllowed further down tests the
        ' same text, so changing the id here alone would split the two grants.
        Obj.AllowCustomMBTemplate = GetEffectivePermission(Obj.AllowCustomMBTemplate, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 137 & ","))

        ' ExchPublicFolderAdd uses 105, one above ExchPublicFolderManage at 104 on the first
        ' Exchange line.
        Obj.ExchPublicFolderAdd = GetEffectivePermission(Obj.ExchPublicFolderAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 105 & ","))
        ' The ids here do not follow line order. Edit is tested against 107 and Remove against
        ' 106. Keep each property with its own id when moving lines.
        Obj.ExchPublicFolderEdit = GetEffectivePermission(Obj.ExchPublicFolderEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 107 & ","))
        ' With the list ",106,", only ExchPublicFolderRemove gets True. ExchPublicFolderEdit above
        ' needs ",107,".
        Obj.ExchPublicFolderRemove = GetEffectivePermission(Obj.ExchPublicFolderRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 106 & ","))

        ' ExchMailContactManagement uses 141. The add, remove and edit flags below take 142 to
        ' 144.
        Obj.ExchMailContactManagement = GetEffectivePermission(Obj.ExchMailContactManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 141 & ","))

        Obj.ExchMailContactAdd = GetEffectivePermission(Obj.ExchMailContactAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 142 & ","))
        ' Edit is tested against 144 and Remove against 143, not in line order.
        Obj.ExchMailContactEdit = GetEffectivePermission(Obj.ExchMailContactEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 144 & ","))
        ' For ",143,144," both contact edit and remove get True. For ",143," alone, only
        ' ExchMailContactRemove does.
        Obj.ExchMailContactRemove = GetEffectivePermission(Obj.ExchMailContactRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 143 & ","))

        ' The distribution list flags start with ExchDLManagement at 145 and ExchDLAdd at 146.
        Obj.ExchDLManagement = GetEffectivePermission(Obj.ExchDLManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 145 & ","))
        Obj.ExchDLAdd = GetEffectivePermission(Obj.ExchDLAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 146 & ","))
        ' Edit is tested against 148 and Remove against 147, not in line order.
        Obj.ExchDLEdit = GetEffectivePermission(Obj.ExchDLEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 148 & ","))
        Obj.ExchDLRemove = GetEffectivePermission(Obj.ExchDLRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 147 & ","))
        ' ExchDLMsgApprovalEdit uses 151 and ExchDLRemoveListMembers uses 153. The 152 between
        ' them is tested for AllowtoDistributionListMembership further down.
        Obj.ExchDLMsgApprovalEdit = GetEffectivePermission(Obj.ExchDLMsgApprovalEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 151 & ","))
        Obj.ExchDLRemoveListMembers = GetEffectivePermission(Obj.ExchDLRemoveListMembers, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 153 & ","))

        ' ExchDLEmailManagement uses 154, and the three distribution list address flags after it
        ' use 155 to 157 in line order.
        Obj.ExchDLEmailManagement = GetEffectivePermission(Obj.ExchDLEmailManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 154 & ","))

        Obj.ExchDLAddEmailAddress = GetEffectivePermission(Obj.ExchDLAddEmailAddress, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 155 & ","))
        Obj.ExchDLEditEmailAddress = GetEffectivePermission(Obj.ExchDLEditEmailAddress, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 156 & ","))
        Obj.ExchDLRemoveEmailAddress = GetEffectivePermission(Obj.ExchDLRemoveEmailAddress, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 157 & ","))
        ' AllowExportMailboxPermissions uses 193, apart from the other export flags at 541 to 544
        ' and 592 to 594.
        Obj.AllowExportMailboxPermissions = GetEffectivePermission(Obj.AllowExportMailboxPermissions, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 193 & ","))
        ' The mailbox export uses 592. The matching AD user and group exports use 593 and 594
        ' further down.
        Obj.AllowToExportMailboxes = GetEffectivePermission(Obj.AllowToExportMailboxes, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 592 & ","))
        ' AllowToEnableDisable2FA uses 190, which no other line in the method tests.
        Obj.AllowToEnableDisable2FA = GetEffectivePermission(Obj.AllowToEnableDisable2FA, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 190 & ","))
        ' AllowPSTImport uses 198 and AllowPSTExport on the next line uses 197, so the import and
        ' export ids run downward. AllowPSTDownload further down uses 140.
        Obj.AllowPSTImport = GetEffectivePermission(Obj.AllowPSTImport, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 198 & ","))
        Obj.AllowPSTExport = GetEffectivePermission(Obj.AllowPSTExport, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 197 & ","))
        ' AllowToManageGroupMembership uses 374. That id belongs with the 360 to 375 AD ids
        ' further down, not with the Exchange ids around it.
        Obj.AllowToManageGroupMembership = GetEffectivePermission(Obj.AllowToManageGroupMembership, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 374 & ","))
        ' AllowtoEditCustomAttributes uses 200, the highest id in the 99 to 200 Exchange span.
        Obj.AllowtoEditCustomAttributes = GetEffectivePermission(Obj.AllowtoEditCustomAttributes, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 200 & ","))

        ' ExchDeleteItemRetention and ExchMBCalanderManage use 126 and 128. The 127 between them
        ' belongs to ExchMailBoxMobileDevices above.
        Obj.ExchDeleteItemRetention = GetEffectivePermission(Obj.ExchDeleteItemRetention, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 126 & ","))
        Obj.ExchMBCalanderManage = GetEffectivePermission(Obj.ExchMBCalanderManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 128 & ","))
        ' Id 137 is shared with AllowCustomMBTemplate above, so both flags follow one grant.
        Obj.MailboxTemplateCreationAllowed = GetEffectivePermission(Obj.MailboxTemplateCreationAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 137 & ","))
        ' AllowToAddUserMailbox uses 564, one below DomainNameManageAllowed at 565 near the top.
        Obj.AllowToAddUserMailbox = GetEffectivePermission(Obj.AllowToAddUserMailbox, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 564 & ","))

        ' ExchSPAMFilterManage uses 112, between ExchMobileDevicePolicy at 111 and
        ' ExchApplicationImpersonation at 113.
        Obj.ExchSPAMFilterManage = GetEffectivePermission(Obj.ExchSPAMFilterManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 112 & ","))

        ' OWAPolicyManagementAllowed and AddOWAPolicyAllowed use 582 and 583. Id 581 goes to
        ' AllowToUpdatePasswordSettings further down.
        Obj.OWAPolicyManagementAllowed = GetEffectivePermission(Obj.OWAPolicyManagementAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 582 & ","))
        Obj.AddOWAPolicyAllowed = GetEffectivePermission(Obj.AddOWAPolicyAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 583 & ","))
        ' ExchJournaling uses 136, just past ExchAutoReplyManage at 135.
        Obj.ExchJournaling = GetEffectivePermission(Obj.ExchJournaling, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 136 & ","))
        ' ExchDLAdvanceManage and ExchDLSendAsManage use 149 and 150, after ExchDLEdit at 148.
        Obj.ExchDLAdvanceManage = GetEffectivePermission(Obj.ExchDLAdvanceManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 149 & ","))
        Obj.ExchDLSendAsManage = GetEffectivePermission(Obj.ExchDLSendAsManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 150 & ","))
        ' ExchManagement uses 99, lower than any id tested from the Exchange heading to the end of
        ' the method.
        Obj.ExchManagement = GetEffectivePermission(Obj.ExchManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 99 & ","))
        ' ExchMBEnableDisable uses 158, one past ExchDLRemoveEmailAddress at 157.
        Obj.ExchMBEnableDisable = GetEffectivePermission(Obj.ExchMBEnableDisable, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 158 & ","))
        ' The shared and resource mailbox flags use 595 and 597.
        Obj.ExchEnableDisableADUsersSharedMailbox = GetEffectivePermission(Obj.ExchEnableDisableADUsersSharedMailbox, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 595 & ","))
        ' The resource mailbox flag uses 597. Id 596, between the shared and resource ids, is not
        ' tested in this method.
        Obj.ExchEnableDisableADUsersResourceMailbox = GetEffectivePermission(Obj.ExchEnableDisableADUsersResourceMailbox, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 597 & ","))

        ' DownloadOutlookProfile uses 116, between ShowDomainUserName at 115 and
        ' ExchLitigationHold at 117.
        Obj.DownloadOutlookProfile = GetEffectivePermission(Obj.DownloadOutlookProfile, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 116 & ","))

        ' Id 361 is shared with OrgRemoveAllowed above, so removing an organization is granted the
        ' same way in both places.
        Obj.ADOrganizationRemove = GetEffectivePermission(Obj.ADOrganizationRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 361 & ","))
        ' ADSecurityGroupManage, ADSecurityGroupAdd and ADSecurityGroupRemove use 364 to 366 in
        ' line order.
        Obj.ADSecurityGroupManage = GetEffectivePermission(Obj.ADSecurityGroupManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 364 & ","))
        Obj.ADSecurityGroupAdd = GetEffectivePermission(Obj.ADSecurityGroupAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 365 & ","))
        Obj.ADSecurityGroupRemove = GetEffectivePermission(Obj.ADSecurityGroupRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 366 & ","))
        ' ADUserAdd and ADUserRemove use 367 and 368. ADUserEdit, further down among the Lync
        ' lines, continues with 369.
        Obj.ADUserAdd = GetEffectivePermission(Obj.ADUserAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 367 & ","))
        Obj.ADUserRemove = GetEffectivePermission(Obj.ADUserRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 368 & ","))
        ' ADManage uses 360, after the add and remove lines for 365 to 368. ADUserEdit, with 369,
        ' sits among the Lync lines below.
        Obj.ADManage = GetEffectivePermission(Obj.ADManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 360 & ","))
        ' ADUserAutoDelete uses 370, one past ADUserEdit at 369.
        Obj.ADUserAutoDelete = GetEffectivePermission(Obj.ADUserAutoDelete, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 370 & ","))
        ' EnableADSyncAllowed uses 363. Id 362 is not tested anywhere in this method.
        Obj.EnableADSyncAllowed = GetEffectivePermission(Obj.EnableADSyncAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 363 & ","))
        ' ShowADProfileTab and EditADProfileAllowed use 371 and 372. The ids 373 and 374 go to
        ' AllowCustomSettings and AllowToManageGroupMembership, which sit elsewhere.
        Obj.ShowADProfileTab = GetEffectivePermission(Obj.ShowADProfileTab, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 371 & ","))
        Obj.EditADProfileAllowed = GetEffectivePermission(Obj.EditADProfileAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 372 & ","))
        ' ShowADReports uses 375, the highest id in the AD group.
        Obj.ShowADReports = GetEffectivePermission(Obj.ShowADReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 375 & ","))

        ' The AD user and group export flags use 593 and 594, right after AllowToExportMailboxes
        ' at 592.
        Obj.AllowToExportADUsers = GetEffectivePermission(Obj.AllowToExportADUsers, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 593 & ","))
        Obj.AllowToExportADGroups = GetEffectivePermission(Obj.AllowToExportADGroups, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 594 & ","))
        ' AllowToUpdatePasswordSettings uses 581, one past ExchTransportRulesManage at 580.
        Obj.AllowToUpdatePasswordSettings = GetEffectivePermission(Obj.AllowToUpdatePasswordSettings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 581 & ","))

        ' The Lync lines from AllowLyncManage to LyncUserEdit use 213 to 222 in line order.
        Obj.AllowLyncManage = GetEffectivePermission(Obj.AllowLyncManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 213 & ","))
        Obj.LyncDomainManage = GetEffectivePermission(Obj.LyncDomainManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 214 & ","))
        Obj.LyncDomainAdd = GetEffectivePermission(Obj.LyncDomainAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 215 & ","))
        Obj.LyncDomainRemove = GetEffectivePermission(Obj.LyncDomainRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 216 & ","))
        Obj.LyncDomainSetDefault = GetEffectivePermission(Obj.LyncDomainSetDefault, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 217 & ","))
        ' With ",218," alone, LyncUserManage gets True while LyncUserAdd and LyncUserAddBulk get
        ' False. Each second argument comes only from its own id.
        Obj.LyncUserManage = GetEffectivePermission(Obj.LyncUserManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 218 & ","))
        Obj.LyncUserAdd = GetEffectivePermission(Obj.LyncUserAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 219 & ","))
        Obj.LyncUserAddBulk = GetEffectivePermission(Obj.LyncUserAddBulk, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 220 & ","))
        Obj.LyncUserRemove = GetEffectivePermission(Obj.LyncUserRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 221 & ","))
        Obj.LyncUserEdit = GetEffectivePermission(Obj.LyncUserEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 222 & ","))
        ' AllowUM uses 225 while the two lines after it use 223 and 224, so ids here do not match
        ' line order.
        Obj.LyncUserAllowUM = GetEffectivePermission(Obj.LyncUserAllowUM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 225 & ","))
        Obj.LyncUserEnableDisable = GetEffectivePermission(Obj.LyncUserEnableDisable, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 223 & ","))
        Obj.LyncUserGroupActions = GetEffectivePermission(Obj.LyncUserGroupActions, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 224 & ","))
        ' The federation flags use 226 to 230 in line order, starting just past LyncUserAllowUM at
        ' 225.
        Obj.LyncFederationManage = GetEffectivePermission(Obj.LyncFederationManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 226 & ","))
        Obj.LyncFederationAdd = GetEffectivePermission(Obj.LyncFederationAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 227 & ","))
        Obj.LyncFederationRemove = GetEffectivePermission(Obj.LyncFederationRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 228 & ","))
        Obj.LyncFederationEdit = GetEffectivePermission(Obj.LyncFederationEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 229 & ","))
        Obj.LyncFederationSync = GetEffectivePermission(Obj.LyncFederationSync, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 230 & ","))
        ' LyncPhoneNumberManage, LyncResponseGroupManage and LyncPersistentChatManage use 231 to
        ' 233.
        Obj.LyncPhoneNumberManage = GetEffectivePermission(Obj.LyncPhoneNumberManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 231 & ","))
        Obj.LyncResponseGroupManage = GetEffectivePermission(Obj.LyncResponseGroupManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 232 & ","))
        Obj.LyncPersistentChatManage = GetEffectivePermission(Obj.LyncPersistentChatManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 233 & ","))
        ' The three call report and billing flags use 234 to 236 in line order.
        Obj.LyncShowCallReport = GetEffectivePermission(Obj.LyncShowCallReport, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 234 & ","))
        Obj.LyncShowConfCallReport = GetEffectivePermission(Obj.LyncShowConfCallReport, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 235 & ","))
        Obj.LyncShowCallBilling = GetEffectivePermission(Obj.LyncShowCallBilling, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 236 & ","))
        ' This AD flag sits among the Lync lines. Its id 369 belongs with the 360 to 375 ids in
        ' the AD lines above.
        Obj.ADUserEdit = GetEffectivePermission(Obj.ADUserEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 369 & ","))
        ' ShowSkype4BReports uses 237, one past LyncShowCallBilling at 236.
        Obj.ShowSkype4BReports = GetEffectivePermission(Obj.ShowSkype4BReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 237 & ","))

        ' In this block, ids 240 to 270 run one per line in line order.
        Obj.AllowO365Management = GetEffectivePermission(Obj.AllowO365Management, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 240 & ","))
        ' AllowToManageTenants passes True for ",241," even when ",240," for AllowO365Management
        ' above is absent. Neither line reads the other's result.
        Obj.AllowToManageTenants = GetEffectivePermission(Obj.AllowToManageTenants, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 241 & ","))
        Obj.AllowToAddNewTenants = GetEffectivePermission(Obj.AllowToAddNewTenants, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 242 & ","))
        Obj.AllowToEditExistingTenants = GetEffectivePermission(Obj.AllowToEditExistingTenants, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 243 & ","))
        Obj.AllowToRemoveTenant = GetEffectivePermission(Obj.AllowToRemoveTenant, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 244 & ","))
        ' The O365 domain flags use 245 to 247. A list ",246," grants only
        ' AllowToSetO365DomainDefaultState among them.
        Obj.AllowToManageO365Domains = GetEffectivePermission(Obj.AllowToManageO365Domains, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 245 & ","))
        Obj.AllowToSetO365DomainDefaultState = GetEffectivePermission(Obj.AllowToSetO365DomainDefaultState, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 246 & ","))
        Obj.AllowToRemoveO365Domain = GetEffectivePermission(Obj.AllowToRemoveO365Domain, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 247 & ","))
        ' A list ",249,25," passes True to AllowToAddNewO365Users but not to
        ' AllowtoManageO365Users. Through ",25,", it also passes True to WebAccountsManageAllowed
        ' near the top.
        Obj.AllowtoManageO365Users = GetEffectivePermission(Obj.AllowtoManageO365Users, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 248 & ","))
        Obj.AllowToAddNewO365Users = GetEffectivePermission(Obj.AllowToAddNewO365Users, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 249 & ","))
        Obj.AllowToEditExistingO365Users = GetEffectivePermission(Obj.AllowToEditExistingO365Users, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 250 & ","))
        Obj.AllowToRemoveO365User = GetEffectivePermission(Obj.AllowToRemoveO365User, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 251 & ","))
        ' The shared mailbox flags use 252 to 255, and the resource mailbox flags after them use
        ' 256 to 259.
        Obj.AllowToManageO365SharedMbx = GetEffectivePermission(Obj.AllowToManageO365SharedMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 252 & ","))
        Obj.AllowToAddNewO365SharedMbx = GetEffectivePermission(Obj.AllowToAddNewO365SharedMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 253 & ","))
        Obj.AllowToEditExistingO365SharedMbx = GetEffectivePermission(Obj.AllowToEditExistingO365SharedMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 254 & ","))
        Obj.AllowToRemoveO365SharedMbx = GetEffectivePermission(Obj.AllowToRemoveO365SharedMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 255 & ","))
        Obj.AllowToManageResourceMbx = GetEffectivePermission(Obj.AllowToManageResourceMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 256 & ","))
        Obj.AllowToAddNewO365ResourceMbx = GetEffectivePermission(Obj.AllowToAddNewO365ResourceMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 257 & ","))
        Obj.AllowToEditExistingO365ResourceMbx = GetEffectivePermission(Obj.AllowToEditExistingO365ResourceMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 258 & ","))
        Obj.AllowToRemoveO365ResourceMbx = GetEffectivePermission(Obj.AllowToRemoveO365ResourceMbx, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 259 & ","))
        ' The O365 contact flags use 260 to 263, and the group flags after them use 264 to 267.
        Obj.AllowToManageO365Contacts = GetEffectivePermission(Obj.AllowToManageO365Contacts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 260 & ","))
        Obj.AllowToAddNewO365Contacts = GetEffectivePermission(Obj.AllowToAddNewO365Contacts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 261 & ","))
        Obj.AllowToEditExistingO365Contacts = GetEffectivePermission(Obj.AllowToEditExistingO365Contacts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 262 & ","))
        Obj.AllowToRemoveO365Contact = GetEffectivePermission(Obj.AllowToRemoveO365Contact, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 263 & ","))
        Obj.AllowToManageO365Groups = GetEffectivePermission(Obj.AllowToManageO365Groups, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 264 & ","))
        Obj.AllowToAddNewO365Groups = GetEffectivePermission(Obj.AllowToAddNewO365Groups, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 265 & ","))
        Obj.AllowToEditExistingO365Groups = GetEffectivePermission(Obj.AllowToEditExistingO365Groups, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 266 & ","))
        Obj.AllowToRemoveO365Group = GetEffectivePermission(Obj.AllowToRemoveO365Group, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 267 & ","))
        ' The group job flags use 268 to 270. The run continues at 271 with
        ' O365SPManagementAllowed below.
        Obj.AllowToManageO365GroupJobs = GetEffectivePermission(Obj.AllowToManageO365GroupJobs, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 268 & ","))
        Obj.AllowToRunO365GroupJob = GetEffectivePermission(Obj.AllowToRunO365GroupJob, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 269 & ","))
        Obj.AllowToCancelO365GroupJob = GetEffectivePermission(Obj.AllowToCancelO365GroupJob, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 270 & ","))

        ' O365SPManagementAllowed uses 271, one past the last O365 group job id, 270.
        Obj.O365SPManagementAllowed = GetEffectivePermission(Obj.O365SPManagementAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 271 & ","))
        ' ShowCSPReports gets its first value here from 272. The repeat after the SharePoint lines
        ' passes this result back in, so the value the caller sees comes from that second call.
        Obj.ShowCSPReports = GetEffectivePermission(Obj.ShowCSPReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 272 & ","))
        ' The sync flags here use 551 to 557, one per line in line order.
        Obj.SyncAllwithMicrosoftCSP = GetEffectivePermission(Obj.SyncAllwithMicrosoftCSP, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 551 & ","))
        Obj.SyncDomainsLicensesPoliciesAndRoles = GetEffectivePermission(Obj.SyncDomainsLicensesPoliciesAndRoles, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 552 & ","))
        ' SyncDomains uses 553. SyncDomainsLicensesPoliciesAndRoles on the line above tests its
        ' own 552, so the two sync grants are independent.
        Obj.SyncDomains = GetEffectivePermission(Obj.SyncDomains, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 553 & ","))
        Obj.SyncAllUsersWithMicrosoftCSP = GetEffectivePermission(Obj.SyncAllUsersWithMicrosoftCSP, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 554 & ","))
        Obj.SyncAllContactsWithMicrosoftCSP = GetEffectivePermission(Obj.SyncAllContactsWithMicrosoftCSP, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 555 & ","))
        Obj.SyncAllGroupsWithMicrosoftCSP = GetEffectivePermission(Obj.SyncAllGroupsWithMicrosoftCSP, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 556 & ","))
        ' SyncAllSharePointSitesWithMicrosoft365 uses 557. Ids 558 and 559 are not tested in this
        ' method, and 560 goes to AllowChangingMailboxType.
        Obj.SyncAllSharePointSitesWithMicrosoft365 = GetEffectivePermission(Obj.SyncAllSharePointSitesWithMicrosoft365, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 557 & ","))


        ' The virtual machine ids are split. Lines here use 290 to 318 and 585 to 591, and 299,
        ' 303, 308, 309 to 312 and 549 are tested further down.
        Obj.AllowVPSManagement = GetEffectivePermission(Obj.AllowVPSManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 290 & ","))
        ' AllowtoAddVM, AllowtoRemoveVM and Allowtomanagemachineoperations use 291 to 293, after
        ' AllowVPSManagement at 290.
        Obj.AllowtoAddVM = GetEffectivePermission(Obj.AllowtoAddVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 291 & ","))
        Obj.AllowtoRemoveVM = GetEffectivePermission(Obj.AllowtoRemoveVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 292 & ","))
        Obj.Allowtomanagemachineoperations = GetEffectivePermission(Obj.Allowtomanagemachineoperations, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 293 & ","))

        ' Ids 585 to 591 run one per line in line order.
        Obj.AllowTrunOnOffVM = GetEffectivePermission(Obj.AllowTrunOnOffVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 585 & ","))
        Obj.AllowShutDownVM = GetEffectivePermission(Obj.AllowShutDownVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 586 & ","))
        Obj.AllowResetHardVM = GetEffectivePermission(Obj.AllowResetHardVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 587 & ","))
        Obj.AllowSuspendResumeVM = GetEffectivePermission(Obj.AllowSuspendResumeVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 588 & ","))
        Obj.AllowManageWebConsoleVM = GetEffectivePermission(Obj.AllowManageWebConsoleVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 589 & ","))
        Obj.AllowResetHNVSettingsVM = GetEffectivePermission(Obj.AllowResetHNVSettingsVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 590 & ","))
        ' AllowShieldUnShieldVM uses 591, the last of this run. Id 592 goes to
        ' AllowToExportMailboxes among the Exchange lines.
        Obj.AllowShieldUnShieldVM = GetEffectivePermission(Obj.AllowShieldUnShieldVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 591 & ","))


        ' The host name, memory, processor and snapshot flags use 294 to 298 in line order,
        ' carrying on from 293 above.
        Obj.Allowtochangehostname = GetEffectivePermission(Obj.Allowtochangehostname, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 294 & ","))
        Obj.Allowtochangememorysettings = GetEffectivePermission(Obj.Allowtochangememorysettings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 295 & ","))
        Obj.Allowtochangevirtualprocessors = GetEffectivePermission(Obj.Allowtochangevirtualprocessors, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 296 & ","))
        Obj.Allowtomanagesnapshots = GetEffectivePermission(Obj.Allowtomanagesnapshots, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 297 & ","))
        Obj.Allowtochangesnapshotlimit = GetEffectivePermission(Obj.Allowtochangesnapshotlimit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 298 & ","))
        ' Id 299 is not tested in this run. It is used for ShowDiskManagement further down.
        Obj.Allowtoadddisk = GetEffectivePermission(Obj.Allowtoadddisk, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 300 & ","))
        ' Allowtoremovedisk and Allowtoexpanddisk use 301 and 302, after Allowtoadddisk at 300.
        Obj.Allowtoremovedisk = GetEffectivePermission(Obj.Allowtoremovedisk, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 301 & ","))
        Obj.Allowtoexpanddisk = GetEffectivePermission(Obj.Allowtoexpanddisk, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 302 & ","))
        ' Id 303 is not tested in this run. It is used for ShowNICManagement further down.
        Obj.AllowtoaddNIC = GetEffectivePermission(Obj.AllowtoaddNIC, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 304 & ","))
        ' AllowtomanageNIC and AllowtoremoveNIC use 305 and 306, after AllowtoaddNIC at 304.
        Obj.AllowtomanageNIC = GetEffectivePermission(Obj.AllowtomanageNIC, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 305 & ","))
        Obj.AllowtoremoveNIC = GetEffectivePermission(Obj.AllowtoremoveNIC, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 306 & ","))
        ' AllowToManageVLAN uses 307. Id 308 is tested for ShowVPSReports further down.
        Obj.AllowToManageVLAN = GetEffectivePermission(Obj.AllowToManageVLAN, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 307 & ","))
        ' Ids 318 down to 314 run opposite to line order.
        Obj.AllowToManageBootOrder = GetEffectivePermission(Obj.AllowToManageBootOrder, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 318 & ","))
        Obj.AllowToSyncVM = GetEffectivePermission(Obj.AllowToSyncVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 317 & ","))
        Obj.AllowToChangePasswordVM = GetEffectivePermission(Obj.AllowToChangePasswordVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 316 & ","))
        Obj.AllowToManageBandwidthDetail = GetEffectivePermission(Obj.AllowToManageBandwidthDetail, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 315 & ","))
        ' AllowToManageNICMACAddress uses 314. Id 313, between it and ShowISOImageManagement at
        ' 312, is not tested anywhere in this method.
        Obj.AllowToManageNICMACAddress = GetEffectivePermission(Obj.AllowToManageNICMACAddress, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 314 & ","))
        ' These three use 138, 139 and 152, which sit apart from the nearby 137 to 157 ids in the
        ' Exchange lines above. Search by id, not by position.
        Obj.AllowEmailAddress = GetEffectivePermission(Obj.AllowEmailAddress, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 138 & ","))
        ' AllowToSetPassword uses 139, separate from the 94 tested for the two change password
        ' flags near the top.
        Obj.AllowToSetPassword = GetEffectivePermission(Obj.AllowToSetPassword, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 139 & ","))
        ' AllowtoDistributionListMembership uses 152, between ExchDLMsgApprovalEdit at 151 and
        ' ExchDLRemoveListMembers at 153.
        Obj.AllowtoDistributionListMembership = GetEffectivePermission(Obj.AllowtoDistributionListMembership, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 152 & ","))

        ' AllowChangingMailboxType and AllowToManageInPlaceHold use 560 and 561.
        Obj.AllowChangingMailboxType = GetEffectivePermission(Obj.AllowChangingMailboxType, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 560 & ","))
        Obj.AllowToManageInPlaceHold = GetEffectivePermission(Obj.AllowToManageInPlaceHold, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 561 & ","))
        ' AllowToConfigureLinkedADSettings uses 563. Id 562 is not tested in this method.
        Obj.AllowToConfigureLinkedADSettings = GetEffectivePermission(Obj.AllowToConfigureLinkedADSettings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 563 & ","))

        ' AllowCustomSettings uses 373, an id from the AD range, placed among the Exchange lines.
        Obj.AllowCustomSettings = GetEffectivePermission(Obj.AllowCustomSettings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 373 & ","))
        ' AllowPSTDownload uses 140, next to the 138 and 139 ids above, but it is placed after the
        ' linked AD settings line.
        Obj.AllowPSTDownload = GetEffectivePermission(Obj.AllowPSTDownload, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 140 & ","))

        'SharePoint
        Obj.AllowSPManagement = GetEffectivePermission(Obj.AllowSPManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 330 & ","))
        ' Ids 331 to 350 run one per line in line order.
        Obj.AllowSPFrontEndBbindings = GetEffectivePermission(Obj.AllowSPFrontEndBbindings, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 331 & ","))
        ' AllowSPPortalEdit uses 332. With ",332," alone, AllowSPManagement at 330 still gets
        ' False.
        Obj.AllowSPPortalEdit = GetEffectivePermission(Obj.AllowSPPortalEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 332 & ","))
        ' The SharePoint domain flags use 333 to 336. A list ",336," passes True only to
        ' AllowSPDomainEdit among them.
        Obj.AllowSPDomainManage = GetEffectivePermission(Obj.AllowSPDomainManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 333 & ","))
        Obj.AllowSPDomainAdd = GetEffectivePermission(Obj.AllowSPDomainAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 334 & ","))
        Obj.AllowSPDomainRemove = GetEffectivePermission(Obj.AllowSPDomainRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 335 & ","))
        Obj.AllowSPDomainEdit = GetEffectivePermission(Obj.AllowSPDomainEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 336 & ","))
        ' The permission level flags use 337 to 340.
        Obj.AllowSPPermLevelManage = GetEffectivePermission(Obj.AllowSPPermLevelManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 337 & ","))
        Obj.AllowSPPermLevelAdd = GetEffectivePermission(Obj.AllowSPPermLevelAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 338 & ","))
        Obj.AllowSPPermLevelEdit = GetEffectivePermission(Obj.AllowSPPermLevelEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 339 & ","))
        Obj.AllowSPPermLevelRemove = GetEffectivePermission(Obj.AllowSPPermLevelRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 340 & ","))
        ' The SharePoint group flags use 341 to 344. The add, edit and remove order matches the id
        ' order here, unlike the Exchange contact and list lines.
        Obj.AllowSPGroupsManage = GetEffectivePermission(Obj.AllowSPGroupsManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 341 & ","))
        Obj.AllowSPGroupsAdd = GetEffectivePermission(Obj.AllowSPGroupsAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 342 & ","))
        Obj.AllowSPGroupsEdit = GetEffectivePermission(Obj.AllowSPGroupsEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 343 & ","))
        Obj.AllowSPGroupsRemove = GetEffectivePermission(Obj.AllowSPGroupsRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 344 & ","))
        ' The SharePoint user flags use 345 to 349. With ",345," only AllowSPUsersManage gets True
        ' among them.
        Obj.AllowSPUsersManage = GetEffectivePermission(Obj.AllowSPUsersManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 345 & ","))
        Obj.AllowSPUsersAdd = GetEffectivePermission(Obj.AllowSPUsersAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 346 & ","))
        Obj.AllowSPUsersEdit = GetEffectivePermission(Obj.AllowSPUsersEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 347 & ","))
        Obj.AllowSPUsersRemove = GetEffectivePermission(Obj.AllowSPUsersRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 348 & ","))
        Obj.AllowSPUsersGroupAction = GetEffectivePermission(Obj.AllowSPUsersGroupAction, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 349 & ","))
        ' ShowSharePointReports uses 350, the last SharePoint id. The line after it sets
        ' ShowCSPReports a second time.
        Obj.ShowSharePointReports = GetEffectivePermission(Obj.ShowSharePointReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 350 & ","))
        ' ShowCSPReports was already set from id 272 above, so this call receives that earlier
        ' result, not the template's original value. It is the only property assigned twice here.
        ' No other line reads a property that a different line writes.
        Obj.ShowCSPReports = GetEffectivePermission(Obj.ShowCSPReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 272 & ","))


        'CRM
        Obj.AllowCRMManagement = GetEffectivePermission(Obj.AllowCRMManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 385 & ","))
        ' Ids 386 to 401 run in line order. Adding CRM users uses 397 and not 396.
        Obj.AllowCRMSync = GetEffectivePermission(Obj.AllowCRMSync, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 386 & ","))
        ' The CRM domain flags use 387 to 390.
        Obj.AllowCRMDomainsManage = GetEffectivePermission(Obj.AllowCRMDomainsManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 387 & ","))
        Obj.AllowCRMDomainsAdd = GetEffectivePermission(Obj.AllowCRMDomainsAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 388 & ","))
        Obj.AllowCRMDomainsRemove = GetEffectivePermission(Obj.AllowCRMDomainsRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 389 & ","))
        Obj.AllowCRMDomainsEdit = GetEffectivePermission(Obj.AllowCRMDomainsEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 390 & ","))
        ' The business unit flags use 391 to 394.
        Obj.AllowCRMBUManage = GetEffectivePermission(Obj.AllowCRMBUManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 391 & ","))
        Obj.AllowCRMBUAdd = GetEffectivePermission(Obj.AllowCRMBUAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 392 & ","))
        Obj.AllowCRMBURemove = GetEffectivePermission(Obj.AllowCRMBURemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 393 & ","))
        Obj.AllowCRMBUEdit = GetEffectivePermission(Obj.AllowCRMBUEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 394 & ","))
        Obj.AllowCRMUsersManage = GetEffectivePermission(Obj.AllowCRMUsersManage, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 395 & ","))
        ' With the list ",396,", no CRM line gets True, because 396 is not tested anywhere in this
        ' method.
        Obj.AllowCRMUsersAdd = GetEffectivePermission(Obj.AllowCRMUsersAdd, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 397 & ","))
        Obj.AllowCRMUsersEdit = GetEffectivePermission(Obj.AllowCRMUsersEdit, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 398 & ","))
        Obj.AllowCRMUsersRemove = GetEffectivePermission(Obj.AllowCRMUsersRemove, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 399 & ","))
        ' AllowCRMUsersGroupAction uses 400.
        Obj.AllowCRMUsersGroupAction = GetEffectivePermission(Obj.AllowCRMUsersGroupAction, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 400 & ","))
        ' ShowCRMReports uses 401, the highest CRM id.
        Obj.ShowCRMReports = GetEffectivePermission(Obj.ShowCRMReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 401 & ","))


        'RDS Permissions
        Obj.RDSManageAllowed = GetEffectivePermission(Obj.RDSManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 172 & ","))
        ' Ids 173 to 180 run one per line in line order.
        Obj.RDSPolicyManageAllowed = GetEffectivePermission(Obj.RDSPolicyManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 173 & ","))
        ' The RDS policy add, edit and remove flags use 174 to 176.
        Obj.RDSPolicyAddAllowed = GetEffectivePermission(Obj.RDSPolicyAddAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 174 & ","))
        Obj.RDSPolicyEditAllowed = GetEffectivePermission(Obj.RDSPolicyEditAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 175 & ","))
        Obj.RDSPolicyRemoveAllowed = GetEffectivePermission(Obj.RDSPolicyRemoveAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 176 & ","))
        ' A list ",177,178," passes True to RDSUserManageAllowed and RDSUserAddAllowed only. Edit
        ' and remove need 179 and 180.
        Obj.RDSUserManageAllowed = GetEffectivePermission(Obj.RDSUserManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 177 & ","))
        Obj.RDSUserAddAllowed = GetEffectivePermission(Obj.RDSUserAddAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 178 & ","))
        Obj.RDSUserEditAllowed = GetEffectivePermission(Obj.RDSUserEditAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 179 & ","))
        Obj.RDSUserRemoveAllowed = GetEffectivePermission(Obj.RDSUserRemoveAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 180 & ","))

        'Workfolders Permissions
        Obj.WorkfolderHostingManageAllowed = GetEffectivePermission(Obj.WorkfolderHostingManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 162 & ","))

        ' Ids 163 to 168 run in line order. ShowWFReports uses 540 instead.
        Obj.WorkfolderOrgManageAllowed = GetEffectivePermission(Obj.WorkfolderOrgManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 163 & ","))

        ' WorkfoldersManageAllowed uses 164. A list holding ",163," grants
        ' WorkfolderOrgManageAllowed but not this flag.
        Obj.WorkfoldersManageAllowed = GetEffectivePermission(Obj.WorkfoldersManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 164 & ","))

        ' The folder add, edit, remove and sync flags use 165 to 168. None of these ids is tested
        ' on any other line.
        Obj.WorkfoldersAddAllowed = GetEffectivePermission(Obj.WorkfoldersAddAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 165 & ","))
        Obj.WorkfoldersEditAllowed = GetEffectivePermission(Obj.WorkfoldersEditAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 166 & ","))
        Obj.WorkfoldersRemoveAllowed = GetEffectivePermission(Obj.WorkfoldersRemoveAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 167 & ","))
        Obj.WorkfoldersSyncAllowed = GetEffectivePermission(Obj.WorkfoldersSyncAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 168 & ","))

        ' ShowWFReports is the one workfolder flag outside 162 to 168. Its id sits next to
        ' AllowExportMailboxForwarding at 541.
        Obj.ShowWFReports = GetEffectivePermission(Obj.ShowWFReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 540 & ","))


        'VOICE
        Obj.SIPManageAllowed = GetEffectivePermission(Obj.SIPManageAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 415 & ","))

        ' This uses the same id 415 as SIPManageAllowed above, so voice management and SIP
        ' management are granted together.
        Obj.AllowVoiceManagement = GetEffectivePermission(Obj.AllowVoiceManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 415 & ","))

        ' Ids 416 to 430 run one per line in line order.
        Obj.ShowVoiceBilling = GetEffectivePermission(Obj.ShowVoiceBilling, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 416 & ","))
        ' ShowAddons, ShowDomains and ShowAccounts use 417 to 419. ShowDomains here is separate
        ' from the hosting domain flags near 451.
        Obj.ShowAddons = GetEffectivePermission(Obj.ShowAddons, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 417 & ","))
        Obj.ShowDomains = GetEffectivePermission(Obj.ShowDomains, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 418 & ","))
        Obj.ShowAccounts = GetEffectivePermission(Obj.ShowAccounts, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 419 & ","))
        ' ShowTrunks and ShowCloudPBX use 420 and 421.
        Obj.ShowTrunks = GetEffectivePermission(Obj.ShowTrunks, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 420 & ","))
        Obj.ShowCloudPBX = GetEffectivePermission(Obj.ShowCloudPBX, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 421 & ","))
        ' ShowPhoneNumber, AllowToAddPhoneNumbers and AllowNumberPorting use 422 to 424. This
        ' stands apart from LyncPhoneNumberManage at 231.
        Obj.ShowPhoneNumber = GetEffectivePermission(Obj.ShowPhoneNumber, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 422 & ","))
        Obj.AllowToAddPhoneNumbers = GetEffectivePermission(Obj.AllowToAddPhoneNumbers, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 423 & ","))
        Obj.AllowNumberPorting = GetEffectivePermission(Obj.AllowNumberPorting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 424 & ","))
        ' The forwarding, filter list, direct routing and call record flags use 425 to 428.
        Obj.ShowForwarding = GetEffectivePermission(Obj.ShowForwarding, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 425 & ","))
        Obj.ShowFilterLists = GetEffectivePermission(Obj.ShowFilterLists, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 426 & ","))
        Obj.ShowDirectRouting = GetEffectivePermission(Obj.ShowDirectRouting, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 427 & ","))
        Obj.ShowCallRecords = GetEffectivePermission(Obj.ShowCallRecords, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 428 & ","))
        ' ShowDestinations and ShowVoiceReports use 429 and 430, ending the voice run.
        Obj.ShowDestinations = GetEffectivePermission(Obj.ShowDestinations, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 429 & ","))
        Obj.ShowVoiceReports = GetEffectivePermission(Obj.ShowVoiceReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 430 & ","))

        ' These lines use virtual machine ids 299, 303, 308 and 309 to 312. They pair with the
        ' disk and NIC lines above.
        Obj.QuickMigrationAllowed = GetEffectivePermission(Obj.QuickMigrationAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 309 & ","))
        ' LiveMigrationAllowed uses 310, after QuickMigrationAllowed at 309.
        Obj.LiveMigrationAllowed = GetEffectivePermission(Obj.LiveMigrationAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 310 & ","))
        ' ChangeBandwidthAllowed uses 311, separate from AllowToManageBandwidthDetail at 315.
        Obj.ChangeBandwidthAllowed = GetEffectivePermission(Obj.ChangeBandwidthAllowed, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 311 & ","))
        ' ShowDiskManagement uses 299 and is set apart from the add, remove and expand disk flags
        ' at 300 to 302.
        Obj.ShowDiskManagement = GetEffectivePermission(Obj.ShowDiskManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 299 & ","))
        ' ShowISOImageManagement uses 312, the last of the 309 to 312 ids here.
        Obj.ShowISOImageManagement = GetEffectivePermission(Obj.ShowISOImageManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 312 & ","))
        ' ShowNICManagement uses 303, separate from the NIC add, manage and remove flags at 304 to
        ' 306.
        Obj.ShowNICManagement = GetEffectivePermission(Obj.ShowNICManagement, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 303 & ","))
        ' ManageTeamNumbers uses 273, which is next to 272 used for ShowCSPReports, though it sits
        ' among the virtual machine lines.
        Obj.ManageTeamNumbers = GetEffectivePermission(Obj.ManageTeamNumbers, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 273 & ","))
        ' ShowVPSReports uses 308, between AllowToManageVLAN at 307 and QuickMigrationAllowed at
        ' 309.
        Obj.ShowVPSReports = GetEffectivePermission(Obj.ShowVPSReports, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 308 & ","))

        ' AllowMoveVM uses 549, which falls between the 541 to 548 and 550 export and sync ids
        ' above.
        Obj.AllowMoveVM = GetEffectivePermission(Obj.AllowMoveVM, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 549 & ","))
        ' ManagePendingVerificationDomain uses 203, which no line outside this final pair tests.
        Obj.ManagePendingVerificationDomain = GetEffectivePermission(Obj.ManagePendingVerificationDomain, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 203 & ","))
        ' Id 203 is shared with ManagePendingVerificationDomain, so pending and verified domains
        ' follow one grant.
        Obj.ManageVerifiedDomain = GetEffectivePermission(Obj.ManageVerifiedDomain, ListEmpAllowedPermissionsAccessTemplate.Contains("," & 203 & ","))

    End Sub



End Class
