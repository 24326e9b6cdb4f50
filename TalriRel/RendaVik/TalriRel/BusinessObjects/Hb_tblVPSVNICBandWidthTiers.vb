Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A bandwidth tier for the network adapters of virtual machines (table
    ''' Hb_tblVPSVNICBandWidthTiers): the minimum (reserved) and maximum bandwidth, in megabits
    ''' per second, applied to an adapter added with this tier.
    ''' </summary>
    <Serializable()>
    Public Class Hb_tblVPSVNICBandWidthTiers

        Public Property Id As Integer

        Public Property MinMbps As Integer

        Public Property MaxMbps As Integer

    End Class

End Namespace
