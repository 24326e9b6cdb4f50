Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The IP settings of one network adapter of a virtual machine, written into the guest's
    ''' network configuration (netsh commands for Windows, netplan for Ubuntu) on the floppy image
    ''' that is attached to the machine.
    ''' </summary>
    <Serializable()>
    Public Class NetshIPData

        ''' <summary>
        ''' The adapter's connection name in the guest (the NIC id given when it was added).
        ''' </summary>
        Public Property ConnectionName As String = String.Empty

        ''' <summary>
        ''' The adapter's MAC address, formatted as the guest shows it; it picks the adapter the
        ''' settings belong to.
        ''' </summary>
        Public Property MAC As String = String.Empty

        ''' <summary>
        ''' The static IP addresses of the adapter.
        ''' </summary>
        Public Property IP As New List(Of String)

        Public Property SubnetMask As String = String.Empty

        Public Property Gateway As String = String.Empty

    End Class

    ''' <summary>
    ''' The DNS servers of one network adapter, paired by position with the adapter's
    ''' <see cref="NetshIPData"/>.
    ''' </summary>
    <Serializable()>
    Public Class NetshDNSData

        ''' <summary>
        ''' The DNS server addresses, in order of preference.
        ''' </summary>
        Public Property DNSIP As New List(Of String)

    End Class

End Namespace
