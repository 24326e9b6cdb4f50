Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class VPSHosting

#Region "WHMCS client area"

        ''' <summary>
        ''' What the WHMCS client area shows of the virtual machine of a VPS subscription (HostingId, the
        ''' subscription): VMName, Details (the text saved for WHMCS, else the machine's operating system),
        ''' ShowVMCredsInWHMCS and, for that, AdministratorUserName and AdministratorPassword (encrypted).
        ''' No row when the subscription has no virtual machine.
        ''' </summary>
        Public Shared Function GetVPSHostingDetailForWHMCS(ByVal HostingId As Integer) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT a.VMName, CASE WHEN ISNULL(w.Details, N'') = N'' THEN a.OperatingSystem ELSE w.Details END AS Details, " &
                "ISNULL(w.ShowVMCredsInWHMCS, 0) AS ShowVMCredsInWHMCS, ISNULL(w.AdministratorUserName, N'') AS AdministratorUserName, " &
                "ISNULL(w.AdministratorPassword, N'') AS AdministratorPassword " &
                "FROM HB_tblVPSAccounts a LEFT JOIN HB_tblVPSWHMCSDetails w ON w.VPSId = a.VPSId WHERE a.VPSId = @VPSId ORDER BY a.VMName",
                General.Param("@VPSId", HostingId))
        End Function

#End Region

    End Class

End Namespace
