Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' Who may do what in the calendar of a Microsoft 365 mailbox: the access right of everyone in the
    ''' organisation (the "Default" entry) and of each user given one.
    ''' </summary>
    Public Class CalendarPermission

        ''' <summary>
        ''' The access right of the organisation's users without an entry of their own (e.g.
        ''' "AvailabilityOnly", "Reviewer", "None").
        ''' </summary>
        Public Property DefaultAccessRight As String = String.Empty

        ''' <summary>
        ''' The access right (e.g. "Editor", "Reviewer") of each user given one, by the user's address.
        ''' </summary>
        Public Property UserAccessRights As New Dictionary(Of String, String)

    End Class

End Namespace
