Namespace RendaVik.TalriRel.BusinessObjects.ADSyncService

    ''' <summary>
    ''' An on-premises Active Directory group as the AD Sync utility uploads it (ADSyncSvc.SyncGroups).
    ''' Plain public properties and a parameterless constructor, for the SOAP serialiser.
    ''' </summary>
    <Serializable()>
    Public Class GroupAccountData

        ''' <summary>
        ''' The group's security identifier on-premises: what links it to its hosted group.
        ''' </summary>
        Public Property ObjectSID As String

        ''' <summary>
        ''' The group's name.
        ''' </summary>
        Public Property GroupName As String

        ''' <summary>
        ''' The on-premises SIDs of the group's user members; members not uploaded as users are left out.
        ''' </summary>
        Public Property MemberSIDs As String()

    End Class

End Namespace
