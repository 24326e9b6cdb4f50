Imports RendaVik.O365.DataModels.Constants

Namespace RendaVik.O365.DataModels

    ''' <summary>
    ''' A mailbox of a Microsoft 365 tenant as last read from Microsoft 365
    ''' (HB_tblO365SyncedMailboxes): its delegates and settings. A setting not read yet is Nothing.
    ''' </summary>
    <Serializable()>
    Public Class MailboxEntity

        ''' <summary>
        ''' The mailbox's object id in the tenant's directory.
        ''' </summary>
        Public Property ObjectId As String

        ''' <summary>
        ''' The mailbox's delegates, of every kind.
        ''' </summary>
        Public Property MailboxDelegates As List(Of MailboxDelegate)

        ''' <summary>
        ''' The mailbox's automatic replies.
        ''' </summary>
        Public Property AutomaticReplies As AutomaticReply

        ''' <summary>
        ''' The permissions on the mailbox's calendar.
        ''' </summary>
        Public Property CalendarPermissions As CalendarPermission

        ''' <summary>
        ''' How the mailbox (a room or equipment) handles meeting requests.
        ''' </summary>
        Public Property BookingOptions As BookingOption

    End Class

End Namespace
