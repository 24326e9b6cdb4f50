Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.RemoteServer.VPS.HyperV
Imports Xunit

''' <summary>
''' A VPS's guest configuration through Helper (network adapters, the floppy image with the guest's
''' settings script, the netplan file of a Linux guest, password, licence key, port, disk, host name), its
''' machine switched on and off, and its state followed through VPSHelper.CheckNUpdateVPSState, on the Hyper-V
''' server of VpsFixture. Guest addresses are of the documentation range 192.0.2.0/24.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class VpsTests
    Implements IClassFixture(Of VpsFixture)

    ''' <summary>
    ''' One VpsFixture serves every test here and nothing is reset between them, so each test makes
    ''' its own machine under a name no other test uses.
    ''' </summary>
    Private ReadOnly _panel As VpsFixture

    Public Sub New(panel As VpsFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' Looks the machine up on the agent by the VMID stored for the VPS, so checks see the host's
    ''' view rather than the panel's row.
    ''' </summary>
    Private Function VM(acct As VPSAccount) As JObject
        Return _panel.Host.FindObject("vm", acct.VMID)
    End Function

    ''' <summary>
    ''' Filters the agent's adapters by machine and name; SingleOrDefault gives Nothing once the
    ''' adapter is gone and throws if two share the name.
    ''' </summary>
    Private Function Nic(acct As VPSAccount, name As String) As JObject
        Return _panel.Host.ListObjects("nic", New JObject(New JProperty("vmId", acct.VMID), New JProperty("name", name))).SingleOrDefault()
    End Function

    <Fact>
    Public Sub NicAddedToWindowsVmIsOnTheHostAndInTheFloppysConfigBat()
        Dim acct As New VPSAccount(_panel.NewVps("web1", 1).ToString())
        Dim prov As New VPSProvisioning(acct.VPSServerId)
        ' Two addresses and two DNS servers, gateway, switch External, mask, VLAN "12" and
        ' bandwidth tier 3, which the fixture defines as 10 to 100 Mbps.
        Assert.True(Helper.AddNICtoVM(acct.VPSId, "LAN2", prov, acct, True, {"192.0.2.5", "192.0.2.6"}, {"192.0.2.53", "192.0.2.54"}, "192.0.2.1", "External",
                                      "255.255.255.0", acct.VMID, "12", acct.VMName, VPSProvider.HyperV, 3))

        Dim adapter = Nic(acct, "LAN2")
        ' Tier 3 shows up on the host adapter as a maximum of 100 and a minimum of 10 Mbps, next
        ' to the switch and VLAN given.
        Assert.Equal("External|12|100|10", $"{adapter("switchName")}|{adapter("vlanId")}|{adapter("maximumBandwidthMbps")}|{adapter("minimumBandwidthMbps")}")
        ' The MAC read back from the host must format as upper-case hex pairs joined by colons,
        ' starting 00:15:5D.
        Assert.Matches("^00:15:5D(:[0-9A-F]{2}){3}$", Helper.FormatMAC(Helper.GetNetWorkAdapterMacDetails("web1", "LAN2", prov)))
        Assert.Equal("D:\VMs\web1\Floppy.vfd", VM(acct)("floppyDisk").ToString())
        ' CONFIG.BAT is read out of the FAT12 image the agent wrote, so the check sees the script
        ' the guest gets.
        Dim script = _panel.FloppyFile("D:\VMs\web1\Floppy.vfd", "CONFIG.BAT")
        ' The first address, .5, is set static with the gateway; the next, .6, is only added; the
        ' second DNS server goes in at index 2.
        Assert.Contains("netsh interface ipv4 set address name=""LAN2"" source=static address=192.0.2.5 mask=255.255.255.0 gateway=192.0.2.1 gwmetric=1", script)
        Assert.Contains("netsh interface ipv4 add address name=""LAN2"" address=192.0.2.6 mask=255.255.255.0", script)
        Assert.Contains("netsh interface ipv4 add dnsservers name=""LAN2"" address=192.0.2.54 index=2", script)
        ' The settings row keeps addresses and DNS servers comma-joined and the host adapter's id
        ' as PortId.
        Assert.Equal($"192.0.2.5,192.0.2.6|192.0.2.53,192.0.2.54|{adapter("id")}",
                     _panel.Scalar("SELECT IPAddresses + N'|' + DNSAddresses + N'|' + PortId FROM HB_tblVPSAccountsNICSettings WHERE VPSId = @p0 AND NICId = N'LAN2'", acct.VPSId))

        ' A generation 2 machine gets the adapter's addresses through the host; a removed adapter is gone, a missing one is no error.
        Helper.ConfigureVMNetworkGen2("LAN2", prov, acct, {"192.0.2.7"}, {"192.0.2.53"}, "192.0.2.1", "255.255.255.0", acct.VMID, "web1", VPSProvider.HyperV, "")
        ' Only .7 remains: the generation 2 call replaces the adapter's addresses on the host
        ' instead of adding to them.
        Assert.Equal({"192.0.2.7"}, Nic(acct, "LAN2")("ipAddresses").Values(Of String)())
        Assert.True(Helper.RemoveNIC("web1", "LAN2", prov, acct))
        Assert.Null(Nic(acct, "LAN2"))
        ' Removing the already removed adapter still returns True.
        Assert.True(Helper.RemoveNIC("web1", "LAN2", prov, acct))
    End Sub

    <Fact>
    Public Sub LinuxVmsGetTheirNetplanFiles()
        Dim acct As New VPSAccount(_panel.NewVps("lin1", 2).ToString())
        Dim prov As New VPSProvisioning(acct.VPSServerId)
        ' These lists go to every Linux call below and are never filled by the test; RemoveAt(1)
        ' near the end expects them to hold two entries by then.
        Dim ips As New List(Of NetshIPData), dns As New List(Of NetshDNSData)
        Assert.True(Helper.AddUpdateNICToUbuntuVM(acct.VPSId, "eth1", prov, acct, False, {"192.0.2.20"}, {"192.0.2.53"}, "192.0.2.1", "External", "255.255.255.0",
                                                  acct.VMID, "", "lin1", VPSProvider.HyperV, ips, dns, "", 0, "2"))
        Dim netplan = _panel.ServerFile("D:\VMs\lin1\01-NetworkSettings.yaml")
        Assert.Contains($"    eth1:{vbLf}      dhcp4: false{vbLf}      addresses:{vbLf}        - 192.0.2.20/24{vbLf}      routes:{vbLf}        - to: default{vbLf}          via: 192.0.2.1", netplan)
        Assert.Contains("cp '/root/talrirel/01-NetworkSettings.yaml' /etc/netplan/01-NetworkSettings.yaml && netplan apply", _panel.ServerFile("D:\VMs\lin1\Config.bat"))
        Dim copies = _panel.Host.ListObjects("guestfile", New JObject(New JProperty("vmId", acct.VMID)))
        ' Two files are copied into the guest in this order: the YAML, not run, then Config.bat,
        ' run after the copy.
        Assert.Equal({"/root/talrirel/01-NetworkSettings.yaml|False", "/root/talrirel/Config.bat|True"}, copies.Select(Function(c) $"{c("destinationPath")}|{c("runAfterCopy")}"))
        Assert.NotNull(Nic(acct, "eth1"))

        ' The same machine's second adapter: the file written for both, the first adapter kept.
        Assert.True(Helper.AddNICtoLinuxVM(acct.VPSId, "eth2", prov, acct, False, {"192.0.2.21"}, {"192.0.2.53"}, "", "External", "24",
                                           acct.VMID, "", "lin1", VPSProvider.HyperV, ips, dns, 0, "2"))
        ' With a second adapter the file is written under the Config subfolder and begins with the
        ' netplan root key.
        netplan = _panel.ServerFile("D:\VMs\lin1\Config\01-NetworkSettings.yaml")
        Assert.StartsWith("network:", netplan)
        Assert.Contains("- 192.0.2.20/24", netplan)
        ' eth2 was given no gateway and mask "24", so its block goes from the address straight to
        ' nameservers with no routes, while eth1's address stays in the file.
        Assert.Contains($"    eth2:{vbLf}      dhcp4: false{vbLf}      addresses:{vbLf}        - 192.0.2.21/24{vbLf}      nameservers:", netplan)
        Assert.Equal(2, _panel.Host.ListObjects("nic", New JObject(New JProperty("vmId", acct.VMID))).Count)

        ' Without eth2 the floppy's script carries eth1 alone.
        ips.RemoveAt(1) : dns.RemoveAt(1)
        Assert.True(Helper.RemoveNICFromLinux("lin1", "eth2", prov, acct, ips, dns))
        Dim script = _panel.FloppyFile("D:\VMs\lin1\Floppy.vfd", "CONFIG.SH")
        Assert.Contains("- 192.0.2.20/24", script)
        Assert.DoesNotContain("eth2", script)
    End Sub

    <Theory>
    <InlineData("password", "net user ""Administrator"" ""N3w-Pass%%1"" >>")>
    <InlineData("licence", "slmgr.vbs /ipk ABCDE-12345-FGHIJ-67890-KLMNO >>")>
    <InlineData("port", "/v PortNumber /t REG_DWORD /d 3390 /f >>")>
    <InlineData("disk", "Resize-Partition -DriveLetter C -Size (Get-PartitionSupportedSize -DriveLetter C).SizeMax")>
    <InlineData("hostname", "Rename-Computer -NewName 'web-new' -Force")>
    Public Sub GuestSettingGoesOnTheFloppyOfTheVm(setting As String, line As String)
        ' Each case gets its own machine, win-<setting>, so no two cases write the same floppy.
        Dim acct As New VPSAccount(_panel.NewVps("win-" & setting, 1).ToString())
        Dim prov As New VPSProvisioning(acct.VPSServerId)
        Select Case setting
            ' The password's % appears doubled in the expected line, which a batch file needs to
            ' keep a literal percent sign.
            Case "password" : Assert.True(Helper.UpdateVPSAdminPassword(acct.VPSId, "N3w-Pass%1", prov, acct, VPSProvider.HyperV, "1"))
            Case "licence" : Assert.True(Helper.ApplyVPSLicenseKey(acct.VPSId, "ABCDE-12345-FGHIJ-67890-KLMNO", prov, acct, VPSProvider.HyperV, "1"))
            Case "port" : Assert.True(Helper.ChangeRDPPort(acct.VPSId, "3390", prov, acct, VPSProvider.HyperV, "1"))
            ' An empty size with the last flag True is expected to grow drive C to its largest
            ' supported size.
            Case "disk" : Assert.True(Helper.ExpandResizeDisk(acct.VPSId, "", prov, acct, VPSProvider.HyperV, "1", True))
            Case "hostname" : Assert.True(Helper.UpdateVMHostName(acct.VPSId, "", "web-new", prov, acct, VPSProvider.HyperV, "1"))
        End Select
        ' Whatever the setting, the floppy lies in the machine's folder and is attached to that
        ' machine on the host.
        Assert.Equal($"D:\VMs\win-{setting}\Floppy.vfd", VM(acct)("floppyDisk").ToString())
        Assert.Contains(line, _panel.FloppyFile($"D:\VMs\win-{setting}\Floppy.vfd", "CONFIG.BAT"))
    End Sub

    <Fact>
    Public Sub Gen2VmGetsPasswordNameAndKeyAsAScriptCopiedIn()
        Dim acct As New VPSAccount(_panel.NewVps("gen2", 1).ToString())
        Assert.True(Helper.UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(acct.VPSId, "Gen2-Pass1", New VPSProvisioning(acct.VPSServerId), acct, VPSProvider.HyperV, "gen2-web", "ABCDE-12345-FGHIJ-67890-KLMNO"))
        ' For generation 2 the password, name and key all land in one Config.bat in the machine's
        ' folder.
        Dim script = _panel.ServerFile("D:\VMs\gen2\Config.bat")
        Assert.Contains("net user ""Administrator"" ""Gen2-Pass1""", script)
        Assert.Contains("slmgr.vbs /ipk ABCDE-12345-FGHIJ-67890-KLMNO", script)
        Assert.Contains("Rename-Computer -NewName 'gen2-web'", script)
        ' Exactly one guest copy is expected, to C:\TalriRel\Config.bat, run after the copy.
        Assert.Equal("C:\TalriRel\Config.bat|True", _panel.Host.ListObjects("guestfile", New JObject(New JProperty("vmId", acct.VMID))).Select(Function(c) $"{c("destinationPath")}|{c("runAfterCopy")}").Single())
    End Sub

    <Fact>
    Public Sub VmsSwitchedOffOnAndReset()
        Dim off As New VPSAccount(_panel.NewVps("sw-off", 1).ToString())
        ' The machine to switch on starts Off; the other two start Running, so the reset one is
        ' Running before and after.
        Dim [on] As New VPSAccount(_panel.NewVps("sw-on", 1, "Off").ToString())
        Dim reset As New VPSAccount(_panel.NewVps("sw-reset", 1).ToString())
        ' Each waits 20 s at least, so the three run at once.
        Task.WaitAll(Task.Run(Sub() Helper.SetMachineOFFAndWait("5", off.VMID, off.VMName)),
                     Task.Run(Sub() Helper.SetMachineONAndWait("5", [on].VMID, [on].VMName)),
                     Task.Run(Sub() Helper.ResetMachineAndWait("5", reset.VMID, reset.VMName)))
        Assert.Equal({"Off", "Running", "Running"}, {VM(off), VM([on]), VM(reset)}.Select(Function(v) v("state").ToString()))
        ' Each operation is expected to leave exactly one job on the agent, aimed at vm/ followed
        ' by its VMID.
        Assert.All({off, [on], reset}, Sub(a) Assert.Single(_panel.Host.ListObjects("job", New JObject(New JProperty("target", "vm/" & a.VMID)))))
    End Sub

    <Theory>
    <InlineData("", 1, "")>
    <InlineData("32775", 2, "32775 Invalid state for this operation.")>
    Public Sub VpsStateFollowsItsJobToTheEnd(failure As String, state As Integer, description As String)
        ' The success case starts Off so that enabling it has work to do; naming the machine after
        ' the expected state keeps the two cases apart.
        Dim vpsId = _panel.NewVps("state-" & state, 1, If(failure = "", "Off", "Running"))
        Dim acct As New VPSAccount(vpsId.ToString())
        Dim job As String
        If failure = "" Then
            job = New VPSProvisioning(acct.VPSServerId).SetVirtualMachineState(acct.VMID, "", MachineRequestStates.Enabled)
        Else
            ' A failed job is made directly on the agent: 40 percent done, error 32775 with its
            ' description.
            job = RemoteServerClient.TextOf(CType(_panel.Host.CreateObject("job", Nothing, New JObject(New JProperty("percentComplete", 40), New JProperty("errorCode", failure),
                                                New JProperty("errorDescription", "Invalid state for this operation.")))("object"), JObject), "id")
        End If
        ' The job becomes the VPS's current job, which CheckNUpdateVPSState then follows to its
        ' end.
        _panel.Execute("UPDATE HB_tblVPSAccounts SET CurrentJobInstanceId = @p0 WHERE VPSId = @p1", job, vpsId)

        Dim vps = VPSHelper.CheckNUpdateVPSState(acct.VMID, RequestedState.Running)
        ' Success gives state 1 with an empty description; failure gives state 2, described as the
        ' error code, a space and the agent's text; either way the job id is cleared.
        Assert.Equal($"{state}|{description}|", $"{CInt(vps.VPSState)}|{vps.VPSStateDescription}|{vps.CurrentJobInstanceId}")
        ' The stored row must match the returned object field for field.
        Assert.Equal($"{state}|{description}|", _panel.Scalar("SELECT CAST(VPSState AS NVARCHAR(10)) + N'|' + VPSStateDescription + N'|' + CurrentJobInstanceId FROM HB_tblVPSAccounts WHERE VPSId = @p0", vpsId))
    End Sub

    <Fact>
    Public Sub FailedEjectIsIgnoredAndAnUnknownVmRefused()
        ' The VPS's record names a machine the host no longer has: the eject fails and is ignored, the machine named by the caller gets the floppy.
        Dim acct As New VPSAccount(_panel.NewVps("moved", 1).ToString())
        Dim prov As New VPSProvisioning(acct.VPSServerId)
        ' The VMID recorded for the VPS now names no machine; a new machine with the same name
        ' gets another id.
        _panel.Host.RemoveObject("vm", acct.VMID)
        Dim now = _panel.Host.CreateObject("vm", Nothing, New JObject(New JProperty("name", "moved"), New JProperty("state", "Off")))("object")
        Assert.True(Helper.ConfigureVMNetwork("LAN", prov, acct, {"192.0.2.30"}, {"192.0.2.53"}, "192.0.2.1", "255.255.255.0", now("id").ToString(), "moved", VPSProvider.HyperV))
        Assert.Equal("D:\VMs\moved\Floppy.vfd", _panel.Host.FindObject("vm", now("id").ToString())("floppyDisk").ToString())

        ' Where the caller too names only that machine, the floppy is written but cannot be attached.
        Dim ex = Assert.Throws(Of InvalidOperationException)(Sub() Helper.UpdateVPSAdminPassword(acct.VPSId, "N3w-Pass1", prov, acct, VPSProvider.HyperV, "1"))
        ' The message names the old VMID and the server by the name HV1 that the fixture gave
        ' server 5.
        Assert.Equal($"The virtual machine {acct.VMID} was not found on VPS server HV1.", ex.Message)
        ' CheckNUpdateVPSState is expected to refuse with InvalidOperationException as well.
        Assert.Throws(Of InvalidOperationException)(Sub() VPSHelper.CheckNUpdateVPSState(acct.VPSId.ToString(), RequestedState.Off))
    End Sub
End Class
