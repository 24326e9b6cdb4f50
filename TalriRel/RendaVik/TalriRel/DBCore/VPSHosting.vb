Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' VPS (Hyper-V / VMware guest) subscriptions and the network adapters of their virtual machines.
    ''' </summary>
    Partial Public Class VPSHosting

        ''' <summary>
        ''' The state of a VPS (Hyper-V / VMware guest) subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetVPSHosting_AdvancedStatus(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

#Region "Network adapters"

        ''' <summary>
        ''' Records a network adapter added to a VPS (HB_tblVPSAccountsNICSettings): its name (NICId),
        ''' VLAN, virtual switch, the caller's NIC type flag, its DNS servers and IP addresses (each a
        ''' comma-separated list), subnet mask, gateway, MAC address and bandwidth tier (0: none). A
        ''' row already recorded for the same VPS and adapter name is replaced. With Cmd the row is
        ''' written on the caller's connection and transaction.
        ''' </summary>
        Public Shared Sub CSP_VPS_HB_tblVPSAccountsNICSettings_Insert(ByVal Cmd As SqlCommand, ByVal VPSId As Object, ByVal NICId As String,
                                                                      ByVal VLanId As String, ByVal SwitchName As String, ByVal NICType As Boolean,
                                                                      ByVal DNSAddresses As String, ByVal IPAddresses As String,
                                                                      ByVal SubnetMask As String, ByVal Gateway As String,
                                                                      ByVal MACAddress As Object, ByVal BandwidthTierId As Integer)
            Dim id As Integer = General.ToInt(VPSId)
            Dim nic As String = If(NICId, String.Empty).Trim()
            General.ExecuteNonQuery(Cmd,
                "DELETE FROM HB_tblVPSAccountsNICSettings WHERE VPSId = @VPSId AND NICId = @NICId",
                General.Param("@VPSId", id),
                General.Param("@NICId", nic))
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblVPSAccountsNICSettings (VPSId, NICId, VLanId, SwitchName, NICType, DNSAddresses, IPAddresses, " &
                "SubnetMask, Gateway, MACAddress, BandwidthTierId, CreatedDate) " &
                "VALUES (@VPSId, @NICId, @VLanId, @SwitchName, @NICType, @DNSAddresses, @IPAddresses, " &
                "@SubnetMask, @Gateway, @MACAddress, @BandwidthTierId, GETDATE())",
                General.Param("@VPSId", id),
                General.Param("@NICId", nic),
                General.Param("@VLanId", If(VLanId, String.Empty).Trim()),
                General.Param("@SwitchName", If(SwitchName, String.Empty)),
                General.Param("@NICType", NICType),
                General.Param("@DNSAddresses", If(DNSAddresses, String.Empty)),
                General.Param("@IPAddresses", If(IPAddresses, String.Empty)),
                General.Param("@SubnetMask", If(SubnetMask, String.Empty)),
                General.Param("@Gateway", If(Gateway, String.Empty)),
                General.Param("@MACAddress", General.ToText(MACAddress)),
                General.Param("@BandwidthTierId", BandwidthTierId))
        End Sub

        ''' <summary>
        ''' Stores the host's id of a VPS network adapter (its port) and the id the adapter was created
        ''' with (VMBackupId) on the adapter's recorded settings. Throws "No record found" when the
        ''' adapter is not recorded.
        ''' </summary>
        Public Shared Sub CSP_VPS_HB_tblVPSAccountsNICSettings_UpdatePortNetwork(ByVal NICId As String, ByVal VPSId As Object,
                                                                                 ByVal PortId As Object, ByVal VMBackupId As String)
            Dim changed As Integer = General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblVPSAccountsNICSettings SET PortId = @PortId, VMBackupId = @VMBackupId, UpdatedDate = GETDATE() " &
                "WHERE VPSId = @VPSId AND NICId = @NICId",
                General.Param("@PortId", General.ToText(PortId)),
                General.Param("@VMBackupId", If(VMBackupId, String.Empty)),
                General.Param("@VPSId", General.ToInt(VPSId)),
                General.Param("@NICId", If(NICId, String.Empty).Trim()))
            If changed = 0 Then
                Throw New DataException("No record found: network adapter " & NICId & " of VPS " & General.ToText(VPSId) & ".")
            End If
        End Sub

#End Region

    End Class

End Namespace
