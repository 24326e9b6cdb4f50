Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' The automatic replies (out of office) of a Microsoft 365 mailbox: whether they are off, on, or
    ''' on for a period, the period, and the messages for senders inside and outside the organisation.
    ''' </summary>
    <Serializable()>
    Public Class AutomaticReply

        ''' <summary>
        ''' "Disabled", "Enabled" or "Scheduled" (on between StartTime and EndTime).
        ''' </summary>
        Public Property AutoReplyState As String = "Disabled"

        ''' <summary>
        ''' The start of a scheduled period.
        ''' </summary>
        Public Property StartTime As Date?

        ''' <summary>
        ''' The end of a scheduled period.
        ''' </summary>
        Public Property EndTime As Date?

        ''' <summary>
        ''' The reply to senders inside the organisation.
        ''' </summary>
        Public Property InternalMessage As String = String.Empty

        ''' <summary>
        ''' The reply to senders outside the organisation.
        ''' </summary>
        Public Property ExternalMessage As String = String.Empty

        ''' <summary>
        ''' Which outside senders get the reply: "None", "Known" (contacts) or "All".
        ''' </summary>
        Public Property ExternalAudience As String = "None"

    End Class

End Namespace
