Namespace RendaVik.TalriRel.BusinessObjects.ADSyncService

    ''' <summary>
    ''' An on-premises Active Directory user as the AD Sync utility uploads it (ADSyncSvc.SyncUsers).
    ''' Plain public properties and a parameterless constructor, for the SOAP serialiser.
    ''' </summary>
    <Serializable()>
    Public Class UserAccountData

        ''' <summary>
        ''' The user's security identifier on-premises (S-1-5-21-…): what links it to its hosted user.
        ''' </summary>
        Public Property ObjectSID As String

        ''' <summary>
        ''' The user's pre-Windows 2000 logon name.
        ''' </summary>
        Public Property SamAccountName As String

        ''' <summary>
        ''' The user's logon name on-premises (name@domain); its name part becomes the hosted logon name.
        ''' </summary>
        Public Property UserPrincipalName As String

        Public Property FirstName As String

        Public Property LastName As String

        Public Property DisplayName As String

        ''' <summary>
        ''' False when the account is disabled on-premises.
        ''' </summary>
        Public Property IsEnabled As Boolean = True

    End Class

End Namespace
