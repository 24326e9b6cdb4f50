Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A Skype for Business user of a subscription, as the API adds, edits and reads it.
    ''' </summary>
    <Serializable()>
    Public Class LyncUser

#Region "Properties"

        ''' <summary>
        ''' The user's id (0 for a new user).
        ''' </summary>
        Public Property LyncUserId As Integer

        ''' <summary>
        ''' The SIP address (user@domain, the domain one of the subscription's SIP domains; a name alone takes
        ''' the default domain). It cannot be changed once the user exists.
        ''' </summary>
        Public Property SIPAddress As String = String.Empty

        ''' <summary>
        ''' The user's first name.
        ''' </summary>
        Public Property FirstName As String = String.Empty

        ''' <summary>
        ''' The user's last name.
        ''' </summary>
        Public Property LastName As String = String.Empty

        ''' <summary>
        ''' The name shown to other users; first and last name when blank.
        ''' </summary>
        Public Property DisplayName As String = String.Empty

        ''' <summary>
        ''' The password of a new user, or the new password (never read back).
        ''' </summary>
        Public Property Password As String = String.Empty

        ''' <summary>
        ''' The user's line: a free number of the customer's phone group; blank for none.
        ''' </summary>
        Public Property PhoneNumber As String = String.Empty

        ''' <summary>
        ''' Enterprise Voice (calls to and from phones); always on for a user with a line.
        ''' </summary>
        Public Property EnterpriseVoiceEnabled As Boolean

        ''' <summary>
        ''' Whether the user may sign in (True for a new user).
        ''' </summary>
        Public Property Enabled As Boolean = True

        ''' <summary>
        ''' The sold add-ons of the subscription the user is assigned to.
        ''' </summary>
        Public Property SoldAddonIds As New List(Of Integer)

        ''' <summary>
        ''' The policies the Skype4B server gives the user (read only: the subscription's, replaced by those of
        ''' its add-ons).
        ''' </summary>
        Public Property Policies As New Policies

#End Region

    End Class

End Namespace
