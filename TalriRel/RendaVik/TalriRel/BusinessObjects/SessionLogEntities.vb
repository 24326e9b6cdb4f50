Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The session-log settings (table Hb_tblSessionSettings). Sign-ins are written to the session
    ''' log (<see cref="Hb_tblSessionDetails"/>) only while a settings row exists; without one,
    ''' <see cref="CommonEF.GetSessionSettings"/> returns Nothing and nothing is logged.
    ''' </summary>
    <Serializable()>
    Public Class Hb_tblSessionSettings

        Public Property Id As Integer

    End Class

    ''' <summary>
    ''' One entry of the session log (table Hb_tblSessionDetails): who signed in, from where, when
    ''' the session started, was last used and ended. A new entry has the same start, end and
    ''' last-interaction time; signing out or switching to another account moves its end time.
    ''' </summary>
    <Serializable()>
    Public Class Hb_tblSessionDetails

        ''' <summary>
        ''' The entry's id; 0 for an entry not saved yet.
        ''' </summary>
        Public Property Id As Integer

        ''' <summary>
        ''' The e-mail address (login name) of the account that signed in.
        ''' </summary>
        Public Property Account As String = String.Empty

        ''' <summary>
        ''' The kind of account (the login type name, e.g. "Admin" or "EndUser").
        ''' </summary>
        Public Property AccountType As String = String.Empty

        ''' <summary>
        ''' True when the account signed in with its Active Directory credentials.
        ''' </summary>
        Public Property LoggedInViaADAccount As Boolean

        Public Property CompanyId As Integer

        Public Property CustomerId As Integer

        Public Property StartDateTimeUtc As Date

        Public Property EndDateTimeUtc As Date

        Public Property LastInteractionDateTimeUtc As Date

        ''' <summary>
        ''' The ASP.NET session id.
        ''' </summary>
        Public Property SessionId As String = String.Empty

        ''' <summary>
        ''' The client's IP address.
        ''' </summary>
        Public Property IP As String = String.Empty

        ''' <summary>
        ''' What was done in the session, free text.
        ''' </summary>
        Public Property Activity As String = String.Empty

        ''' <summary>
        ''' The login id the sign-in was given (the value of the "Login" cookie); the session's end
        ''' time is found by it.
        ''' </summary>
        Public Property LoginId As String = String.Empty

        ''' <summary>
        ''' The browser and platform, as "browser|platform".
        ''' </summary>
        Public Property BrowserInfo As String = String.Empty

    End Class

End Namespace
