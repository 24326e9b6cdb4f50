Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The group actions offered on web hosting redirects, DNS zones and domain names (package
    ''' types 1 and 10). The value is the action type id of the group job and of its drop-down item
    ''' (Helper.GetGeneralGroupActionTypes lists the members in value order).
    ''' </summary>
    Public Enum GeneralGroupActionType
        RedirectRuleAdd = 1
        RedirectRuleRemove = 2
        RedirectRuleEdit = 3
        ApplyDNSTemplate = 4
        DeleteDNSTemplate = 5
        BulkDNSAdd = 6
        BulkDNSDelete = 7
        BulkDNSEdit = 8
        BulkDNSZoneDelete = 9
        SyncDNSZone = 10
        ResetDNSZone = 11
        ChangeDomainContacts = 12
        ChangeDomainNameServers = 13
        EnableDomainTransferLock = 14
        DisableDomainTransferLock = 15
    End Enum

End Namespace
