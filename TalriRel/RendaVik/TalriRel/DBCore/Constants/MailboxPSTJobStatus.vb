Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The state of a mailbox PST export or import request, as kept in the PST job table's Status
    ''' (as a name or a number; callers parse either). A Queued or InProgress request may be suspended; a
    ''' Suspended or Cancelled request may be resumed (a failed one is kept as Suspended). The member name is
    ''' also the resource key of the state's text.
    ''' </summary>
    Public Enum MailboxPSTJobStatus
        Running = 1
        Completed = 2
        Completed_with_errors = 3
        Suspended = 4
        Cancelled = 5
        Queued = 6
        InProgress = 7
    End Enum

End Namespace
