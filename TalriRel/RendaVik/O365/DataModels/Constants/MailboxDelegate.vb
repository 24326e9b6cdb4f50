Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' A delegate of a Microsoft 365 mailbox: the account (its identity and object id) and the right it
    ''' holds on the mailbox.
    ''' </summary>
    <Serializable()>
    Public Class MailboxDelegate

        ''' <summary>
        ''' The right the delegate holds.
        ''' </summary>
        Public Property DelegateType As MailboxDelegateType

        ''' <summary>
        ''' The delegate's identity as Microsoft 365 shows it (its name or address).
        ''' </summary>
        Public Property Identity As String

        ''' <summary>
        ''' The delegate's object id in the tenant's directory.
        ''' </summary>
        Public Property ObjectId As Guid

    End Class

End Namespace
