Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ActiveDirectory

#Region "Hosted domains and their organisations"

        ''' <summary>
        ''' The installation's hosted Active Directory domains (the domain controllers the panel provisions
        ''' on), by name: ADDomainId and ADDomainName (the domain's DNS name).
        ''' </summary>
        Public Shared Function GetDCs() As DataTable
            Return General.FillTable(Nothing, "ADDomains",
                "SELECT ADDomainId, DomainName AS ADDomainName FROM HB_tblADDomains ORDER BY DomainName, ADDomainId")
        End Function

        ''' <summary>
        ''' Active Directory hosting: the hosted organisations (organisational units) of the hosted domains,
        ''' narrowed by organisation, customer and domain, where 0 means any: HostedOrgId, ADDomainId,
        ''' ADDomainName, CustomerId, CompanyId, OrganizationName, OUInternalName, OULDAPURL and UPNSuffix.
        ''' </summary>
        Public Shared Function GetADHosting(ByVal HostedOrgId As Object, ByVal CustomerId As Object, ByVal ADDomainId As Object) As DataTable
            Return General.FillTable(Nothing, "ADHosting",
                "SELECT o.HostedOrgId, o.ADDomainId, d.DomainName AS ADDomainName, o.CustomerId, o.CompanyId, o.OrganizationName, " &
                "o.OUInternalName, o.OULDAPURL, o.UPNSuffix FROM HB_tblHostedOrganizations o " &
                "INNER JOIN HB_tblADDomains d ON d.ADDomainId = o.ADDomainId " &
                "WHERE (@HostedOrgId = 0 OR o.HostedOrgId = @HostedOrgId) AND (@CustomerId = 0 OR o.CustomerId = @CustomerId) " &
                "AND (@ADDomainId = 0 OR o.ADDomainId = @ADDomainId) ORDER BY o.OrganizationName, o.HostedOrgId",
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@ADDomainId", General.ToInt(ADDomainId)))
        End Function

#End Region

    End Class

End Namespace
