' These shared helpers change a virtual machine's guest settings by handing it a generated
' configuration, and return True only when every step succeeds. The settings covered are network
' adapters, the admin password, a license key, the RDP port, disk expansion and the host name. The
' floppy-based methods follow one order. They eject the floppy, delete the old Floppy.vfd
' (ignoring errors), build a new image through VPSProvisioning, check its "flag|detail" result and
' then attach the image. The NIC methods also add an adapter, apply VLAN and bandwidth limits, and
' write the NIC row before updating its port network fields. Any failure is raised as an
' exception.
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Security.Cryptography
Imports RendaVik.TalriRel.RemoteServer.VPS.HyperV

Partial Public Class Helper


    ''' <summary>
    ''' Adds a NIC to a Windows-style VM. It builds a floppy carrying the static IP, DNS, gateway
    ''' and subnet for the new connection, creates the adapter on the host, then stores the
    ''' settings. Unlike the Linux variants, IPaddresses and DNSAddresses must not be Nothing,
    ''' because they go straight into AddRange.
    ''' </summary>
    Public Shared Function AddNICtoVM(VPSId As String, NICId As String, VPSProv As VPSProvisioning, acct As VPSAccount, Type As Boolean, IPaddresses As String(), DNSAddresses As String(), Gateway As String, Switch As String, Subnet As String, VMId As String, VLanId As String, vmName As String, VPSProvider As Constants.VPSProvider, TierId As Integer) As Boolean
        Dim status As Boolean = False
        ' Trimming and re-adding the backslash leaves exactly one separator. For example,
        ' "D:\VMs\vm1\\" and "D:\VMs\vm1" both become "D:\VMs\vm1\".
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"

        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()

        ' One IP entry and one DNS entry describe only this NIC. ConnectionName is set to NICId so
        ' that it can later be matched against the host's MAC list.
        Dim netshIPData As New NetshIPData()
        Dim netshDNSData As New NetshDNSData()
        netshIPData.Gateway = Gateway
        netshIPData.SubnetMask = Subnet
        netshIPData.ConnectionName = NICId
        netshDNSData.DNSIP.AddRange(DNSAddresses)
        netshIPData.IP.AddRange(IPaddresses)
        NetshIPDataList.Add(netshIPData)
        NetshDNSDataList.Add(netshDNSData)

        ' Ejecting and deleting are best effort. A VM with no floppy, or a missing file, must not
        ' stop the rebuild of Floppy.vfd.
        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try

        ' The returned string is expected as "flag|detail". The part before the first "|" is
        ' converted to Boolean, so "False|access denied" leads to the exception below with "access
        ' denied" as its detail.
        Dim result As String = VPSProv.CreateVFDFromTemplate(NetshIPDataList, NetshDNSDataList, VMVFDPath, True, acct.SealedImageTypeId.ToString(), "")
        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & result.Split("|")(1))
        End If
        ' This new GUID is passed to the host when the adapter is created and is saved later
        ' alongside the adapter id returned here.
        Dim NICGUID As String = Guid.NewGuid().ToString()
        Dim NetworkAdapterId = VPSProv.AddNICtoVM(VMId, Switch, NICGUID, NICId, vmName, VPSProvider)

        ' The VLAN is applied only for ids 1 to 4093. "" and "0" skip it, "4094" skips it, and
        ' "100" applies it. A non-numeric value makes CInt throw.
        If VLanId <> "" AndAlso CInt(VLanId) > 0 AndAlso CInt(VLanId) < 4094 Then
            VPSProv.SetVMNICVLan(NetworkAdapterId, VLanId, vmName, NICId, VPSProvider)
        End If

        ' A positive TierId loads that tier's limits and applies its MaxMbps and MinMbps to this
        ' NIC by name; 0 leaves bandwidth untouched.
        If TierId > 0 Then
            Dim VPSVNICBandWidthTiers = New Hb_tblVPSVNICBandWidthTiers()
            VPSVNICBandWidthTiers = CommonEF.GetTierById(TierId)
            VPSProv.SetVMNICBandwidth(vmName, NICId, VPSVNICBandWidthTiers.MaxMbps, VPSVNICBandWidthTiers.MinMbps)

        End If

        ' For providers other than 1, the VM is powered on and then off, with 60-second pauses.
        ' Only after this power cycle is the adapter MAC read and the floppy rebuilt, which adds
        ' about two minutes to the call. Start and stop errors are ignored.
        If VPSProv._ProviderId <> 1 Then
            Try
                SetMachineONAndWait(VPSProv._VPSServerID, VMId, vmName)
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(60000)
            Try
                SetMachineOFFAndWait(VPSProv._VPSServerID, VMId, vmName)
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(60000)

            ' Each entry is read as "NICId|mac". The NIC id is compared case-insensitively, and
            ' the first match gives the formatted MAC. If nothing matches, MAC keeps its earlier
            ' value.
            Dim MACAddresses As List(Of String) = VPSProv.GetVMNICMacAddresses(VMId, vmName, "")
            For Each macaddress As String In MACAddresses
                If NICId.ToLower = macaddress.Split("|")(0).ToLower Then
                    netshIPData.MAC = FormatMAC(macaddress.Split("|")(1))
                    Exit For
                End If
            Next
            Try
                VPSProv.DeleteFile(VMVFDPath)
            Catch ex As Exception
            End Try
            ' The floppy is rebuilt from the same lists after MAC has been set on netshIPData. It
            ' is checked the same way as the first build.
            result = VPSProv.CreateVFDFromTemplate(NetshIPDataList, NetshDNSDataList, VMVFDPath, True, acct.SealedImageTypeId.ToString(), "")
            status = result.Split("|")(0)
            If status = False Then
                Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & result.Split("|")(1))
            End If
        End If

        Dim IPs As String = ""
        For Each ip As String In IPaddresses
            IPs &= ip & ","
        Next
        IPs = IPs.TrimEnd(",")
        Dim DNSList As String = ""
        For Each dns As String In DNSAddresses
            DNSList &= dns & ","
        Next
        DNSList = DNSList.TrimEnd(",")
        ' The NIC settings row must be inserted before UpdatePortNetwork, which looks it up by
        ' NICId and VPSId. The MAC stored here is whatever the provider branch found.
        VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_Insert(Nothing, VPSId, NICId, VLanId, Switch, Type, DNSList, IPs, Subnet, Gateway, netshIPData.MAC, TierId)
        VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_UpdatePortNetwork(NICId, VPSId, NetworkAdapterId, NICGUID)
        ' The floppy is attached last, so the VM sees the finished image only after the adapter
        ' and database rows exist.
        VPSProv.AttachVFDToVM(VMId, VMVFDPath, vmName, VPSProvider)
        Return True
    End Function

    ''' <summary>
    ''' The Linux variant appends this NIC to caller-supplied lists, which may already hold other
    ''' NICs. It regenerates one script from the whole lists and writes it as Config.bat and
    ''' 01-NetworkSettings.yaml. When IPaddresses is Nothing, only the script is rewritten; no
    ''' adapter is added and nothing is stored.
    ''' </summary>
    Public Shared Function AddNICtoLinuxVM(VPSId As String, NICId As String, VPSProv As VPSProvisioning, acct As VPSAccount, Type As Boolean, IPaddresses As String(), DNSAddresses As String(), Gateway As String,
                                           Switch As String, Subnet As String, VMId As String, VLanId As String, vmName As String, VPSProvider As Constants.VPSProvider, IPDataList As List(Of NetshIPData), IPDNSList As List(Of NetshDNSData), TierId As Integer, Gen As String) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"

        If IPaddresses IsNot Nothing Then
            Dim netshIPData As New NetshIPData()
            Dim netshDNSData As New NetshDNSData()
            netshIPData.Gateway = Gateway
            netshIPData.SubnetMask = Subnet
            netshIPData.ConnectionName = NICId
            netshDNSData.DNSIP.AddRange(DNSAddresses)
            netshIPData.IP.AddRange(IPaddresses)
            IPDataList.Add(netshIPData)
            IPDNSList.Add(netshDNSData)
        End If

        Dim config As String = ""
        ' The script is built from every entry in IPDataList and IPDNSList, not just the NIC added
        ' here, so earlier adapters keep their settings.
        Dim VirtualDisk As New VirtualDisk(IPDataList, IPDNSList)
        config = VirtualDisk.GetBatScript(True, "", "", "2", "", "", "", False, "", "")

        Dim SealedImage As New SealedImage(acct.SealedImageId)
        ' The result uses the same "flag|detail" convention. A failure here throws before any
        ' adapter is created on the host.
        Dim UpdateResult = VPSProv.UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(vmName, "", VMFolder & "Config\Config.bat", "", "", "2", "", "", acct.OnDiskVHDFolderName & "\Config\01-NetworkSettings.yaml", True, "", config, acct.OperatingSystem, SealedImage.CopyFileType)
        status = UpdateResult.Split("|")(0)
        If status = False Then
            Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & UpdateResult.Split("|")(1))
        End If

        If IPaddresses IsNot Nothing Then

            ' For Gen "1", the VM is stopped and given 20 seconds before the adapter is added, and
            ' stop errors are ignored. Other generations add the adapter without stopping.
            If Gen = "1" Then
                Try
                    VPSProv.SetVirtualMachineState(VMId, vmName, MachineRequestStates.StopVirtualMachine)
                Catch ex As Exception
                End Try
                Threading.Thread.Sleep(20000)
            End If

            Dim NICGUID As String = Guid.NewGuid().ToString()
            Dim NetworkAdapterId = VPSProv.AddNICtoVM(VMId, Switch, NICGUID, NICId, vmName, VPSProvider)

            If VLanId <> "" AndAlso CInt(VLanId) > 0 AndAlso CInt(VLanId) < 4094 Then
                VPSProv.SetVMNICVLan(NetworkAdapterId, VLanId, vmName, NICId, VPSProvider)
            End If


            If TierId > 0 Then
                Dim VPSVNICBandWidthTiers = New Hb_tblVPSVNICBandWidthTiers()
                VPSVNICBandWidthTiers = CommonEF.GetTierById(TierId)
                VPSProv.SetVMNICBandwidth(vmName, NICId, VPSVNICBandWidthTiers.MaxMbps, VPSVNICBandWidthTiers.MinMbps)

            End If


            Dim IPs As String = ""
            For Each ip As String In IPaddresses
                IPs &= ip & ","
            Next
            IPs = IPs.TrimEnd(",")
            Dim DNSList As String = ""
            For Each dns As String In DNSAddresses
                DNSList &= dns & ","
            Next
            DNSList = DNSList.TrimEnd(",")
            ' No MAC lookup happens on this path, so the MAC column is stored as "".
            VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_Insert(Nothing, VPSId, NICId, VLanId, Switch, Type, DNSList, IPs, Subnet, Gateway, "", TierId)
            VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_UpdatePortNetwork(NICId, VPSId, NetworkAdapterId, NICGUID)

        End If

        Return True
    End Function


    ''' <summary>
    ''' The Ubuntu variant appends this NIC to the caller's lists, when IPaddresses is given, and
    ''' has VPSProvisioning write the network settings under the VHD folder. It then calls the Gen2
    ''' update helper with the 01-NetworkSettings.yaml path. Adapter creation and the database rows
    ''' follow only when IPaddresses is not Nothing.
    ''' </summary>
    Public Shared Function AddUpdateNICToUbuntuVM(VPSId As String, NICId As String, VPSProv As VPSProvisioning, acct As VPSAccount, Type As Boolean, IPaddresses As String(), DNSAddresses As String(), Gateway As String, Switch As String, Subnet As String, VMId As String, VLanId As String, vmName As String, VPSProvider As Constants.VPSProvider, IPDataList As List(Of NetshIPData), IPDNSList As List(Of NetshDNSData), DefaultUser As String, TierId As Integer, Gen As String) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"


        If IPaddresses IsNot Nothing Then

            Dim netshIPData As New NetshIPData()
            Dim netshDNSData As New NetshDNSData()
            netshIPData.Gateway = Gateway
            netshIPData.SubnetMask = Subnet
            netshIPData.ConnectionName = NICId
            netshDNSData.DNSIP.AddRange(DNSAddresses)
            netshIPData.IP.AddRange(IPaddresses)
            IPDataList.Add(netshIPData)
            IPDNSList.Add(netshDNSData)
        End If

        ' This call receives the complete lists, so every NIC in them is written, not only the one
        ' added above.
        Dim result As String = VPSProv.AddUpdateNICToUbuntuVM(acct.OnDiskVHDFolderName, IPDataList, IPDNSList)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & result.Split("|")(1))
        End If

        ' The Boolean result of this call is not checked. Only the earlier AddUpdateNICToUbuntuVM
        ' result can stop this method.
        UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(acct.VPSId, "", VPSProv, acct, VPSProvider, "", "", "2", DefaultUser, "", acct.OnDiskVHDFolderName & "\01-NetworkSettings.yaml", "0")

        If IPaddresses IsNot Nothing Then
            Dim NICGUID As String = Guid.NewGuid().ToString()
            ' The GUID is created before the optional stop. With Gen "1", the VM is stopped and
            ' given 20 seconds before the adapter is added.
            If Gen = "1" Then
                Try
                    VPSProv.SetVirtualMachineState(VMId, vmName, MachineRequestStates.StopVirtualMachine)
                Catch ex As Exception
                End Try
                Threading.Thread.Sleep(20000)
            End If
            Dim NetworkAdapterId = VPSProv.AddNICtoVM(VMId, Switch, NICGUID, NICId, vmName, VPSProvider)

            If VLanId <> "" AndAlso CInt(VLanId) > 0 AndAlso CInt(VLanId) < 4094 Then
                VPSProv.SetVMNICVLan(NetworkAdapterId, VLanId, vmName, NICId, VPSProvider)
            End If

            If TierId > 0 Then
                Dim VPSVNICBandWidthTiers = New Hb_tblVPSVNICBandWidthTiers()
                VPSVNICBandWidthTiers = CommonEF.GetTierById(TierId)
                VPSProv.SetVMNICBandwidth(vmName, NICId, VPSVNICBandWidthTiers.MaxMbps, VPSVNICBandWidthTiers.MinMbps)

            End If

            Dim IPs As String = ""
            For Each ip As String In IPaddresses
                IPs &= ip & ","
            Next
            IPs = IPs.TrimEnd(",")
            Dim DNSList As String = ""
            For Each dns As String In DNSAddresses
                DNSList &= dns & ","
            Next
            DNSList = DNSList.TrimEnd(",")
            VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_Insert(Nothing, VPSId, NICId, VLanId, Switch, Type, DNSList, IPs, Subnet, Gateway, "", TierId)
            VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_UpdatePortNetwork(NICId, VPSId, NetworkAdapterId, NICGUID)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes a floppy that carries only the new password, and the optional DefaultUser, for the
    ''' guest to apply. It uses empty network lists and a False flag where the NIC methods pass
    ''' True.
    ''' </summary>
    Public Shared Function UpdateVPSAdminPassword(VPSId As String, Password As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, SealedImageTypeId As String, Optional DefaultUser As String = "") As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"
        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()


        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try


        ' The same "flag|detail" result convention applies. On failure, the old floppy has already
        ' been deleted and nothing is attached.
        Dim result As String = VPSProv.CreateVFDFromTemplateForPassword(NetshIPDataList, NetshDNSDataList, VMVFDPath, False, Password, SealedImageTypeId, DefaultUser)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error Updating Password on virtual machine.  Detail: " & result.Split("|")(1))
        End If
        ' The account's own VMID and VMName are used for attaching, so acct must describe the same
        ' VM as VPSId.
        VPSProv.AttachVFDToVM(acct.VMID, VMVFDPath, acct.VMName, VPSProvider)
        Return True
    End Function

    ''' <summary>
    ''' Uses the same eject, delete, build, check and attach sequence as the password update, but
    ''' the floppy carries the given license key.
    ''' </summary>
    Public Shared Function ApplyVPSLicenseKey(VPSId As String, LicenseKey As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, SealedImageTypeId As String) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"
        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()

        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try
        Dim result As String = VPSProv.CreateVFDFromToApplyKey(NetshIPDataList, NetshDNSDataList, VMVFDPath, False, LicenseKey, SealedImageTypeId)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error Updating Password on virtual machine.  Detail: " & result.Split("|")(1))
        End If
        VPSProv.AttachVFDToVM(acct.VMID, VMVFDPath, acct.VMName, VPSProvider)
        Return True
    End Function

    ''' <summary>
    ''' Uses the same floppy sequence, with the image built to set the given RDPPort in the guest.
    ''' </summary>
    Public Shared Function ChangeRDPPort(VPSId As String, RDPPort As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, SealedImageTypeId As String) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"
        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()

        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try
        Dim result As String = VPSProv.CreateVFDToChangeRDPPort(NetshIPDataList, NetshDNSDataList, VMVFDPath, False, RDPPort, SealedImageTypeId)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error Updating Password on virtual machine.  Detail: " & result.Split("|")(1))
        End If
        VPSProv.AttachVFDToVM(acct.VMID, VMVFDPath, acct.VMName, VPSProvider)
        Return True
    End Function

    ''' <summary>
    ''' Builds a disk-expansion floppy. ExpandDisk is passed through to the image builder, while the
    ''' RDPPort argument is not forwarded.
    ''' </summary>
    Public Shared Function ExpandResizeDisk(VPSId As String, RDPPort As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, SealedImageTypeId As String, ExpandDisk As Boolean) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"
        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()

        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try
        Dim result As String = VPSProv.CreateVFDForExpandDisk(NetshIPDataList, NetshDNSDataList, VMVFDPath, False, "", SealedImageTypeId, 0, "", ExpandDisk)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error Resize Disks on virtual machine.  Detail: " & result.Split("|")(1))
        End If
        VPSProv.AttachVFDToVM(acct.VMID, VMVFDPath, acct.VMName, VPSProvider)
        Return True
    End Function


    ''' <summary>
    ''' Uses the same floppy sequence, with Password and VMHostName both passed to the image
    ''' builder. A failure here throws with a host-name-specific message.
    ''' </summary>
    Public Shared Function UpdateVMHostName(VPSId As String, Password As String, VMHostName As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, SealedImageTypeId As String) As Boolean
        Dim status As Boolean = False
        Dim VMFolder = acct.OnDiskVHDFolderName.TrimEnd("\") & "\"
        Dim NetshIPDataList As New List(Of NetshIPData)()
        Dim NetshDNSDataList As New List(Of NetshDNSData)()


        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch ex As Exception
        End Try
        Dim VMVFDPath As String = VMFolder & "Floppy.vfd"
        Try
            VPSProv.DeleteFile(VMVFDPath)
        Catch ex As Exception
        End Try
        Dim result As String = VPSProv.CreateVFDFromTemplateFoVMrHostNameChange(NetshIPDataList, NetshDNSDataList, VMVFDPath, False, Password, VMHostName, SealedImageTypeId)

        status = result.Split("|")(0)
        If status = False Then
            Throw New Exception("Error Updating VM Host Name on virtual machine.  Detail: " & result.Split("|")(1))
        End If
        VPSProv.AttachVFDToVM(acct.VMID, VMVFDPath, acct.VMName, VPSProvider)
        Return True
    End Function
End Class
