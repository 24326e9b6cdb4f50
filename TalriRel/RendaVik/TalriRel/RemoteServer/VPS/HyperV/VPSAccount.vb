Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' A VPS: the virtual machine that serves it on its VPS server, the folder that holds the machine's
    ''' disks and configuration files on that server, the image it was made from, and the state the panel
    ''' shows for it (table HB_tblVPSAccounts).
    ''' </summary>
    Public Class VPSAccount

        ''' <summary>
        ''' The state the panel shows for a VPS.
        ''' </summary>
        Public Enum VPSStateOptions
            ''' <summary>The machine is in the state last asked for.</summary>
            [On] = 1
            ''' <summary>The last request failed; VPSStateDescription says why.</summary>
            [Error] = 2
        End Enum

#Region "Properties"

        Public ReadOnly Property VPSId As Integer
        ''' <summary>The VPS server (HB_tblVPSServers) the machine runs on.</summary>
        Public ReadOnly Property VPSServerId As Integer
        ''' <summary>The machine's id on its server (a GUID on Hyper-V).</summary>
        Public ReadOnly Property VMID As String
        Public ReadOnly Property VMName As String
        ''' <summary>The machine's folder on its server (e.g. D:\VMs\web1), where its floppy image and
        ''' configuration files are written.</summary>
        Public ReadOnly Property OnDiskVHDFolderName As String
        Public ReadOnly Property OperatingSystem As String
        ''' <summary>The sealed image (HB_tblVPSSealedImages) the machine was made from.</summary>
        Public ReadOnly Property SealedImageId As Integer
        ''' <summary>The kind of guest the image holds: 2 a Linux guest, 1 (or any other) a Windows guest.</summary>
        Public ReadOnly Property SealedImageTypeId As Integer
        ''' <summary>The job of the last state change asked of the server, "" when none is being followed.</summary>
        Public Property CurrentJobInstanceId As String
        Public Property VPSState As VPSStateOptions
        Public Property VPSStateDescription As String

#End Region

        ''' <summary>
        ''' Reads a VPS by its id (digits) or by its machine's id. A VPS that does not exist throws an
        ''' exception whose message contains "No record found".
        ''' </summary>
        Public Sub New(ByVal VPSIdOrVMId As String)
            Dim key As String = If(VPSIdOrVMId, String.Empty).Trim()
            Dim id As Integer
            Dim sql As String = "SELECT VPSId, VPSServerId, VMID, VMName, OnDiskVHDFolderName, OperatingSystem, SealedImageId, SealedImageTypeId, " &
                                "CurrentJobInstanceId, VPSState, VPSStateDescription FROM HB_tblVPSAccounts WHERE "
            Dim reader As SqlDataReader
            If Integer.TryParse(key, id) Then
                reader = DBCore.General.ExecuteRequiredReader(Nothing, "VPS " & key, sql & "VPSId = @Id", DBCore.General.Param("@Id", id))
            Else
                reader = DBCore.General.ExecuteRequiredReader(Nothing, "VPS of the virtual machine " & key, sql & "VMID = @VMID", DBCore.General.Param("@VMID", key))
            End If
            Using reader
                reader.Read()
                VPSId = CInt(reader("VPSId"))
                VPSServerId = DBCore.General.ToInt(reader("VPSServerId"))
                VMID = DBCore.General.ToText(reader("VMID"))
                VMName = DBCore.General.ToText(reader("VMName"))
                OnDiskVHDFolderName = DBCore.General.ToText(reader("OnDiskVHDFolderName"))
                OperatingSystem = DBCore.General.ToText(reader("OperatingSystem"))
                SealedImageId = DBCore.General.ToInt(reader("SealedImageId"))
                SealedImageTypeId = DBCore.General.ToInt(reader("SealedImageTypeId"), 1)
                CurrentJobInstanceId = DBCore.General.ToText(reader("CurrentJobInstanceId"))
                VPSState = CType(DBCore.General.ToInt(reader("VPSState"), VPSStateOptions.On), VPSStateOptions)
                VPSStateDescription = DBCore.General.ToText(reader("VPSStateDescription"))
            End Using
        End Sub

        ''' <summary>
        ''' Writes the VPS's state and followed job back, on the caller's command (and transaction) or, with
        ''' Nothing, on a connection of its own.
        ''' </summary>
        Public Sub Commit(ByVal Cmd As SqlCommand)
            DBCore.General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblVPSAccounts SET CurrentJobInstanceId = @CurrentJobInstanceId, VPSState = @VPSState, " &
                "VPSStateDescription = @VPSStateDescription, UpdatedDate = GETDATE() WHERE VPSId = @VPSId",
                DBCore.General.Param("@CurrentJobInstanceId", If(CurrentJobInstanceId, String.Empty)),
                DBCore.General.Param("@VPSState", CInt(VPSState)),
                DBCore.General.Param("@VPSStateDescription", If(VPSStateDescription, String.Empty)),
                DBCore.General.Param("@VPSId", VPSId))
        End Sub

    End Class

End Namespace
