Namespace RendaVik.TalriRel.BusinessObjects.ADSyncService

    ''' <summary>
    ''' A hosted organisation of the customer as the AD Sync utility reads it
    ''' (ADSyncSvc.GetHostedOrganizations): the unit it uploads into.
    ''' </summary>
    <Serializable()>
    Public Class HostedADOrganization

        Public Property OrganizationName As String

        ''' <summary>
        ''' The unit's unique name, which the other web methods take as OUInternalName.
        ''' </summary>
        Public Property OUInternalName As String

        ''' <summary>
        ''' The domain of the organisation's logon names (user@UPNSuffix).
        ''' </summary>
        Public Property UPNSuffix As String

        ''' <summary>
        ''' The on-premises unit last uploaded into this one (ADSyncSvc.SetOnPremisesUserSIDs).
        ''' </summary>
        Public Property OnPremisesOUName As String

    End Class

End Namespace
