Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ActiveDirectory

#Region "Hosted domains"

        ''' <summary>
        ''' The installation's hosted Active Directory domains (the domain controllers the panel provisions
        ''' on), by name: ADDomainId and ADDomainName (the domain's DNS name).
        ''' </summary>
        Public Shared Function GetDCs() As DataTable
            Return General.FillTable(Nothing, "ADDomains",
                "SELECT ADDomainId, DomainName AS ADDomainName FROM HB_tblADDomains ORDER BY DomainName, ADDomainId")
        End Function

#End Region

    End Class

End Namespace
