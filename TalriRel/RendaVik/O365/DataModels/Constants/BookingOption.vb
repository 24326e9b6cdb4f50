Namespace RendaVik.O365.DataModels.Constants

    ''' <summary>
    ''' How a Microsoft 365 resource mailbox (a room or equipment) handles meeting requests.
    ''' </summary>
    <Serializable()>
    Public Class BookingOption

        ''' <summary>
        ''' "AutoAccept", "AutoUpdate" or "None".
        ''' </summary>
        Public Property AutomateProcessing As String = "AutoAccept"

        ''' <summary>
        ''' Whether requests that clash with a booking are accepted.
        ''' </summary>
        Public Property AllowConflicts As Boolean

        ''' <summary>
        ''' Whether recurring meetings are accepted.
        ''' </summary>
        Public Property AllowRecurringMeetings As Boolean = True

        ''' <summary>
        ''' How many days ahead the resource can be booked.
        ''' </summary>
        Public Property BookingWindowInDays As Integer = 180

        ''' <summary>
        ''' The longest meeting accepted, in minutes.
        ''' </summary>
        Public Property MaximumDurationInMinutes As Integer = 1440

    End Class

End Namespace
