Imports System.IO
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.RemoteServer

''' <summary>
''' The panel's database and the remote agent stand-in (stubs/RemoteAgent) as Hyper-V server 5, whose files
''' (the machines' folders D:\VMs\NAME) lie under Files; a Windows image (1), a Linux image (2) and a
''' bandwidth tier (3).
''' </summary>
Public Class VpsFixture
    Inherits PanelFixture
    Implements IDisposable

    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-vps-" & Guid.NewGuid().ToString("N"))

    Public ReadOnly Property Agent As StandInProcess
    Public ReadOnly Property Host As RemoteServerClient

    ''' <summary>Where the agent writes the server's files.</summary>
    Public ReadOnly Property Files As String = _store & ".files"

    Public Sub New()
        Agent = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent"), $"--store ""{_store}.json"" --files ""{Files}""")
        Host = New RemoteServerClient($"http://127.0.0.1:{Agent.Port}/")
        Execute("SET IDENTITY_INSERT HB_tblVPSServers ON; INSERT INTO HB_tblVPSServers (VPSServerId, ServerName, ProviderId, AgentURL) " &
                "VALUES (5, N'HV1', 1, @p0); SET IDENTITY_INSERT HB_tblVPSServers OFF", $"http://127.0.0.1:{Agent.Port}/")
        Execute("SET IDENTITY_INSERT HB_tblVPSSealedImages ON; INSERT INTO HB_tblVPSSealedImages (SealedImageId, ImageName, SealedImageTypeId, CopyFileType) " &
                "VALUES (1, N'Windows Server', 1, N'1'); INSERT INTO HB_tblVPSSealedImages (SealedImageId, ImageName, SealedImageTypeId, CopyFileType) " &
                "VALUES (2, N'Ubuntu', 2, N'2'); SET IDENTITY_INSERT HB_tblVPSSealedImages OFF")
        Execute("SET IDENTITY_INSERT Hb_tblVPSVNICBandWidthTiers ON; INSERT INTO Hb_tblVPSVNICBandWidthTiers (Id, MinMbps, MaxMbps) " &
                "VALUES (3, 10, 100); SET IDENTITY_INSERT Hb_tblVPSVNICBandWidthTiers OFF")
    End Sub

    ''' <summary>A machine NAME (in the state given) on the server and its VPS, made from image 1 or 2; returns the VPS id.</summary>
    Public Function NewVps(name As String, image As Integer, Optional state As String = "Running") As Integer
        Dim vm = Host.CreateObject("vm", Nothing, New JObject(New JProperty("name", name), New JProperty("state", state)))
        Execute("INSERT INTO HB_tblVPSAccounts (VPSServerId, VMID, VMName, OnDiskVHDFolderName, OperatingSystem, SealedImageId, SealedImageTypeId) " &
                "VALUES (5, @p0, @p1, @p2, @p3, @p4, @p4)", RemoteServerClient.TextOf(CType(vm("object"), JObject), "id"), name,
                "D:\VMs\" & name & "\", If(image = 2, "Ubuntu 22.04", "Windows Server 2022"), image)
        Return CInt(Scalar("SELECT MAX(VPSId) FROM HB_tblVPSAccounts"))
    End Function

    ''' <summary>A file of the server (a path such as D:\VMs\web1\Config.bat), as text.</summary>
    Public Function ServerFile(serverPath As String) As String
        Return File.ReadAllText(Path.Combine(Files, serverPath.Replace(":", "").Replace("\"c, "/"c)))
    End Function

    ''' <summary>A file of the root folder of the floppy image at a server path (FAT12: root folder at sector 19, data from sector 33), as text.</summary>
    Public Function FloppyFile(serverPath As String, name As String) As String
        Dim image = File.ReadAllBytes(Path.Combine(Files, serverPath.Replace(":", "").Replace("\"c, "/"c)))
        Dim wanted = Encoding.ASCII.GetBytes(Path.GetFileNameWithoutExtension(name).PadRight(8) & Path.GetExtension(name).TrimStart("."c).PadRight(3))
        For entry = 19 * 512 To 33 * 512 - 32 Step 32
            If Not image.Skip(entry).Take(11).SequenceEqual(wanted) Then Continue For
            Dim content As New List(Of Byte), cluster = BitConverter.ToUInt16(image, entry + 26), left = BitConverter.ToInt32(image, entry + 28)
            While left > 0
                content.AddRange(image.Skip((33 + cluster - 2) * 512).Take(Math.Min(512, left)))
                left -= 512
                Dim pair = BitConverter.ToUInt16(image, 512 + cluster * 3 \ 2)
                cluster = If(cluster Mod 2 = 0, pair And &HFFF, pair >> 4)
            End While
            Return Encoding.UTF8.GetString(content.ToArray())
        Next
        Throw New FileNotFoundException($"{name} is not on the floppy image {serverPath}.")
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Agent.Dispose()
        File.Delete(_store & ".json")
        If Directory.Exists(Files) Then Directory.Delete(Files, True)
        MyBase.Dispose()
    End Sub
End Class
