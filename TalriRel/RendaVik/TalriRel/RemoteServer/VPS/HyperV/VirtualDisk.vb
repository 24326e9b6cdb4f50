Imports RendaVik.TalriRel.BusinessObjects

Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' The guest settings of a virtual machine's network adapters as the text of the settings file the guest
    ''' reads: the file the panel writes to the machine's folder and has the host copy into the guest (a
    ''' machine that has no floppy drive).
    ''' </summary>
    Public Class VirtualDisk

        Private ReadOnly _IPData As List(Of NetshIPData)
        Private ReadOnly _DNSData As List(Of NetshDNSData)

        ''' <summary>
        ''' The settings of the adapters: IPData and DNSData are paired by position (either may be Nothing).
        ''' </summary>
        Public Sub New(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData))
            _IPData = IPData
            _DNSData = DNSData
        End Sub

#Region "Settings file"

        ''' <summary>
        ''' The settings file for a guest made from an image of type SealedImageTypeId, with the adapters and
        ''' each other setting that is given ("", "0" and False leave that part of the guest as it is).
        ''' For a Windows image: the batch file (Config.bat). For a Linux image (type 2): with network settings
        ''' only, the netplan file (01-NetworkSettings.yaml) the guest installs as its network configuration;
        ''' with any other setting, the shell script that applies them all (NetworkFileInGuest: a netplan file
        ''' already in the guest to install, LogFilePath: where its output goes).
        ''' </summary>
        ''' <param name="NewAdapter">The adapters were just added: a Windows guest gives the newest adapter that
        ''' still has its default name the connection name.</param>
        ''' <param name="DefaultUser">Whose password is set ("": Administrator, root on Linux).</param>
        ''' <param name="RDPPort">The remote-desktop port (SSH on Linux).</param>
        ''' <param name="ExpandDisk">Grow the system partition to the size of its disk.</param>
        Public Function GetBatScript(ByVal NewAdapter As Boolean, ByVal Password As String, ByVal VMHostName As String, ByVal SealedImageTypeId As String,
                                     ByVal LicenseKey As String, ByVal DefaultUser As String, ByVal RDPPort As String, ByVal ExpandDisk As Boolean,
                                     ByVal LogFilePath As String, ByVal NetworkFileInGuest As String) As String
            Dim config As New GuestConfiguration(_IPData, _DNSData, NewAdapter) With {
                .Password = If(Password, String.Empty),
                .HostName = If(VMHostName, String.Empty),
                .LicenseKey = If(LicenseKey, String.Empty),
                .DefaultUser = If(DefaultUser, String.Empty),
                .RemotePort = If(RDPPort, String.Empty),
                .ExpandDisk = ExpandDisk,
                .LogFile = If(LogFilePath, String.Empty),
                .NetworkFileInGuest = If(NetworkFileInGuest, String.Empty)}
            Dim linux As Boolean = If(SealedImageTypeId, String.Empty).Trim() = GuestConfiguration.LinuxImageType
            Dim port As Integer
            Dim networkOnly As Boolean = config.Password.Length = 0 AndAlso config.HostName.Trim().Length = 0 AndAlso
                                         (Not Integer.TryParse(config.RemotePort.Trim(), port) OrElse port <= 0) AndAlso
                                         Not ExpandDisk AndAlso config.NetworkFileInGuest.Trim().Length = 0
            If linux AndAlso networkOnly Then Return config.Netplan()
            Return config.Script(SealedImageTypeId)
        End Function

#End Region

    End Class

End Namespace
