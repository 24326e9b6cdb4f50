Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The mail platform a migration account moves mailboxes to: Microsoft 365 for an Office 365
    ''' subscription, hosted Exchange for a shared Exchange mailbox subscription, otherwise none.
    ''' </summary>
    Public Enum MailPlatform
        NotSpecified = 0
        o365 = 1
        Exhange = 2
    End Enum

End Namespace
