Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' The right a mailbox delegate holds on a Microsoft 365 mailbox: full access to its content,
    ''' sending as the mailbox, or sending on its behalf. The number is what the mailbox pages pass
    ''' when they ask for the delegates of one kind.
    ''' </summary>
    Public Enum MailboxDelegateType
        FullAccess = 1
        SendAs = 2
        SendOnBehalf = 3
    End Enum

End Namespace
