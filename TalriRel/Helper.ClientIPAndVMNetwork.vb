
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Data.common
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.RemoteServer.VPS
Imports RendaVik.TalriRel.RemoteServer.VPS.HyperV
Imports RendaVik.TalriRel.DBCore
Imports System.Web.Security
Imports RendaVik.TalriRel.DataModels

Imports Google.Authenticator
Imports FIDO2.Models
Imports RendaVik.TalriRel.Utility

Partial Public Class Helper

    ''' <summary>
    ''' Builds one NetshIPData and one NetshDNSData entry for the NIC named NICId, writes them into
    ''' a fresh Floppy.vfd in the account's VHD folder through CreateVFDFromTemplate, and attaches
    ''' that file to the VM. It returns True when it finishes and throws when the floppy cannot be
    ''' built, so callers never see False. RemoveNICFromLinux repeats the same eject, delete, create
    ''' and attach sequence.
    ''' </summary>
    Public Shared Function ConfigureVMNetwork(ByVal NICId As String,
                                              ByVal VPSProv As VPSProvisioning,
                                              ByVal acct As VPSAccount,
                                              ByVal IPaddresses() As String,
                                              ByVal DNSAddresses() As String,
                                              ByVal Gateway As String,
                                              ByVal Subnet As String,
                                              ByVal VMId As String,
                                              ByVal vmName As String,
                                              ByVal VPSProvider As Constants.VPSProvider) As Boolean
        Dim retVal As Boolean = False
        ' TrimEnd strips every trailing backslash before one is added back, so "D:\vm" and
        ' "D:\vm\\" both become "D:\vm\".
        Dim FLoppyPath As String = acct.OnDiskVHDFolderName.TrimEnd("\"c) + "\"
        'Create network config files
        Dim FIPDataList As Generic.List(Of NetshIPData) = New Generic.List(Of NetshIPData)
        Dim DNSDataList As Generic.List(Of NetshDNSData) = New Generic.List(Of NetshDNSData)

        Dim ipdata As New NetshIPData
        Dim dnsdata As New NetshDNSData
        Dim FloppyErr As String

        ' The MAC address is filled in only for providers other than HyperV. For HyperV,
        ' ipdata.MAC is never set here.
        If VPSProv._ProviderId <> Constants.VPSProvider.HyperV Then
            Dim MacAdressDictionary As List(Of String) = VPSProv.GetVMNICMacAddresses(VMId, vmName, NICId)
            ' Each entry is read as "nicid|mac". The NIC id is matched without regard to case, and
            ' the first match wins. If no entry matches, MAC stays unset and the method carries
            ' on.
            For Each nicList In MacAdressDictionary
                If NICId.ToLower = nicList.Split("|"c)(0).ToLower Then
                    ipdata.MAC = FormatMAC(nicList.Split("|"c)(1))
                    Exit For
                End If
            Next
        End If

        ipdata.Gateway = Gateway
        ipdata.SubnetMask = Subnet
        ipdata.ConnectionName = NICId

        ' AddRange throws on Nothing, so DNSAddresses and IPaddresses must be arrays, though they
        ' may be empty.
        dnsdata.DNSIP.AddRange(DNSAddresses)
        ipdata.IP.AddRange(IPaddresses)

        FIPDataList.Add(ipdata)
        DNSDataList.Add(dnsdata)
        'replace floppy with new values
        Try
            ' Eject and delete failures are swallowed, so a VM with no floppy attached, or a
            ' folder with no old Floppy.vfd, still gets the new file.
            VPSProv.EjectFloppy(acct.VMID)
        Catch exFloppyEject As Exception
            'do nothing
        End Try

        Dim FloppyFile As String = FLoppyPath + "Floppy.vfd"
        Try
            VPSProv.DeleteFile(FloppyFile)
        Catch exFloppyDelete As Exception
            'do nothing
        End Try
        ' The result is read as "flag|detail". CBool turns the first part into the success flag,
        ' so "True|..." passes, while "False|some reason" throws with "some reason" as the detail.
        FloppyErr = VPSProv.CreateVFDFromTemplate(FIPDataList, DNSDataList, FloppyFile, False, acct.SealedImageTypeId.ToString, "")
        retVal = CBool(FloppyErr.Split("|"c)(0))
        If Not retVal Then
            Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & FloppyErr.Split("|"c)(1))
        End If

        ' The VM is attached only after the new file has been created. The old file was deleted
        ' above, so nothing stale can be attached.
        VPSProv.AttachVFDToVM(VMId, FloppyFile, vmName, VPSProvider)
        Return True
    End Function
    Public Shared Function GetClientIP() As String
        Dim ipAddress As String = HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")
        If String.IsNullOrEmpty(ipAddress) OrElse IsLocalIP(ipAddress) Then
            ipAddress = HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR")
        End If
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_X_COMING_FROM"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_X_REAL_IP"), ipAddress))
        ' HTTP_VIA is taken only when its whole value parses as an IP address. A Via value such as
        ' "1.1 proxyname" is skipped, and the chain goes on.
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress) AndAlso System.Net.IPAddress.TryParse(HttpContext.Current.Request.ServerVariables("HTTP_VIA"), Nothing), HttpContext.Current.Request.ServerVariables("HTTP_VIA"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_COMING_FROM"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED_FOR"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_FROM"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("HTTP_PROXY_CONNECTION"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("CLIENT_IP"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("FORWARDED"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("REMOTE_ADDR"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), HttpContext.Current.Request.ServerVariables("Remote_Address"), ipAddress))
        ipAddress = CStr(IIf(String.IsNullOrEmpty(ipAddress), "0.0.0.0", ipAddress))
        Dim ips As String()
        ips = ipAddress.Split(","c)(0).Trim().Split("/"c)
        ipAddress = ips(0)
        Dim ip() As String = ipAddress.Split("\"c)
        ipAddress = ip(0)
        Return ipAddress
    End Function

    ''' <summary>
    ''' Passes the address straight to Utility.IsLocalIP, so GetClientIP and any other caller share
    ''' one rule for what counts as local.
    ''' </summary>
    Public Shared Function IsLocalIP(ByVal ClientIP As String) As Boolean
        Return Utility.IsLocalIP(ClientIP)
    End Function


    ''' <summary>
    ''' Collects every non-empty value from the same variables GetClientIP reads, plus
    ''' UserHostAddress, in a fixed order, with X-Forwarded-For first. Values are not split or
    ''' parsed, so a forwarded list such as "a, b" is one entry. Duplicates are skipped by exact,
    ''' case-sensitive text, and only UserHostAddress is lower-cased.
    ''' </summary>
    Public Shared Function GetClientIPsList() As Generic.List(Of String)
        Dim ips As New Generic.List(Of String)
        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR")) Then
            ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR"))
        End If



        If Not String.IsNullOrEmpty(HttpContext.Current.Request.UserHostAddress.ToLower) Then
            If Not ips.Contains(HttpContext.Current.Request.UserHostAddress.ToLower()) Then
                ips.Add(HttpContext.Current.Request.UserHostAddress.ToLower())
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_X_COMING_FROM")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_X_COMING_FROM")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_X_COMING_FROM"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_X_REAL_IP")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_X_REAL_IP")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_X_REAL_IP"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        ' Unlike GetClientIP, this adds HTTP_VIA whether or not it parses as an IP address.
        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_VIA")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_VIA")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_VIA"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_COMING_FROM")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_COMING_FROM")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_COMING_FROM"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED_FOR")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED_FOR")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED_FOR"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_FORWARDED"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_FROM")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_FROM")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_FROM"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("HTTP_PROXY_CONNECTION")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("HTTP_PROXY_CONNECTION")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("HTTP_PROXY_CONNECTION"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("CLIENT_IP")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("CLIENT_IP")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("CLIENT_IP"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("FORWARDED")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("FORWARDED")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("FORWARDED"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        ' REMOTE_ADDR is added only when its text differs from every entry already present, for
        ' example the lower-cased UserHostAddress.
        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("REMOTE_ADDR"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        If Not String.IsNullOrEmpty(HttpContext.Current.Request.ServerVariables("Remote_Address")) Then
            If Not ips.Contains(HttpContext.Current.Request.ServerVariables("Remote_Address")) Then
                ips.Add(HttpContext.Current.Request.ServerVariables("Remote_Address"))
                'make sure the ip isnt arleady added in the list
            End If

        End If

        Return ips
    End Function

    ''' <summary>
    ''' Replaces all items with one item per row of the first table that GetTimeZoneUTC fills, using
    ''' its Text and Value columns.
    ''' </summary>
    Public Shared Sub FillTimeZoneUTC(ByRef ddl As DropDownList)
        ddl.Items.Clear()
        Dim ds As New DataSet
        ds = SystemSettings.GetTimeZoneUTC(ds, "TimeZoneUTC")
        For Each row As DataRow In ds.Tables(0).Rows
            ddl.Items.Add(New ListItem(row("Text"), row("Value")))
        Next
    End Sub

    ''' <summary>
    ''' Lists owners without filtering them by reseller type.
    ''' </summary>
    Public Shared Sub FillOwners(ByRef ddl_Owner As DropDownList, ByVal CompanyId As String, ByVal OwnerOption As Object, Optional AddAllption As Boolean = True)
        FillOwnersDDL(ddl_Owner, CompanyId, OwnerOption, AddAllption, ExcludeComissionBasedResellers:=False)
    End Sub

    ''' <summary>
    ''' Lists only the owner rows whose ResellerType is true. Every other row is skipped before any
    ''' item is built.
    ''' </summary>
    Public Shared Sub FillOwnersWithoutComissionBasedResellers(ByRef ddl_Owner As DropDownList, ByVal CompanyId As String, ByVal OwnerOption As Object, Optional AddAllption As Boolean = True)
        FillOwnersDDL(ddl_Owner, CompanyId, OwnerOption, AddAllption, ExcludeComissionBasedResellers:=True)
    End Sub

    ''' <summary>
    ''' For CompanyId "1", every owner is listed. Company 1's own row is held back and inserted at
    ''' the top after the loop, and a "-1" select-company entry comes first when AddAllption is set.
    ''' For any other company, only its own row is added. The selection is then set, overridden by
    ''' OwnerOption, and finally forced and locked for sub-reseller employees.
    ''' </summary>
    Private Shared Sub FillOwnersDDL(ByRef ddl_Owner As DropDownList, ByVal CompanyId As String, ByVal OwnerOption As Object, ByVal AddAllption As Boolean, ByVal ExcludeComissionBasedResellers As Boolean)
        ddl_Owner.Items.Clear()
        If CompanyId = "1" And AddAllption = True Then
            Dim liAdmin As New ListItem
            liAdmin.Text = Resources.Content.SelectCompanyName
            liAdmin.Value = "-1"
            ddl_Owner.Items.Add(liAdmin)
        End If


        Dim drOwner As SqlClient.SqlDataReader
        Try
            drOwner = SystemSettings.GetOwners()
            Dim liCustomer As New ListItem
            Dim liOwner As ListItem
            While drOwner.Read
                If ExcludeComissionBasedResellers Then
                    If Not CBool(drOwner("ResellerType")) Then
                        Continue While
                    End If
                End If

                liOwner = New ListItem
                If CompanyId = "1" Then
                    ' Company 1's own row is kept in liCustomer rather than added, so the loop's
                    ' order does not decide where it appears.
                    If drOwner("CompanyID") = "1" Then
                        liCustomer.Text = drOwner("CompanyName") & " [" & drOwner("FirstName") & " " & drOwner("LastName") & "]"
                        liCustomer.Value = drOwner("CompanyID")
                    Else
                        liOwner.Text = drOwner("CompanyName") & " [" & drOwner("FirstName") & " " & drOwner("LastName") & "]"
                        liOwner.Value = drOwner("CompanyID")
                        ddl_Owner.Items.Add(liOwner)
                    End If

                ElseIf CompanyId = drOwner("CompanyID") Then
                    liOwner.Text = drOwner("CompanyName") & " [" & drOwner("FirstName") & " " & drOwner("LastName") & "]"
                    liOwner.Value = drOwner("CompanyID")
                    ddl_Owner.Items.Add(liOwner)
                    ' A non-admin company has exactly one row in the list, so reading stops at the
                    ' first match.
                    Exit While
                End If
            End While
            drOwner.Close()

            If CompanyId = "1" Then
                ' Insert at index 0 puts company 1's own row above the "-1" entry added before the
                ' loop.
                ddl_Owner.Items.Insert(0, liCustomer)
                ddl_Owner.ClearSelection()
                If OwnerOption IsNot Nothing Then
                    Try
                        ' An OwnerOption value of "0" selects the "-1" entry. A value that is not
                        ' in the list makes SelectedValue throw, and that is ignored here, which
                        ' leaves nothing selected.
                        ddl_Owner.SelectedValue = IIf(OwnerOption.Value = "0", "-1", OwnerOption.Value)
                    Catch ex As Exception
                    End Try
                Else
                    ddl_Owner.SelectedValue = 1
                End If

            Else
                ddl_Owner.ClearSelection()
                ' Here a failed selection is not caught locally, so the outer handler rethrows it
                ' after the reader is closed.
                ddl_Owner.SelectedValue = CompanyId
            End If
            ' This runs for every company, not only "1", so a given OwnerOption overrides the
            ' selection made above. Failures are ignored.
            Try
                If OwnerOption IsNot Nothing Then
                    ddl_Owner.ClearSelection()
                    ddl_Owner.SelectedValue = IIf(OwnerOption.Value = "0", "-1", OwnerOption.Value)
                End If
            Catch ex As Exception
            End Try
            ' Runs last so that it wins over OwnerOption. A sub-reseller employee, read from the
            ' session's EmployeeId, always sees their own company, and cannot change it.
            If SystemSettings.IsSubResellerEmployee(HttpContext.Current.Session("EmployeeId")) Then
                ddl_Owner.ClearSelection()
                ddl_Owner.SelectedValue = CompanyId
                ddl_Owner.Enabled = False
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Closes the reader when an exception is rethrown partway through the loop. On success
            ' it has already been closed.
            If drOwner IsNot Nothing Then
                If drOwner.IsClosed = False Then
                    drOwner.Close()
                End If
                drOwner = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Finds the grid row that holds a control raising a command. It checks the naming container
    ''' first, then the ancestors two, three and four levels up, and takes the first that is a
    ''' GridViewRow. If none matches, it returns Nothing.
    ''' </summary>
    Public Shared Function GetCommandRow(ByVal CommandSource As Control) As GridViewRow
        Dim cmdrow As GridViewRow
        If TypeOf CommandSource.NamingContainer Is GridViewRow Then
            cmdrow = CType(CommandSource.NamingContainer, GridViewRow)
        ElseIf TypeOf CommandSource.Parent.Parent Is GridViewRow Then
            cmdrow = CType(CommandSource.Parent.Parent, GridViewRow)
        ElseIf TypeOf CommandSource.Parent.Parent.Parent Is GridViewRow Then
            cmdrow = CType(CommandSource.Parent.Parent.Parent, GridViewRow)
        ElseIf TypeOf CommandSource.Parent.Parent.Parent.Parent Is GridViewRow Then
            cmdrow = CType(CommandSource.Parent.Parent.Parent.Parent, GridViewRow)
        End If
        Return cmdrow
    End Function


    ''' <summary>
    ''' Returns True when the NIC is removed, and also when the provider reports that no such
    ''' adapter exists. This means removing a NIC that is already gone still succeeds. Any other
    ''' error is rethrown as a new Exception that carries only the message.
    ''' </summary>
    Public Shared Function RemoveNIC(ByVal VMName As String, ByVal NicName As String, ByVal VPSProv As VPSProvisioning, ByVal acct As VPSAccount) As Boolean

        Try
            VPSProv.RemoveNICFromVM(VMName, NicName)
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no network adapter was found") = False Then
                Throw New Exception(ex.Message)
            End If
        End Try
        Return True
    End Function



    ''' <summary>
    ''' Removes the NIC first, and errors from that step are not caught here, unlike RemoveNIC. It
    ''' then deletes the floppy and rebuilds it from IPDataList and IPDNSList alone, so the new file
    ''' holds only what these lists carry. It attaches by acct.VMID with VPSProv's own provider id,
    ''' and returns True or throws.
    ''' </summary>
    Public Shared Function RemoveNICFromLinux(ByVal VMName As String, ByVal NicName As String, ByVal VPSProv As VPSProvisioning, ByVal acct As VPSAccount, ByVal IPDataList As Generic.List(Of NetshIPData), ByVal IPDNSList As Generic.List(Of NetshDNSData)) As Boolean
        VPSProv.RemoveNICFromVM(VMName, NicName)
        Dim retVal As Boolean = False
        Dim FLoppyPath As String = acct.OnDiskVHDFolderName.TrimEnd("\"c) + "\"


        'replace floppy with new values
        Try
            VPSProv.EjectFloppy(acct.VMID)
        Catch exFloppyEject As Exception
            'do nothing
        End Try

        Dim FloppyFile As String = FLoppyPath + "Floppy.vfd"
        Try
            VPSProv.DeleteFile(FloppyFile)
        Catch exFloppyDelete As Exception
            'do nothing
        End Try
        ' Unlike ConfigureVMNetwork, this passes True as the fourth argument and "2" as the image
        ' type, rather than the account's SealedImageTypeId.
        Dim FloppyErr As String = VPSProv.CreateVFDFromTemplate(IPDataList, IPDNSList, FloppyFile, True, "2", "")
        retVal = CBool(FloppyErr.Split("|"c)(0))
        If Not retVal Then
            Throw New Exception("Error configuring network settings on the virtual machine.  Detail: " & FloppyErr.Split("|"c)(1))
        End If

        VPSProv.AttachVFDToVM(acct.VMID, FloppyFile, VMName, VPSProv._ProviderId)
        Return True
    End Function
End Class
