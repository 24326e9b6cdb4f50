Namespace RendaVik.TalriRel.BusinessObjects.ADSyncService

    ''' <summary>
    ''' A user of a hosted organisation as the AD Sync utility reads it (ADSyncSvc.GetHostedUsers).
    ''' </summary>
    <Serializable()>
    Public Class HostedADUser

        ''' <summary>
        ''' The user's LDAP path (LDAP://CN=…,OU=…).
        ''' </summary>
        Public Property UserLDAPURL As String

        ''' <summary>
        ''' The user's hosted logon name.
        ''' </summary>
        Public Property UserPrincipalName As String

        Public Property DisplayName As String

        Public Property IsEnabled As Boolean

        ''' <summary>
        ''' The SID of the on-premises user it was uploaded from; empty for a user made in the panel.
        ''' </summary>
        Public Property OnPremisesUserSID As String

    End Class

End Namespace
