Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A line of the list of a subscription's Skype for Business users.
    ''' </summary>
    <Serializable()>
    Public Class LyncUserSummary

#Region "Properties"

        ''' <summary>
        ''' The user's id.
        ''' </summary>
        Public Property LyncUserId As Integer

        ''' <summary>
        ''' The SIP address (user@domain).
        ''' </summary>
        Public Property SIPAddress As String = String.Empty

        ''' <summary>
        ''' The name shown to other users.
        ''' </summary>
        Public Property DisplayName As String = String.Empty

        ''' <summary>
        ''' The user's line; blank for none.
        ''' </summary>
        Public Property PhoneNumber As String = String.Empty

        ''' <summary>
        ''' Enterprise Voice (calls to and from phones).
        ''' </summary>
        Public Property EnterpriseVoiceEnabled As Boolean

        ''' <summary>
        ''' Whether the user may sign in.
        ''' </summary>
        Public Property Enabled As Boolean

#End Region

    End Class

End Namespace
