Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The mail platform a mail-security (MimeCast) account filters mail for, as a WHMCS order's
    ''' "mailplatform" custom field names it: the panel's own mail hosting, Microsoft 365, hosted Exchange
    ''' or mailboxes MimeCast itself keeps.
    ''' </summary>
    Public Enum CmsMailPltfrms
        TalriRel = 0
        O365 = 1
        HEX = 2
        MimeCast = 3
    End Enum

End Namespace
