Namespace RendaVik.TalriRel.DBCore

    Partial Public Class LoadBalancer

#Region "Server roles"

        ''' <summary>
        ''' The servers of a load-balanced installation and their roles (ServerRoleId, ServerName,
        ''' RoleName), by server; empty in a single-server installation.
        ''' </summary>
        Public Shared Function GetAllServerRole() As DataTable
            Return General.FillTable(Nothing, "ServerRoles",
                "SELECT ServerRoleId, ServerName, RoleName FROM HB_tblServerRoles ORDER BY ServerName, ServerRoleId")
        End Function

#End Region

    End Class

End Namespace
