Imports RendaVik.TalriRel.BusinessObjects

Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' The settings a guest applies to itself, written as the script the guest runs: a batch file for a
    ''' Windows guest (netsh, net user, slmgr, reg), a shell script for a Linux guest (chpasswd, hostnamectl,
    ''' netplan). VPSProvisioning puts the script on the machine's floppy image or copies it into the guest.
    ''' </summary>
    ''' <remarks>
    ''' Each setting is written only when given: an empty password, host name, licence key or port, no adapter
    ''' data and ExpandDisk False leave that part of the guest as it is.
    ''' </remarks>
    Friend NotInheritable Class GuestConfiguration

        ''' <summary>
        ''' SealedImageTypeId of a Linux guest image; every other type is a Windows guest.
        ''' </summary>
        Friend Const LinuxImageType As String = "2"

        ''' <summary>
        ''' The settings to write; Adapters and DNS are paired by position.
        ''' </summary>
        Friend Adapters As New List(Of NetshIPData)
        Friend DNS As New List(Of NetshDNSData)
        ''' <summary>True when the adapters are new to the guest: a Windows guest first gives the newest
        ''' adapter that still has its default name ("Ethernet…") the connection name.</summary>
        Friend NewAdapter As Boolean
        Friend Password As String = String.Empty
        ''' <summary>The account whose password is set ("" : Administrator on Windows, root on Linux).</summary>
        Friend DefaultUser As String = String.Empty
        Friend HostName As String = String.Empty
        Friend LicenseKey As String = String.Empty
        ''' <summary>The remote-desktop port on Windows, the SSH port on Linux; "" or "0" leaves it.</summary>
        Friend RemotePort As String = String.Empty
        ''' <summary>Grow the system partition to the size of its disk.</summary>
        Friend ExpandDisk As Boolean
        ''' <summary>The guest file the script's output is appended to ("" : a log beside the script).</summary>
        Friend LogFile As String = String.Empty
        ''' <summary>A netplan file already copied into a Linux guest, to install and apply.</summary>
        Friend NetworkFileInGuest As String = String.Empty

        ''' <summary>
        ''' Settings with the network data of the adapters (either list may be Nothing).
        ''' </summary>
        Friend Sub New(ByVal IPData As List(Of NetshIPData), ByVal DNSData As List(Of NetshDNSData), Optional ByVal NewAdapter As Boolean = False)
            If IPData IsNot Nothing Then Adapters.AddRange(IPData)
            If DNSData IsNot Nothing Then DNS.AddRange(DNSData)
            Me.NewAdapter = NewAdapter
        End Sub

#Region "Scripts"

        ''' <summary>
        ''' The script for a guest of the given image type.
        ''' </summary>
        Friend Function Script(ByVal SealedImageTypeId As String) As String
            If If(SealedImageTypeId, String.Empty).Trim() = LinuxImageType Then Return LinuxScript()
            Return WindowsScript()
        End Function

        ''' <summary>
        ''' A batch file for a Windows guest.
        ''' </summary>
        Private Function WindowsScript() As String
            Dim s As New StringBuilder()
            s.AppendLine("@echo off")
            s.AppendLine("rem Guest settings from the control panel, written " & Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss") & " UTC.")
            s.AppendLine("set LOG=" & If(LogFile.Length > 0, Batch(LogFile), "%~dp0Config.log"))
            For i As Integer = 0 To Adapters.Count - 1
                Dim adapter As NetshIPData = Adapters(i)
                Dim name As String = Batch(adapter.ConnectionName)
                s.AppendLine("rem Network adapter " & name)
                If Not String.IsNullOrEmpty(adapter.MAC) Then
                    s.AppendLine("powershell -NoProfile -Command ""Get-NetAdapter | Where-Object MacAddress -eq '" & adapter.MAC.Replace(":", "-").ToUpperInvariant() &
                                 "' | Rename-NetAdapter -NewName '" & PowerShellQuoted(name) & "'"" >> ""%LOG%"" 2>&1")
                ElseIf NewAdapter Then
                    s.AppendLine("powershell -NoProfile -Command ""Get-NetAdapter | Where-Object Name -like 'Ethernet*' | Sort-Object ifIndex | Select-Object -Last 1 | Rename-NetAdapter -NewName '" &
                                 PowerShellQuoted(name) & "'"" >> ""%LOG%"" 2>&1")
                End If
                Dim first As Boolean = True
                For Each ip As String In adapter.IP
                    If String.IsNullOrWhiteSpace(ip) Then Continue For
                    If first Then
                        s.Append("netsh interface ipv4 set address name=""" & name & """ source=static address=" & ip.Trim() & " mask=" & Mask(adapter.SubnetMask))
                        If Not String.IsNullOrEmpty(adapter.Gateway) Then s.Append(" gateway=" & adapter.Gateway.Trim() & " gwmetric=1")
                        s.AppendLine(" >> ""%LOG%"" 2>&1")
                        first = False
                    Else
                        s.AppendLine("netsh interface ipv4 add address name=""" & name & """ address=" & ip.Trim() & " mask=" & Mask(adapter.SubnetMask) & " >> ""%LOG%"" 2>&1")
                    End If
                Next
                Dim index As Integer = 1
                For Each server As String In DNSOf(i)
                    If index = 1 Then
                        s.AppendLine("netsh interface ipv4 set dnsservers name=""" & name & """ source=static address=" & server & " register=primary >> ""%LOG%"" 2>&1")
                    Else
                        s.AppendLine("netsh interface ipv4 add dnsservers name=""" & name & """ address=" & server & " index=" & index & " >> ""%LOG%"" 2>&1")
                    End If
                    index += 1
                Next
            Next
            If Password.Length > 0 Then
                s.AppendLine("net user """ & Batch(If(DefaultUser.Length > 0, DefaultUser, "Administrator")) & """ """ & Batch(Password) & """ >> ""%LOG%"" 2>&1")
            End If
            If LicenseKey.Length > 0 Then
                s.AppendLine("cscript //nologo %windir%\system32\slmgr.vbs /ipk " & Batch(LicenseKey.Trim()) & " >> ""%LOG%"" 2>&1")
                s.AppendLine("cscript //nologo %windir%\system32\slmgr.vbs /ato >> ""%LOG%"" 2>&1")
            End If
            If HasPort() Then
                s.AppendLine("reg add ""HKLM\SYSTEM\CurrentControlSet\Control\Terminal Server\WinStations\RDP-Tcp"" /v PortNumber /t REG_DWORD /d " & CInt(RemotePort) & " /f >> ""%LOG%"" 2>&1")
                s.AppendLine("netsh advfirewall firewall add rule name=""Remote Desktop " & CInt(RemotePort) & """ dir=in action=allow protocol=TCP localport=" & CInt(RemotePort) & " >> ""%LOG%"" 2>&1")
                s.AppendLine("net stop TermService /y >> ""%LOG%"" 2>&1 & net start TermService >> ""%LOG%"" 2>&1")
            End If
            If ExpandDisk Then
                s.AppendLine("powershell -NoProfile -Command ""Resize-Partition -DriveLetter C -Size (Get-PartitionSupportedSize -DriveLetter C).SizeMax"" >> ""%LOG%"" 2>&1")
            End If
            If HostName.Length > 0 Then
                ' The new name takes effect at the restart, so it comes last.
                s.AppendLine("powershell -NoProfile -Command ""Rename-Computer -NewName '" & PowerShellQuoted(Batch(HostName.Trim())) & "' -Force"" >> ""%LOG%"" 2>&1")
                s.AppendLine("shutdown /r /t 30 /c ""Computer name changed"" >> ""%LOG%"" 2>&1")
            End If
            Return s.ToString().Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf)
        End Function

        ''' <summary>
        ''' A shell script for a Linux guest.
        ''' </summary>
        Private Function LinuxScript() As String
            Dim s As New StringBuilder()
            s.Append("#!/bin/sh" & vbLf)
            s.Append("# Guest settings from the control panel, written " & Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss") & " UTC." & vbLf)
            s.Append("LOG=" & ShellWord(If(LogFile.Length > 0, LogFile, "/var/log/talrirel-config.log")) & vbLf)
            If Adapters.Count > 0 Then
                s.Append("cat > /etc/netplan/01-NetworkSettings.yaml <<'NETPLAN'" & vbLf)
                s.Append(Netplan())
                s.Append("NETPLAN" & vbLf)
                s.Append("netplan apply >> ""$LOG"" 2>&1" & vbLf)
            End If
            If NetworkFileInGuest.Length > 0 Then
                s.Append("cp " & ShellWord(NetworkFileInGuest) & " /etc/netplan/01-NetworkSettings.yaml && netplan apply >> ""$LOG"" 2>&1" & vbLf)
            End If
            If Password.Length > 0 Then
                s.Append("echo " & ShellWord(If(DefaultUser.Length > 0, DefaultUser, "root") & ":" & Password) & " | chpasswd >> ""$LOG"" 2>&1" & vbLf)
            End If
            If HasPort() Then
                s.Append("sed -i -e 's/^#\?Port .*/Port " & CInt(RemotePort) & "/' /etc/ssh/sshd_config && systemctl restart ssh sshd >> ""$LOG"" 2>&1" & vbLf)
            End If
            If ExpandDisk Then
                s.Append("ROOTDEV=$(findmnt -n -o SOURCE /); DISK=/dev/$(lsblk -n -o PKNAME ""$ROOTDEV""); PART=$(echo ""$ROOTDEV"" | grep -o '[0-9]*$')" & vbLf)
                s.Append("growpart ""$DISK"" ""$PART"" >> ""$LOG"" 2>&1; resize2fs ""$ROOTDEV"" >> ""$LOG"" 2>&1 || xfs_growfs / >> ""$LOG"" 2>&1" & vbLf)
            End If
            If HostName.Length > 0 Then
                s.Append("hostnamectl set-hostname " & ShellWord(HostName.Trim()) & " >> ""$LOG"" 2>&1" & vbLf)
            End If
            ' LicenseKey: a Linux guest has no product key to apply.
            Return s.ToString()
        End Function

        ''' <summary>
        ''' A netplan file (YAML) for the adapters: one entry per adapter, matched by MAC address when it is
        ''' known (and then given the connection name), else by the connection name as the interface name.
        ''' </summary>
        Friend Function Netplan() As String
            Dim s As New StringBuilder()
            s.Append("network:" & vbLf)
            s.Append("  version: 2" & vbLf)
            s.Append("  renderer: networkd" & vbLf)
            s.Append("  ethernets:" & vbLf)
            For i As Integer = 0 To Adapters.Count - 1
                Dim adapter As NetshIPData = Adapters(i)
                s.Append("    " & Yaml(adapter.ConnectionName) & ":" & vbLf)
                If Not String.IsNullOrEmpty(adapter.MAC) Then
                    s.Append("      match:" & vbLf)
                    s.Append("        macaddress: """ & adapter.MAC.Replace("-", ":").ToLowerInvariant() & """" & vbLf)
                    s.Append("      set-name: " & Yaml(adapter.ConnectionName) & vbLf)
                End If
                Dim addresses As List(Of String) = adapter.IP.Where(Function(ip) Not String.IsNullOrWhiteSpace(ip)).ToList()
                s.Append("      dhcp4: " & If(addresses.Count = 0, "true", "false") & vbLf)
                If addresses.Count > 0 Then
                    s.Append("      addresses:" & vbLf)
                    For Each ip As String In addresses
                        s.Append("        - " & ip.Trim() & "/" & PrefixLength(adapter.SubnetMask) & vbLf)
                    Next
                End If
                If Not String.IsNullOrEmpty(adapter.Gateway) Then
                    s.Append("      routes:" & vbLf)
                    s.Append("        - to: default" & vbLf)
                    s.Append("          via: " & adapter.Gateway.Trim() & vbLf)
                End If
                Dim servers As List(Of String) = DNSOf(i)
                If servers.Count > 0 Then
                    s.Append("      nameservers:" & vbLf)
                    s.Append("        addresses: [" & String.Join(", ", servers) & "]" & vbLf)
                End If
            Next
            Return s.ToString()
        End Function

#End Region

#Region "Helpers"

        ''' <summary>
        ''' The DNS servers paired with the adapter at an index.
        ''' </summary>
        Private Function DNSOf(ByVal Index As Integer) As List(Of String)
            If Index >= DNS.Count OrElse DNS(Index) Is Nothing Then Return New List(Of String)
            Return DNS(Index).DNSIP.Where(Function(d) Not String.IsNullOrWhiteSpace(d)).Select(Function(d) d.Trim()).ToList()
        End Function

        Private Function HasPort() As Boolean
            Dim port As Integer
            Return Integer.TryParse(If(RemotePort, String.Empty).Trim(), port) AndAlso port > 0
        End Function

        ''' <summary>
        ''' A dotted subnet mask; a prefix length ("24") is turned into one.
        ''' </summary>
        Private Shared Function Mask(ByVal SubnetMask As String) As String
            Dim text As String = If(SubnetMask, String.Empty).Trim()
            Dim bits As Integer
            If Not Integer.TryParse(text, bits) Then Return If(text.Length = 0, "255.255.255.0", text)
            Dim value As UInteger = If(bits <= 0, 0UI, If(bits >= 32, UInteger.MaxValue, UInteger.MaxValue << (32 - bits)))
            Return String.Join(".", New String() {CStr(value >> 24), CStr((value >> 16) And &HFFUI), CStr((value >> 8) And &HFFUI), CStr(value And &HFFUI)})
        End Function

        ''' <summary>
        ''' The prefix length of a dotted subnet mask (255.255.255.0 → 24); a prefix length is kept.
        ''' </summary>
        Private Shared Function PrefixLength(ByVal SubnetMask As String) As Integer
            Dim text As String = Mask(SubnetMask)
            Dim count As Integer = 0
            For Each part As String In text.Split("."c)
                Dim octet As Integer
                If Not Integer.TryParse(part, octet) Then Throw New FormatException("""" & SubnetMask & """ is not a subnet mask.")
                While octet > 0
                    count += octet And 1
                    octet >>= 1
                End While
            Next
            Return count
        End Function

        ''' <summary>
        ''' Text for a double-quoted batch argument: percent signs doubled, double quotes escaped.
        ''' </summary>
        Private Shared Function Batch(ByVal Text As String) As String
            Return If(Text, String.Empty).Replace("%", "%%").Replace("""", "\""")
        End Function

        ''' <summary>
        ''' Text inside single quotes of a PowerShell command.
        ''' </summary>
        Private Shared Function PowerShellQuoted(ByVal Text As String) As String
            Return If(Text, String.Empty).Replace("'", "''")
        End Function

        ''' <summary>
        ''' A single-quoted shell word.
        ''' </summary>
        Private Shared Function ShellWord(ByVal Text As String) As String
            Return "'" & If(Text, String.Empty).Replace("'", "'\''") & "'"
        End Function

        ''' <summary>
        ''' A YAML key or value, quoted when it is not a plain word.
        ''' </summary>
        Private Shared Function Yaml(ByVal Text As String) As String
            Dim value As String = If(Text, String.Empty)
            If value.Length > 0 AndAlso value.All(Function(c) Char.IsLetterOrDigit(c) OrElse c = "-"c OrElse c = "_"c OrElse c = "."c) Then Return value
            Return """" & value.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

#End Region

    End Class

End Namespace
