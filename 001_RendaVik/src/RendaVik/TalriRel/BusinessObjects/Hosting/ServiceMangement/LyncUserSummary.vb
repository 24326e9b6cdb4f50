Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A line of the list of a subscription's Skype for Business users.
    ''' </summary>
    <Serializable()>
    Public Class LyncUserSummary

#Region "Properties"

        Public Property LyncUserId As Integer

        Public Property SIPAddress As String = String.Empty

        Public Property DisplayName As String = String.Empty

        ''' <summary>
        ''' The user's line; blank for none.
        ''' </summary>
        Public Property PhoneNumber As String = String.Empty

        Public Property EnterpriseVoiceEnabled As Boolean

        Public Property Enabled As Boolean

#End Region

    End Class

End Namespace
