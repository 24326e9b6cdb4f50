' Attaches and configures network adapters on virtual machines, changes a machine's power state
' and waits for it, and turns package and action type ids into localized job command text and
' action lists for group jobs. The network and password helpers receive a VPSProvisioning object
' from the caller and send every virtual machine change through it. The power helpers build their
' own VPSProvisioning from a server id. GetCommandText and GetActionTypes pick a per-area resource
' lookup from the package type id. GetCommandText then fills numbered placeholders from a
' ×-separated parameter string.
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.RemoteServer.VPS.HyperV
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.BusinessObjects, RendaVik.TalriRel.DBCore.Constants

''' <summary>
''' This class has to be refactored in a way so that
''' we follow Single Responsibility Principle (SRP)
''' </summary>
''' <remarks>
''' In short SRP says: A class should have only one responsibility
''' </remarks>
Partial Public Class Helper
    ''' <summary>
    ''' Adds one adapter in a fixed order: create the port, set the optional VLAN, set the optional
    ''' bandwidth tier, then apply the IP and DNS settings. After that it waits, reads the MAC the
    ''' hypervisor assigned, and writes the settings row before updating the port and backup ids on
    ''' that row. Every path through the shown code that does not throw returns True.
    ''' </summary>
    Public Shared Function AddNICtoVMGen2(VPSId As String, NICId As String, VPSProv As VPSProvisioning, acct As VPSAccount, Type As Boolean, IPaddresses As String(), DNSAddresses As String(), Gateway As String, Switch As String, Subnet As String, VMId As String, VLanId As String, vmName As String, VPSProvider As Constants.VPSProvider, TierId As Integer, MacAdd As String) As Boolean
        Dim Added As Boolean = False
        Dim iplist As New List(Of NetshIPData)
        Dim dnslist As New List(Of NetshDNSData)
        Dim ipdata As New NetshIPData()
        Dim dnsdata As New NetshDNSData()
        'for NIC 0
        ipdata.Gateway = Gateway
        ipdata.SubnetMask = Subnet
        ipdata.ConnectionName = NICId
        ipdata.MAC = MacAdd

        ' The provider call takes its settings as single entries of these lists, so the adapter's
        ' own addresses go into item 0 of each list.
        dnsdata.DNSIP.AddRange(DNSAddresses)
        ipdata.IP.AddRange(IPaddresses)
        iplist.Add(ipdata)
        dnslist.Add(dnsdata)

        ' The generated id goes to the provider when the NIC is added and is saved on the settings
        ' row afterwards, which links the two.
        Dim VPSVMBackupId As String = System.Guid.NewGuid().ToString()
        Dim strPortId As String = VPSProv.AddNICtoVM(VMId, Switch, VPSVMBackupId, NICId, vmName, VPSProvider)

        ' The VLAN is set only for ids 1 through 4093. An empty string skips this step. Any other
        ' text that CInt cannot parse throws before the VLAN is set.
        If VLanId <> "" AndAlso CInt(VLanId) > 0 AndAlso CInt(VLanId) < 4094 Then
            VPSProv.SetVMNICVLan(strPortId, CInt(VLanId), vmName, NICId, VPSProvider)
        End If
        ' Bandwidth limits apply only when a tier is chosen (TierId > 0). The tier row supplies
        ' both the maximum and minimum Mbps.
        If TierId > 0 Then
            Dim Tier As New Hb_tblVPSVNICBandWidthTiers
            Tier = CommonEF.GetTierById(TierId)
            VPSProv.SetVMNICBandwidth(vmName, NICId, Tier.MaxMbps, Tier.MinMbps)
        End If
        VPSProv.SetVMNICR2Gen2(vmName, NICId, iplist(0), dnslist(0))

        ' Blocks this thread for 60 seconds before reading the MAC list, so each call to this
        ' method lasts at least a minute.
        System.Threading.Thread.Sleep(60000)
        'This line of code is added to assign mac address to NIC.
        Dim MacList As List(Of String) = VPSProv.GetVMNICMacAddresses(VMId, vmName, "")
        ' Each entry has the form "adapterName|mac". The adapter name is compared without regard
        ' to case. If a name matches, the passed MacAdd is replaced by the reported MAC after
        ' FormatMAC. If none matches, MacAdd is kept.
        For Each item As String In MacList
            If NICId.ToLower = item.Split("|"c)(0).ToLower Then
                ipdata.MAC = FormatMAC(item.Split("|"c)(1))
                Exit For
            End If
        Next

        Dim IPaddress As String = ""
        For Each ip As String In IPaddresses
            IPaddress = IPaddress & ip & ","
        Next
        IPaddress = IPaddress.TrimEnd(","c)

        Dim DNSAddress As String = ""
        For Each dns As String In DNSAddresses
            DNSAddress = DNSAddress & dns & ","
        Next
        DNSAddress = DNSAddress.TrimEnd(","c)

        ' The insert has to come first, because the next call updates the row identified by NICId
        ' and VPSId.
        VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_Insert(Nothing, VPSId, NICId, VLanId, Switch, Type, DNSAddress, IPaddress, Subnet, Gateway, ipdata.MAC, TierId)

        VPSHosting.CSP_VPS_HB_tblVPSAccountsNICSettings_UpdatePortNetwork(NICId, VPSId, strPortId, VPSVMBackupId)

        Return True

    End Function

    ''' <summary>
    ''' Reapplies IP, gateway, subnet and DNS to an adapter that already exists. It adds no NIC,
    ''' sets no VLAN or bandwidth, writes nothing to the database, and always returns True.
    ''' </summary>
    Public Shared Function ConfigureVMNetworkGen2(NICId As String, VPSProv As VPSProvisioning, acct As VPSAccount, IPaddresses As String(), DNSAddresses As String(), Gateway As String, Subnet As String, VMId As String, vmName As String, VPSProvider As Constants.VPSProvider, MacAdd As String) As Boolean

        Dim iplist As New List(Of NetshIPData)
        Dim dnslist As New List(Of NetshDNSData)
        Dim ipdata As New NetshIPData()
        Dim dnsdata As New NetshDNSData()
        'No need to add NIC as it is being added when it is created

        'for NIC 0
        ipdata.Gateway = Gateway
        ipdata.SubnetMask = Subnet
        ipdata.ConnectionName = NICId
        ipdata.MAC = MacAdd

        dnsdata.DNSIP.AddRange(DNSAddresses)
        ipdata.IP.AddRange(IPaddresses)
        iplist.Add(ipdata)
        dnslist.Add(dnsdata)

        ' As in AddNICtoVMGen2, the provider receives the first item of each single-item list.
        VPSProv.SetVMNICR2Gen2(vmName, NICId, iplist(0), dnslist(0))

        Return True

    End Function

    ''' <summary>
    ''' Passes the request straight to the provisioning object and returns its text unchanged.
    ''' </summary>
    Public Shared Function GetNetWorkAdapterMacDetails(VMName As String, AdapterName As String, VPSProv As VPSProvisioning) As String
        Return VPSProv.GetNetWorkAdapterMacDetails(VMName, AdapterName)
    End Function

    ''' <summary>
    ''' Update Password, Computer Name and License Key for server
    ''' </summary>
    ''' <param name="VPSId">VPSId to be updated</param>
    ''' <param name="Password">Password for the server</param>
    ''' <param name="VMHostName">Host name for the VPS server</param>
    ''' <param name="LicenseKey">License key for the server</param>
    ''' <param name="SealedImageTypeID">Sealed image type against which this VPS is created</param>
    ''' <param name="DefaultUser">Default user for the server</param>
    ''' <param name="LogFilePath">File path for the license log file</param>
    ''' <param name="VMUbuntuNetworkFilePath">File path for the network settings file</param>
    ''' <returns>True if Password, Computer Name, License Key has been updated</returns>
    Public Shared Function UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(VPSId As String, Password As String, VPSProv As VPSProvisioning, acct As VPSAccount, VPSProvider As Constants.VPSProvider, Optional VMHostName As String = "", Optional LicenseKey As String = "", Optional SealedImageTypeID As String = "1", Optional DefaultUser As String = "", Optional ByVal LogFilePath As String = "", Optional ByVal VMUbuntuNetworkFilePath As String = "", Optional RDPPort As String = "0") As Boolean

        Dim Success As Boolean = False

        ' Builds the batch path from the account's disk folder. Trailing backslashes are trimmed
        ' first so exactly one separator comes before "Config.bat". For example, "D:\VMs\" gives
        ' "D:\VMs\Config.bat".
        Dim batchFilePath = acct.OnDiskVHDFolderName.TrimEnd("\"c) & "\" & "Config.bat"

        Try
            ' Any error from deleting an older batch file, for example when none exists, is
            ' ignored so that the update still runs.
            VPSProv.DeleteFile(batchFilePath)
        Catch
        End Try

        Dim response As String = VPSProv.UpdateVPSAdminPasswordCompNameLicenseKeyForGen2(acct.VMName, Password, batchFilePath, VMHostName, LicenseKey, SealedImageTypeID, DefaultUser, LogFilePath, VMUbuntuNetworkFilePath, False, RDPPort, "", "", "1")

        ' The response has the form "status|detail". The status part must convert to a Boolean
        ' with CBool, such as "True" or "False". Otherwise the conversion throws.
        Success = CBool(response.Split("|"c)(0))

        ' The failure message says "password" when a password was supplied and "host name" when it
        ' was not. In both cases it carries the detail text that follows the "|".
        If Not Success Then
            If Password <> "" Then
                Throw New Exception("Error Updating Password on virtual machine.  Detail: " & response.Split("|"c)(1))
            Else
                Throw New Exception("Error Updating VM Host Name on virtual machine.  Detail: " & response.Split("|"c)(1))
            End If
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Puts a colon after every two characters of a plain hex MAC. On the k-th pass,
    ''' Interlocked.Increment makes i equal k, so the insert index is Count - 1 + k. It shifts by
    ''' one per colon already added. Example "001122334455": inserts at 2, 5, 8, 11, 14 give
    ''' "00:11:22:33:44:55".
    ''' </summary>
    Public Shared Function FormatMAC(ByVal macAddStr As String) As String
        Dim FormattedMACAdd As String = macAddStr
        Dim i As Integer = 0
        For Count As Integer = 2 To macAddStr.Length - 1 Step 2
            FormattedMACAdd = FormattedMACAdd.Insert(Count - 1 + Math.Max(Threading.Interlocked.Increment(i), i - 1), ":")
        Next
        Return FormattedMACAdd
    End Function

    ''' <summary>
    ''' Asks for the machine to be enabled and then polls: a 20-second wait, then up to six more
    ''' checks 20 seconds apart. That is at most about 140 seconds. The method returns even if the
    ''' machine never reports Enabled, so callers cannot rely on it being on.
    ''' </summary>
    Public Shared Sub SetMachineONAndWait(VPSServerId As String, VMID As String, VMName As String)
        Dim VPSProv As New VPSProvisioning(VPSServerId)
        VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.Enabled)

        System.Threading.Thread.Sleep(20000)

        Dim machineState = VPSProv.GetVirtualMachineState(VMID)
        Dim attempts = 0
        ' attempts runs from 0 to 5 inclusive, which allows six extra polls. The loop ends early
        ' once the state is Enabled.
        While machineState <> MachineEnabledStates.Enabled And attempts <= 5
            System.Threading.Thread.Sleep(20000)
            machineState = VPSProv.GetVirtualMachineState(VMID)
            attempts += 1
        End While
    End Sub

    ''' <summary>
    ''' Waits for Disabled with the same 20-second polling, capped at about 140 seconds. It also
    ''' returns without signalling if the state is never reached.
    ''' </summary>
    Public Shared Sub SetMachineOFFAndWait(VPSServerId As String, VMID As String, VMName As String)
        Dim VPSProv As New VPSProvisioning(VPSServerId)
        ' Hyper-V gets a ShutDown request. Every other provider gets TurnOff.
        If VPSProv._ProviderId = Constants.VPSProvider.Hyperv Then
            VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.ShutDown)
        Else
            VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.TurnOff)
        End If

        System.Threading.Thread.Sleep(20000)

        Dim machineState = VPSProv.GetVirtualMachineState(VMID)
        Dim attempts = 0
        While machineState <> MachineEnabledStates.Disabled And attempts <= 5
            System.Threading.Thread.Sleep(20000)
            machineState = VPSProv.GetVirtualMachineState(VMID)
            attempts += 1
        End While
    End Sub

    ''' <summary>
    ''' Restarts the machine and then waits for Enabled, using the same capped polling as
    ''' SetMachineONAndWait.
    ''' </summary>
    Public Shared Sub ResetMachineAndWait(VPSServerId As String, VMID As String, VMName As String)
        Dim VPSProv As New VPSProvisioning(VPSServerId)
        ' These providers are restarted with a ShutDown, a fixed 30-second pause, and then
        ' Enabled. The rest get a single Reset request. This path adds 30 seconds before the usual
        ' polling.
        If VPSProv._ProviderId = Constants.VPSProvider.CloudStack Or VPSProv._ProviderId = Constants.VPSProvider.DigitalOcean Or VPSProv._ProviderId = Constants.VPSProvider.VMWare Or VPSProv._ProviderId = Constants.VPSProvider.AtmosphereOnline Or VPSProv._ProviderId = Constants.VPSProvider.Alternative Then
            VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.ShutDown)
            System.Threading.Thread.Sleep(30000)
            VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.Enabled)
        Else
            VPSProv.SetVirtualMachineState(VMID, VMName, MachineRequestStates.Reset)
        End If

        System.Threading.Thread.Sleep(20000)

        Dim machineState = VPSProv.GetVirtualMachineState(VMID)
        Dim attempts = 0
        While machineState <> MachineEnabledStates.Enabled And attempts <= 5
            System.Threading.Thread.Sleep(20000)
            machineState = VPSProv.GetVirtualMachineState(VMID)
            attempts += 1
        End While
    End Sub

    ''' <summary>
    ''' Selects the command template for the package type and action, trims an optional bracketed
    ''' tail for some AD actions, and replaces {0}, {1}, … with the ×-separated parameters in order.
    ''' Package types with no branch keep an empty template.
    ''' </summary>
    Public Shared Function GetCommandText(ByVal ActionTypeId As String, ByVal PackageType As Integer, Parameters As String) As String
        Dim CommandText As String = ""
        ' Any exception during template lookup is swallowed, so the template stays "" (or as far
        ' as it was built) and processing continues.
        Try
            If PackageType = 16 Then 'Exchange
                CommandText = GetExchangeJobResourceText(ActionTypeId)
            ElseIf PackageType = 18 Then 'Lync
                CommandText = GetLyncJobResourceText(ActionTypeId)
            ElseIf PackageType = 14 Then 'Crm
                CommandText = GetCRMJobResourceText(ActionTypeId)
            ElseIf PackageType = 17 Then 'Sharepoint
                CommandText = GetSharePointJobResourceText(ActionTypeId)
            ElseIf PackageType = 19 Then 'VPS
                CommandText = GetVPSJobResourceText(ActionTypeId)
            ElseIf PackageType = 3 Then 'AD
                CommandText = GetADJobResourceText(ActionTypeId)
                ' For these AD actions, if the last ×-separated parameter is empty, the template
                ' is cut at its last "[". That drops the part that would show it. With Parameters
                ' "john×", the text after the last × is empty, so the bracketed tail is removed.
                If (ActionTypeId = "2" OrElse ActionTypeId = "6" OrElse ActionTypeId = "10" OrElse ActionTypeId = "12" OrElse ActionTypeId = "15" OrElse ActionTypeId = "18" OrElse ActionTypeId = "19") Then
                    If Parameters.Substring(Parameters.LastIndexOf("×") + 1).Length = 0 Then
                        CommandText = CommandText.Remove(CommandText.LastIndexOf("["))
                    End If
                End If
            ElseIf PackageType = 24 Then 'SIP Domain
                CommandText = GetSIPJobResourceText(CInt(ActionTypeId))
            End If
        Catch

        End Try

        ' Templates without "{" need no parameters and are returned after bracket normalization
        ' alone.
        If CommandText.Trim.Contains("{") Then

            If Parameters.Trim.Length > 0 Then
                Dim Count As Integer = 0
                ' Each parameter fills the placeholder with its zero-based index. With "Add {0} to
                ' {1}" and "alice×Admins", the result is "Add alice to Admins". Extra parameters
                ' are ignored. Placeholders with no matching parameter stay in the text.
                For Each p As String In Parameters.Trim.Split("×"c)
                    CommandText = CommandText.Replace("{" & Count.ToString & "}", p)
                    Count = Count + 1
                Next
            Else
                ' A template that expects placeholders gives an empty command when no parameters
                ' are given.
                CommandText = ""
            End If

        End If

        ' Doubled brackets in the template become single literal brackets only after the
        ' substitutions.
        CommandText = CommandText.Replace("[[", "[").Replace("]]", "]")
        Return CommandText
    End Function

    ''' <summary>
    ''' Returns the selectable actions for a package type id given as a string. Ids that match no
    ''' case give an empty list. Any exception from a lookup is thrown again as a new Exception with
    ''' the same message.
    ''' </summary>
    Public Shared Function GetActionTypes(PackageTypeId As String) As List(Of ListItem)
        Dim ListActionTypes As New List(Of ListItem)

        Try
            Select Case PackageTypeId
                Case "3"
                    ListActionTypes = GetADGroupActionTypes()
                Case "14"
                    ListActionTypes = GetCRMGroupActionTypes()
                Case "16"
                    ListActionTypes = GetExchangeGroupActionTypes()
                Case "17"
                    ListActionTypes = GetSharepointGroupActionTypes()
                Case "18"
                    ListActionTypes = GetLyncGroupActionTypes()
                Case "19"
                    ListActionTypes = GetVPSGroupActionTypes()
                Case "24"
                    ListActionTypes = GetSIPGroupActionTypes()
                ' Package ids "10" and "1" share the general action list.
                Case "10", "1"
                    ListActionTypes = GetGeneralGroupActionTypes()
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


        Return ListActionTypes
    End Function

    ''' <summary>
    ''' Returns the localized AD job template for an action id. Ids that match no case give "".
    ''' Select Case takes the first Case that matches, so if two Case values are equal, the earlier
    ''' one wins.
    ''' </summary>
    Public Shared Function GetADJobResourceText(ActionTypeId As Integer) As String
        Dim ResourceText As String = ""
        Select Case ActionTypeId
            Case AD_ADObjectActionType.AddADGroup
                ResourceText = Resources.Content.GroupJobs068
            Case AD_ADObjectActionType.UpdateADGroup
                ResourceText = Resources.Content.GroupJobs069
            Case AD_ADObjectActionType.RemoveADGroup
                ResourceText = Resources.Content.GroupJobs070
            Case AD_ADObjectActionType.ResetADUserPassword
                ResourceText = Resources.Content.GroupJobs071
            Case AD_ADObjectActionType.RemoveADUser
                ResourceText = Resources.Content.GroupJobs072
            Case AD_ADObjectActionType.RemoveAllADGroupMembers
                ResourceText = Resources.Content.GroupJobs073
            Case AD_ADObjectActionType.UpdateADGroupMembers
                ResourceText = Resources.Content.GroupJobs078
            Case AD_ADObjectActionType.UpdateADUserGroupMembership
                ResourceText = Resources.Content.GroupJobs077
            Case 10
                ResourceText = Resources.Content.strAddADGroup
            Case AD_ADObjectActionType.updateADUserLogonHours
                ResourceText = Resources.Content.updateADUserLogonHours
            Case AD_ADObjectActionType.UpdateADUserOfficeInfo
                ResourceText = Resources.Content.GroupJobs079
            Case AD_ADObjectActionType.UpdateADOU
                ResourceText = Resources.Content.GroupJobs080
            Case AD_ADObjectActionType.UpdateADUserPasswordSettings
                ResourceText = Resources.Content.strUpdateADUserPasswordSettings
            Case AD_ADObjectActionType.AssignCertificate
                ResourceText = Resources.Content.GroupJobs0717
            Case AD_ADObjectActionType.RemoveaCertificate
                ResourceText = Resources.Content.GroupJobs0718
        End Select

        Return ResourceText
    End Function

    ''' <summary>
    ''' Makes one list item for every member of ADGroupActionTypes, in Enum.GetValues order. Each
    ''' member's value, converted to String, becomes the item's value. The localized label becomes
    ''' its text.
    ''' </summary>
    Public Shared Function GetADGroupActionTypes() As List(Of ListItem)
        Dim ListActionTypes As New List(Of ListItem)

        Dim list As Array = Nothing
        list = System.Enum.GetValues(GetType(Constants.ADGroupActionTypes))

        If Not IsNothing(list) AndAlso list.Length > 0 Then
            ' The As String loop variable converts each enum value to a String. The Select Case
            ' below then compares that string against the enum members.
            For Each ActionType As String In list
                Dim ResourceText As String = ""
                Select Case ActionType
                    Case ADGroupActionTypes.AddADGroup
                        ResourceText = Resources.Content.ActionTypes001
                    Case ADGroupActionTypes.UpdateADGroup
                        ResourceText = Resources.Content.ActionTypes002
                    Case ADGroupActionTypes.UpdateADUserGroupMembership
                        ResourceText = Resources.Content.ActionTypes007
                    Case ADGroupActionTypes.UpdateADGroupMembers
                        ResourceText = Resources.Content.ActionTypes004
                    Case ADGroupActionTypes.RemoveAllADGroupMembers
                        ResourceText = Resources.Content.ActionTypes003
                    Case ADGroupActionTypes.RemoveADGroup
                        ResourceText = Resources.Content.ActionTypes005
                    Case ADGroupActionTypes.ResetADUserPassword
                        ResourceText = Resources.Content.ActionTypes006
                    Case ADGroupActionTypes.RemoveADUserFromADGroups
                        ResourceText = Resources.Content.ActionTypes008
                    Case ADGroupActionTypes.updateADUserLogonHours
                        ResourceText = Resources.Content.ActionTypes063
                    Case ADGroupActionTypes.UpdateADUserOfficeInfo
                        ResourceText = Resources.Content.ActionTypes064
                    Case ADGroupActionTypes.AddADUser
                        ResourceText = Resources.Content.ActionTypes061
                    Case 10
                        ResourceText = Resources.Content.strAddGroup
                    Case ADGroupActionTypes.UpdateADUser
                        ResourceText = Resources.Content.strUpdateADUserLogonHours
                    Case ADGroupActionTypes.UpdateADUserPasswordSettings
                        ResourceText = Resources.Content.strUpdateADUserPasswordSettings
                    Case ADGroupActionTypes.AssignCertificate
                        ResourceText = Resources.Content.strADUserAssignCertificate
                    Case ADGroupActionTypes.RemoveCertificate
                        ResourceText = Resources.Content.strADUserRemoveCertificate
                End Select
                ' Members that match no case are still added, with an empty label, so the list
                ' always has one item per enum member.
                ListActionTypes.Add(New ListItem(ResourceText, ActionType))
            Next
        End If

        Return ListActionTypes
    End Function

    ''' <summary>
    ''' Works the same way as GetADGroupActionTypes, but over CRMGroupActionTypes. Several labels
    ''' reuse the same ActionTypes resource keys as the AD list.
    ''' </summary>
    Public Shared Function GetCRMGroupActionTypes() As List(Of ListItem)
        Dim ListActionTypes As New List(Of ListItem)

        Dim list As Array = Nothing
        list = System.Enum.GetValues(GetType(Constants.CRMGroupActionTypes))

        If Not IsNothing(list) AndAlso list.Length > 0 Then
            For Each ActionType As String In list
                Dim ResourceText As String = ""
                Select Case ActionType
                    Case CRMGroupActionTypes.AddCRMGroup
                        ResourceText = Resources.Content.ActionTypes001
                    Case CRMGroupActionTypes.AddCRMInstance
                        ResourceText = Resources.Content.ActionTypes049
                    Case CRMGroupActionTypes.AddRoleTemplate
                        ResourceText = Resources.Content.FAM00174
                    Case CRMGroupActionTypes.AddTeam
                        ResourceText = Resources.Content.ActionTypes009
                    Case CRMGroupActionTypes.AssignRoleTemplateToTeam
                        ResourceText = Resources.Content.ActionTypes010
                    Case CRMGroupActionTypes.AssignRoleTemplateToUser
                        ResourceText = Resources.Content.ActionTypes011
                    Case CRMGroupActionTypes.AddCRMUser
                        ResourceText = Resources.Content.ActionTypes004
                    Case CRMGroupActionTypes.UpdateCRMRoletemplate
                        ResourceText = Resources.Content.ActionTypes003
                    Case CRMGroupActionTypes.RemoveDomain
                        ResourceText = Resources.Content.RemoveDomain
                    Case CRMGroupActionTypes.UpdateCRMUser
                        ResourceText = Resources.Content.ActionTypes008
                    Case CRMGroupActionTypes.DisableCRMUsers
                        ResourceText = Resources.Content.SPT002010
                End Select
                ' Members without a matching label are still added, with empty text.
                ListActionTypes.Add(New ListItem(ResourceText, ActionType))
            Next
        End If

        Return ListActionTypes
    End Function

End Class
