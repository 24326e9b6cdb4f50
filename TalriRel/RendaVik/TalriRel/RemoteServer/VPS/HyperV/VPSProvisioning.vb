Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports VPSProvider = RendaVik.TalriRel.BusinessObjects.Constants.VPSProvider

Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' Commands one VPS server (a Hyper-V host, or another platform behind the same agent) through its agent
    ''' (RemoteServerClient): the state of its virtual machines and the jobs that change it, their network
    ''' adapters, the floppy image a machine reads its guest settings from, and files copied into guests.
    ''' </summary>
    ''' <remarks>
    ''' On the agent a machine is a "vm" object (id = VMID; "name", "state": Running, Off, Paused or Saved;
    ''' "floppyDisk": the attached image), an adapter a "nic" (id = Microsoft:VMID\GUID; "vmId", "vmName",
    ''' "name", "switchName", "mac", "vlanId", bandwidth and guest IP settings), a file on the server a "file"
    ''' (id = its path; "content", or "contentBase64" for the bytes of a floppy image), a file copied into a
    ''' guest a "guestfile", a state change's job a "job".
    ''' The CreateVFD… family and the other guest-settings members answer "True|path" or "False|reason"
    ''' instead of throwing; the other members throw.
    ''' </remarks>
    Public Class VPSProvisioning

        ''' <summary>
        ''' The server (HB_tblVPSServers) this instance commands.
        ''' </summary>
        Public ReadOnly _VPSServerID As Integer

        ''' <summary>
        ''' The server's platform.
        ''' </summary>
        Public ReadOnly _ProviderId As VPSProvider

        Private ReadOnly _ServerName As String
        Private ReadOnly _Agent As RemoteServerClient

#Region "Construction"

        ''' <summary>
        ''' Reads the VPS server's record: its platform and its agent's address. A server that does not exist
        ''' throws an exception whose message contains "No record found".
        ''' </summary>
        Public Sub New(ByVal VPSServerId As Object)
            Dim id As Integer = DBCore.General.ToInt(VPSServerId)
            Dim url As String
            Using reader As SqlClient.SqlDataReader = DBCore.General.ExecuteRequiredReader(Nothing, "VPS server " & id,
                    "SELECT ServerName, ProviderId, AgentURL FROM HB_tblVPSServers WHERE VPSServerId = @Id", DBCore.General.Param("@Id", id))
                reader.Read()
                _ServerName = DBCore.General.ToText(reader("ServerName"))
                _ProviderId = CType(DBCore.General.ToInt(reader("ProviderId"), VPSProvider.HyperV), VPSProvider)
                url = DBCore.General.ToText(reader("AgentURL")).Trim()
            End Using
            If url.Length = 0 Then Throw New InvalidOperationException("VPS server " & id & " (" & _ServerName & ") has no agent address.")
            _VPSServerID = id
            _Agent = New RemoteServerClient(url)
        End Sub

#End Region

#Region "Machine state and jobs"

        ''' <summary>
        ''' The machine's state as the host reports it: Enabled (2) running, 3 off, 32768 paused, 32769 saved
        ''' (compare with MachineEnabledStates or RequestedState); 0 for a state the panel does not know.
        ''' </summary>
        Public Function GetVirtualMachineState(ByVal VMID As String) As MachineRequestStates
            Select Case RemoteServerClient.TextOf(FindVM(VMID, ""), "state").ToLowerInvariant()
                Case "running" : Return MachineRequestStates.Enabled
                Case "off" : Return CType(RequestedState.Off, MachineRequestStates)
                Case "paused" : Return CType(RequestedState.Paused, MachineRequestStates)
                Case "saved" : Return CType(RequestedState.Saved, MachineRequestStates)
                Case Else : Return CType(0, MachineRequestStates)
            End Select
        End Function

        ''' <summary>
        ''' Asks the host to change the machine's state (found by VMID, or by VMName when VMID is empty) and
        ''' returns the id of the job that reports the change (GetJobDetails). A guest shutdown and a reset need
        ''' a running machine; otherwise the host refuses and this throws.
        ''' </summary>
        Public Function SetVirtualMachineState(ByVal VMID As String, ByVal VMName As String, ByVal State As MachineRequestStates) As String
            Dim vm As JObject = FindVM(VMID, VMName)
            Dim target As String
            Dim needs As JObject = Nothing
            Select Case State
                Case MachineRequestStates.Enabled
                    target = "Running"
                Case MachineRequestStates.TurnOff
                    target = "Off"
                Case MachineRequestStates.ShutDown
                    target = "Off"
                    needs = New JObject(New JProperty("state", "Running"))
                Case MachineRequestStates.Reset
                    target = "Running"
                    needs = New JObject(New JProperty("state", "Running"))
                Case Else
                    Throw New ArgumentException("The state change " & CInt(State) & " is not one a VPS server carries out.", NameOf(State))
            End Select
            Dim answer As JObject
            Try
                answer = _Agent.ChangeObject("vm", RemoteServerClient.TextOf(vm, "id"), New JObject(New JProperty("state", target)), needs, WithJob:=True)
            Catch ex As RemoteServerException When ex.StatusCode = 409
                Throw New InvalidOperationException("The virtual machine " & RemoteServerClient.TextOf(vm, "name") & " is " & RemoteServerClient.TextOf(vm, "state") &
                                                    "; " & If(State = MachineRequestStates.Reset, "a reset", "a guest shutdown") & " needs it running.", ex)
            End Try
            Return RemoteServerClient.TextOf(CType(answer("job"), JObject), "id")
        End Function

        ''' <summary>
        ''' The progress of a job; Nothing when the server has no such job.
        ''' </summary>
        Public Function GetJobDetails(ByVal JobId As String) As ConcreteJob
            Dim job As JObject = _Agent.FindObject("job", JobId)
            If job Is Nothing Then Return Nothing
            Dim errorCode As String = RemoteServerClient.TextOf(job, "errorCode")
            Dim percent As Integer
            Integer.TryParse(RemoteServerClient.TextOf(job, "percentComplete"), percent)
            Return New ConcreteJob(If(errorCode.Length = 0, "0", errorCode), RemoteServerClient.TextOf(job, "errorDescription"), percent)
        End Function

#End Region

#Region "Network adapters"

        ''' <summary>
        ''' Adds a network adapter named NICName, connected to the virtual switch, to the machine, and returns
        ''' the adapter's id on the host (Microsoft:VMID\NICGuid). The host gives it a MAC address.
        ''' </summary>
        Public Function AddNICtoVM(ByVal VMId As String, ByVal SwitchName As String, ByVal NICGuid As String, ByVal NICName As String, ByVal VMName As String, ByVal Provider As VPSProvider) As String
            Dim vm As JObject = FindVM(VMId, VMName)
            Dim machineId As String = RemoteServerClient.TextOf(vm, "id")
            If _Agent.ListObjects("nic", New JObject(New JProperty("vmId", machineId), New JProperty("name", NICName))).Count > 0 Then
                Throw New InvalidOperationException("The virtual machine " & RemoteServerClient.TextOf(vm, "name") & " already has a network adapter named " & NICName & ".")
            End If
            Dim fields As New JObject(
                New JProperty("vmId", machineId),
                New JProperty("vmName", RemoteServerClient.TextOf(vm, "name")),
                New JProperty("name", NICName),
                New JProperty("switchName", If(SwitchName, String.Empty)),
                New JProperty("platform", Provider.ToString()))
            Dim answer As JObject = _Agent.CreateObject("nic", "Microsoft:" & machineId & "\" & NICGuid, fields)
            Return RemoteServerClient.TextOf(CType(answer("object"), JObject), "id")
        End Function

        ''' <summary>
        ''' Tags the adapter's traffic with a VLAN (access mode). The adapter is found by its id, or by the
        ''' machine's and the adapter's names when the id is empty.
        ''' </summary>
        Public Sub SetVMNICVLan(ByVal NetworkAdapterId As String, ByVal VLanId As Integer, ByVal VMName As String, ByVal NICName As String, ByVal Provider As VPSProvider)
            Dim nic As JObject = _Agent.FindObject("nic", NetworkAdapterId)
            If nic Is Nothing Then nic = FindNIC(VMName, NICName)
            _Agent.ChangeObject("nic", RemoteServerClient.TextOf(nic, "id"), New JObject(New JProperty("vlanId", VLanId), New JProperty("vlanMode", "Access")))
        End Sub

        ''' <summary>
        ''' Limits the adapter's bandwidth to MaximumMbps and reserves MinimumMbps for it.
        ''' </summary>
        Public Sub SetVMNICBandwidth(ByVal VMName As String, ByVal NICName As String, ByVal MaximumMbps As Integer, ByVal MinimumMbps As Integer)
            If MinimumMbps < 0 OrElse (MaximumMbps > 0 AndAlso MinimumMbps > MaximumMbps) Then
                Throw New ArgumentException("The reserved bandwidth (" & MinimumMbps & " Mbps) must lie between 0 and the maximum (" & MaximumMbps & " Mbps).")
            End If
            Dim nic As JObject = FindNIC(VMName, NICName)
            _Agent.ChangeObject("nic", RemoteServerClient.TextOf(nic, "id"),
                New JObject(New JProperty("maximumBandwidthMbps", MaximumMbps), New JProperty("minimumBandwidthMbps", MinimumMbps)))
        End Sub

        ''' <summary>
        ''' Sets the guest's static IP settings of the adapter through the host (a generation 2 machine, which
        ''' has no floppy drive): addresses, subnet mask, gateway and DNS servers.
        ''' </summary>
        Public Sub SetVMNICR2Gen2(ByVal VMName As String, ByVal NICName As String, ByVal IPData As NetshIPData, ByVal DNSData As NetshDNSData)
            Dim nic As JObject = FindNIC(VMName, NICName)
            Dim addresses As List(Of String) = If(IPData Is Nothing, New List(Of String), IPData.IP.Where(Function(ip) Not String.IsNullOrWhiteSpace(ip)).Select(Function(ip) ip.Trim()).ToList())
            Dim fields As New JObject(
                New JProperty("dhcpEnabled", addresses.Count = 0),
                New JProperty("ipAddresses", New JArray(addresses)),
                New JProperty("subnets", New JArray(addresses.Select(Function(ip) If(IPData.SubnetMask, String.Empty)))),
                New JProperty("defaultGateways", New JArray(If(IPData Is Nothing OrElse String.IsNullOrEmpty(IPData.Gateway), New String() {}, New String() {IPData.Gateway.Trim()}))),
                New JProperty("dnsServers", New JArray(If(DNSData Is Nothing, New List(Of String), DNSData.DNSIP.Where(Function(d) Not String.IsNullOrWhiteSpace(d)).ToList()))))
            _Agent.ChangeObject("nic", RemoteServerClient.TextOf(nic, "id"), fields)
        End Sub

        ''' <summary>
        ''' The machine's adapters as "name|MAC" (MAC as 12 hex digits), only the one named NICName when it is
        ''' not empty.
        ''' </summary>
        Public Function GetVMNICMacAddresses(ByVal VMId As String, ByVal VMName As String, ByVal NICName As String) As List(Of String)
            Dim vm As JObject = FindVM(VMId, VMName)
            Dim where As New JObject(New JProperty("vmId", RemoteServerClient.TextOf(vm, "id")))
            If Not String.IsNullOrEmpty(NICName) Then where("name") = NICName
            Return _Agent.ListObjects("nic", where).Select(Function(n) RemoteServerClient.TextOf(n, "name") & "|" & RemoteServerClient.TextOf(n, "mac")).ToList()
        End Function

        ''' <summary>
        ''' The MAC address (12 hex digits) of the machine's adapter named AdapterName.
        ''' </summary>
        Public Function GetNetWorkAdapterMacDetails(ByVal VMName As String, ByVal AdapterName As String) As String
            Return RemoteServerClient.TextOf(FindNIC(VMName, AdapterName), "mac")
        End Function

        ''' <summary>
        ''' Removes the machine's adapter named NICName. With no such adapter the message says "No network
        ''' adapter was found".
        ''' </summary>
        Public Sub RemoveNICFromVM(ByVal VMName As String, ByVal NICName As String)
            _Agent.RemoveObject("nic", RemoteServerClient.TextOf(FindNIC(VMName, NICName), "id"))
        End Sub

#End Region

#Region "Floppy image and files"

        ''' <summary>
        ''' Puts the floppy image at VFDPath (a file on the server) into the machine's floppy drive.
        ''' </summary>
        Public Sub AttachVFDToVM(ByVal VMId As String, ByVal VFDPath As String, ByVal VMName As String, ByVal Provider As VPSProvider)
            Dim vm As JObject = FindVM(VMId, VMName)
            Dim image As String = ServerPath(VFDPath)
            If _Agent.FindObject("file", image) Is Nothing Then
                Throw New InvalidOperationException("The floppy image " & image & " does not exist on VPS server " & _ServerName & ".")
            End If
            _Agent.ChangeObject("vm", RemoteServerClient.TextOf(vm, "id"), New JObject(New JProperty("floppyDisk", image)))
        End Sub

        ''' <summary>
        ''' Empties the machine's floppy drive (an empty drive stays empty).
        ''' </summary>
        Public Sub EjectFloppy(ByVal VMId As String)
            Dim vm As JObject = FindVM(VMId, "")
            _Agent.ChangeObject("vm", RemoteServerClient.TextOf(vm, "id"), New JObject(New JProperty("floppyDisk", JValue.CreateNull())))
        End Sub

        ''' <summary>
        ''' Deletes a file on the server; a missing file throws (RemoteServerException, status 404).
        ''' </summary>
        Public Sub DeleteFile(ByVal FilePath As String)
            _Agent.RemoveObject("file", ServerPath(FilePath))
        End Sub

        ''' <summary>
        ''' Writes the floppy image with the network settings of the adapters (IPData and DNSData, paired by
        ''' position) and, when given, the password of the administrator. NewAdapter: the adapters were just
        ''' added to the machine.
        ''' </summary>
        Public Function CreateVFDFromTemplate(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal SealedImageTypeId As String, ByVal Password As String) As String
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {.Password = If(Password, String.Empty)}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the floppy image that sets the password of DefaultUser (the administrator when empty).
        ''' </summary>
        Public Function CreateVFDFromTemplateForPassword(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal Password As String, ByVal SealedImageTypeId As String, ByVal DefaultUser As String) As String
            If String.IsNullOrEmpty(Password) Then Return "False|No password was given."
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {.Password = Password, .DefaultUser = If(DefaultUser, String.Empty)}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the floppy image that renames the computer (and, when given, sets the administrator's
        ''' password).
        ''' </summary>
        Public Function CreateVFDFromTemplateFoVMrHostNameChange(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal Password As String, ByVal VMHostName As String, ByVal SealedImageTypeId As String) As String
            If String.IsNullOrWhiteSpace(VMHostName) Then Return "False|No host name was given."
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {.Password = If(Password, String.Empty), .HostName = VMHostName}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the floppy image that installs and activates a Windows product key.
        ''' </summary>
        Public Function CreateVFDFromToApplyKey(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal LicenseKey As String, ByVal SealedImageTypeId As String) As String
            If String.IsNullOrWhiteSpace(LicenseKey) Then Return "False|No licence key was given."
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {.LicenseKey = LicenseKey}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the floppy image that moves remote access (remote desktop; SSH on a Linux guest) to another
        ''' port.
        ''' </summary>
        Public Function CreateVFDToChangeRDPPort(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal RDPPort As String, ByVal SealedImageTypeId As String) As String
            Dim port As Integer
            If Not Integer.TryParse(If(RDPPort, String.Empty).Trim(), port) OrElse port < 1 OrElse port > 65535 Then Return "False|""" & RDPPort & """ is not a port number."
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {.RemotePort = port.ToString()}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the floppy image that grows the system partition to its disk's size (ExpandDisk), with the
        ''' password, remote-access port and licence key when given (empty and 0 leave them).
        ''' </summary>
        Public Function CreateVFDForExpandDisk(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), ByVal VFDPath As String, ByVal NewAdapter As Boolean, ByVal Password As String, ByVal SealedImageTypeId As String, ByVal RDPPort As Integer, ByVal LicenseKey As String, ByVal ExpandDisk As Boolean) As String
            Return WriteVFD(New GuestConfiguration(IPData, DNSData, NewAdapter) With {
                .Password = If(Password, String.Empty),
                .RemotePort = If(RDPPort > 0, RDPPort.ToString(), String.Empty),
                .LicenseKey = If(LicenseKey, String.Empty),
                .ExpandDisk = ExpandDisk}, VFDPath, SealedImageTypeId)
        End Function

        ''' <summary>
        ''' Writes the netplan file of a Ubuntu guest (01-NetworkSettings.yaml in the machine's folder on the
        ''' server) for all its adapters.
        ''' </summary>
        Public Function AddUpdateNICToUbuntuVM(ByVal VMFolder As String, ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData)) As String
            Try
                If String.IsNullOrWhiteSpace(VMFolder) Then Return "False|The virtual machine has no folder on the server."
                Dim filePath As String = ServerPath(VMFolder.TrimEnd("\"c, "/"c) & "\01-NetworkSettings.yaml")
                _Agent.PutObject("file", filePath, New JObject(New JProperty("content", New GuestConfiguration(IPData, DNSData).Netplan())))
                Return "True|" & filePath
            Catch ex As Exception
                Return Failed(ex)
            End Try
        End Function

        ''' <summary>
        ''' For a machine without a floppy drive (generation 2): writes the script that sets the password of
        ''' DefaultUser, the computer name, the licence key and the remote-access port (each when given; the
        ''' script's output goes to LogFilePath in the guest) to BatchFilePath on the server, and has the host
        ''' copy it into the guest, which runs it. With WriteNetworkFile, NetworkConfig is first written to
        ''' NetworkFilePath; a NetworkFilePath is copied into the guest too, and a Linux guest installs it as
        ''' its netplan file. CopyFileType (the image's) and OperatingSystem go to the host with each copy.
        ''' </summary>
        Public Function UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(ByVal VMName As String, ByVal Password As String, ByVal BatchFilePath As String,
                                                                         ByVal VMHostName As String, ByVal LicenseKey As String, ByVal SealedImageTypeId As String,
                                                                         ByVal DefaultUser As String, ByVal LogFilePath As String, ByVal NetworkFilePath As String,
                                                                         ByVal WriteNetworkFile As Boolean, ByVal RDPPort As String, ByVal NetworkConfig As String,
                                                                         ByVal OperatingSystem As String, ByVal CopyFileType As String) As String
            Try
                If String.IsNullOrWhiteSpace(BatchFilePath) Then Return "False|No path was given for the configuration script."
                Dim vm As JObject = FindVM("", VMName)
                Dim linux As Boolean = If(SealedImageTypeId, String.Empty).Trim() = GuestConfiguration.LinuxImageType
                Dim guestFolder As String = If(linux, "/root/talrirel/", "C:\TalriRel\")
                Dim networkFile As String = ServerPath(NetworkFilePath)
                Dim batchFile As String = ServerPath(BatchFilePath)

                If WriteNetworkFile Then
                    If networkFile.Length = 0 Then Return "False|No path was given for the network settings."
                    If String.IsNullOrEmpty(NetworkConfig) Then Return "False|No network settings were given for " & networkFile & "."
                    _Agent.PutObject("file", networkFile, New JObject(New JProperty("content", NetworkConfig)))
                End If

                Dim config As New GuestConfiguration(Nothing, Nothing) With {
                    .Password = If(Password, String.Empty),
                    .DefaultUser = If(DefaultUser, String.Empty),
                    .HostName = If(VMHostName, String.Empty),
                    .LicenseKey = If(LicenseKey, String.Empty),
                    .RemotePort = If(RDPPort, String.Empty),
                    .LogFile = If(LogFilePath, String.Empty)}
                If networkFile.Length > 0 Then config.NetworkFileInGuest = guestFolder & FileName(networkFile)
                _Agent.PutObject("file", batchFile, New JObject(New JProperty("content", config.Script(SealedImageTypeId))))

                If networkFile.Length > 0 Then CopyIntoGuest(vm, networkFile, config.NetworkFileInGuest, False, CopyFileType, OperatingSystem)
                CopyIntoGuest(vm, batchFile, guestFolder & FileName(batchFile), True, CopyFileType, OperatingSystem)
                Return "True|" & batchFile
            Catch ex As Exception
                Return Failed(ex)
            End Try
        End Function

#End Region

#Region "Helpers"

        ''' <summary>
        ''' The machine with the id VMId, or, when VMId is empty, the one named VMName; throws when there is none.
        ''' </summary>
        Private Function FindVM(ByVal VMId As String, ByVal VMName As String) As JObject
            If Not String.IsNullOrWhiteSpace(VMId) Then
                Dim vm As JObject = _Agent.FindObject("vm", VMId.Trim())
                If vm Is Nothing Then Throw New InvalidOperationException("The virtual machine " & VMId & " was not found on VPS server " & _ServerName & ".")
                Return vm
            End If
            If String.IsNullOrWhiteSpace(VMName) Then Throw New ArgumentException("No virtual machine was named.")
            Dim found As List(Of JObject) = _Agent.ListObjects("vm", New JObject(New JProperty("name", VMName.Trim())))
            If found.Count = 0 Then Throw New InvalidOperationException("The virtual machine " & VMName & " was not found on VPS server " & _ServerName & ".")
            If found.Count > 1 Then Throw New InvalidOperationException("VPS server " & _ServerName & " has " & found.Count & " virtual machines named " & VMName & ".")
            Return found(0)
        End Function

        ''' <summary>
        ''' The adapter named NICName of the machine named VMName; throws "No network adapter was found…" when
        ''' there is none.
        ''' </summary>
        Private Function FindNIC(ByVal VMName As String, ByVal NICName As String) As JObject
            Dim vm As JObject = FindVM("", VMName)
            Dim found As List(Of JObject) = _Agent.ListObjects("nic", New JObject(New JProperty("vmId", RemoteServerClient.TextOf(vm, "id")), New JProperty("name", If(NICName, String.Empty))))
            If found.Count = 0 Then Throw New InvalidOperationException("No network adapter was found named " & NICName & " on the virtual machine " & VMName & ".")
            Return found(0)
        End Function

        ''' <summary>
        ''' Writes the floppy image at VFDPath on the server: a 1.44 MB disk holding the guest-settings script,
        ''' CONFIG.BAT for a Windows guest, CONFIG.SH for a Linux guest.
        ''' </summary>
        Private Function WriteVFD(ByVal Config As GuestConfiguration, ByVal VFDPath As String, ByVal SealedImageTypeId As String) As String
            Try
                If String.IsNullOrWhiteSpace(VFDPath) Then Return "False|No path was given for the floppy image."
                Dim scriptName As String = If(If(SealedImageTypeId, String.Empty).Trim() = GuestConfiguration.LinuxImageType, "CONFIG.SH", "CONFIG.BAT")
                Dim image As Byte() = FloppyImage.Build("CONFIG", {New KeyValuePair(Of String, Byte())(scriptName, Encoding.UTF8.GetBytes(Config.Script(SealedImageTypeId)))})
                Dim path As String = ServerPath(VFDPath)
                _Agent.PutObject("file", path, New JObject(New JProperty("contentBase64", Convert.ToBase64String(image))))
                Return "True|" & path
            Catch ex As Exception
                Return Failed(ex)
            End Try
        End Function

        ''' <summary>
        ''' Has the host copy a file of the server into the guest (replacing an earlier copy to the same place).
        ''' </summary>
        Private Sub CopyIntoGuest(ByVal VM As JObject, ByVal SourcePath As String, ByVal DestinationPath As String, ByVal Run As Boolean, ByVal CopyFileType As String, ByVal OperatingSystem As String)
            If _Agent.FindObject("file", SourcePath) Is Nothing Then
                Throw New InvalidOperationException("The file " & SourcePath & " does not exist on VPS server " & _ServerName & ".")
            End If
            Dim machineId As String = RemoteServerClient.TextOf(VM, "id")
            _Agent.PutObject("guestfile", machineId & ":" & DestinationPath, New JObject(
                New JProperty("vmId", machineId),
                New JProperty("vmName", RemoteServerClient.TextOf(VM, "name")),
                New JProperty("sourcePath", SourcePath),
                New JProperty("destinationPath", DestinationPath),
                New JProperty("runAfterCopy", Run),
                New JProperty("copyFileType", If(CopyFileType, String.Empty)),
                New JProperty("operatingSystem", If(OperatingSystem, String.Empty))))
        End Sub

        ''' <summary>
        ''' A path of the server as its file system reads it: trimmed, each run of separators one "\" (as
        ''' "D:\VMs\web1\\Config.bat" is "D:\VMs\web1\Config.bat"), a leading "\\" of a share kept.
        ''' </summary>
        Private Shared Function ServerPath(ByVal Path As String) As String
            Dim text As String = If(Path, String.Empty).Trim()
            Dim share As Boolean = text.StartsWith("\\")
            text = System.Text.RegularExpressions.Regex.Replace(text, "[\\/]{2,}", "\")
            Return If(share, "\", String.Empty) & text
        End Function

        ''' <summary>
        ''' The last part of a server path ("\" or "/" separated).
        ''' </summary>
        Private Shared Function FileName(ByVal ServerPath As String) As String
            Dim text As String = ServerPath.TrimEnd("\"c, "/"c)
            Return text.Substring(text.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Function

        ''' <summary>
        ''' The "False|reason" answer of the guest-settings members ("|" in the reason would cut it short).
        ''' </summary>
        Private Shared Function Failed(ByVal ex As Exception) As String
            Return "False|" & ex.Message.Replace("|", "/")
        End Function

#End Region

    End Class

End Namespace
