Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Hosted organisations: the organisational units (HB_tblHostedOrganizations) the panel makes for its
    ''' customers in its hosted Active Directory domains (HB_tblADDomains), as the hosted-OU pages and web
    ''' methods list and change them.
    ''' </summary>
    Partial Public Class ActiveDirectory

#Region "Hosted organisations"

        ''' <summary>
        ''' The columns every hosted-organisation query returns: the unit (OULDAPURL its path, UPNSuffix its users'
        ''' logon domain), its hosted domain (ADDomainName,
        ''' DomainNETBIOS), its customer (CustomerID, CompanyId, CustomerName, CustomerCompanyName) and the
        ''' number of its directory users (UserCount).
        ''' </summary>
        Private Const HostedOrgSelect As String =
            "SELECT o.HostedOrgId, o.CustomerId AS CustomerID, o.SubscriptionId, o.PlanId, o.ServiceTypeId, o.ADDomainId, " &
            "o.OrganizationName, o.OUInternalName, o.UPNSuffix, o.OULDAPURL, o.OnPremisesOUName, o.CreatedDate, " &
            "d.DomainName AS ADDomainName, d.DomainNETBIOS, c.CompanyId, " &
            "c.FirstName + N' ' + c.LastName AS CustomerName, c.CompanyName AS CustomerCompanyName, " &
            "(SELECT COUNT(*) FROM HB_tblADUsers u WHERE u.HostedOrgId = o.HostedOrgId) AS UserCount " &
            "FROM HB_tblHostedOrganizations o " &
            "INNER JOIN HB_tblADDomains d ON d.ADDomainId = o.ADDomainId " &
            "INNER JOIN HB_tblCustomers c ON c.CustomerId = o.CustomerId "

        ''' <summary>
        ''' A hosted organisation (see HostedOrgSelect for the columns). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetHostedOrg(ByVal HostedOrgId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, HostedOrgSelect & "WHERE o.HostedOrgId = @HostedOrgId",
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)))
        End Function

        ''' <summary>
        ''' The customer's hosted organisation of that name (compared without regard to case; see
        ''' HostedOrgSelect for the columns). No row when the customer has none of that name.
        ''' </summary>
        Public Shared Function GetHostedOrg(ByVal OrganizationName As String, ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, HostedOrgSelect & "WHERE o.CustomerId = @CustomerId AND LOWER(o.OrganizationName) = LOWER(@OrganizationName)",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@OrganizationName", If(OrganizationName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The hosted organisations of a customer, by name. PlanId and ServiceTypeId narrow the list when
        ''' above 0.
        ''' </summary>
        Public Shared Function GetHostedOrgs(ByVal CustomerId As Integer, ByVal PlanId As Integer, ByVal ServiceTypeId As Integer) As DataTable
            Return General.FillTable(Nothing, "HostedOrganizations", HostedOrgSelect &
                "WHERE o.CustomerId = @CustomerId AND (@PlanId <= 0 OR o.PlanId = @PlanId) " &
                "AND (@ServiceTypeId <= 0 OR o.ServiceTypeId = @ServiceTypeId) ORDER BY o.OrganizationName, o.HostedOrgId",
                General.Param("@CustomerId", CustomerId), General.Param("@PlanId", PlanId),
                General.Param("@ServiceTypeId", ServiceTypeId))
        End Function

        ''' <summary>
        ''' The hosted organisations of a company's customers matching the filters, by name. Each text filter
        ''' matches part of the value and is left out when blank; CustomerId narrows the list when above 0.
        ''' </summary>
        Public Shared Function SearchHostedOrgs(ByVal OrgName As String, ByVal CustomerId As Integer, ByVal CompanyId As Integer,
                                                ByVal CustomerName As String, ByVal CustomerCompanyName As String,
                                                ByVal DomainName As String) As DataTable
            Return General.FillTable(Nothing, "HostedOrganizations", HostedOrgSelect &
                "WHERE c.CompanyId = @CompanyId AND (@CustomerId <= 0 OR o.CustomerId = @CustomerId) " &
                "AND o.OrganizationName LIKE N'%' + @OrgName + N'%' " &
                "AND (c.FirstName + N' ' + c.LastName) LIKE N'%' + @CustomerName + N'%' " &
                "AND c.CompanyName LIKE N'%' + @CustomerCompanyName + N'%' " &
                "AND o.UPNSuffix LIKE N'%' + @DomainName + N'%' ORDER BY o.OrganizationName, o.HostedOrgId",
                General.Param("@CompanyId", CompanyId), General.Param("@CustomerId", CustomerId),
                General.Param("@OrgName", If(OrgName, String.Empty).Trim()),
                General.Param("@CustomerName", If(CustomerName, String.Empty).Trim()),
                General.Param("@CustomerCompanyName", If(CustomerCompanyName, String.Empty).Trim()),
                General.Param("@DomainName", If(DomainName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The first hosted domain (the one new units go in when none is named), or 0 when there is none.
        ''' </summary>
        Public Shared Function GetFirstADDomainId(ByVal Cmd As SqlCommand) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd, "SELECT TOP 1 ADDomainId FROM HB_tblADDomains ORDER BY ADDomainId"))
        End Function

        ''' <summary>
        ''' The accepted domains of the Exchange organisations of a hosted organisation, by name.
        ''' </summary>
        Public Shared Function GetHostedOrgAcceptedDomains(ByVal HostedOrgId As Integer) As List(Of String)
            Dim result As New List(Of String)
            For Each row As DataRow In General.FillTable(Nothing, "Domains",
                    "SELECT d.DomainName FROM HB_tblExchangeDomains d INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = d.OrganizationId " &
                    "WHERE o.HostedOrgId = @HostedOrgId ORDER BY d.DomainName", General.Param("@HostedOrgId", HostedOrgId)).Rows
                result.Add(row("DomainName").ToString())
            Next
            Return result
        End Function

        ''' <summary>
        ''' True when a hosted domain already has an organisational unit of that internal name.
        ''' </summary>
        Public Shared Function HostedOrgNameExists(ByVal Cmd As SqlCommand, ByVal ADDomainId As Integer, ByVal OUInternalName As String) As Boolean
            Return CInt(General.ExecuteScalar(Cmd,
                "SELECT COUNT(*) FROM HB_tblHostedOrganizations WHERE ADDomainId = @ADDomainId AND OUInternalName = @OUInternalName",
                General.Param("@ADDomainId", ADDomainId), General.Param("@OUInternalName", OUInternalName))) > 0
        End Function

        ''' <summary>
        ''' Records a new hosted organisation and returns its HostedOrgId.
        ''' </summary>
        Public Shared Function InsertHostedOrg(ByVal Cmd As SqlCommand, ByVal CustomerId As Integer, ByVal CompanyId As Integer, ByVal SubscriptionId As Integer,
                                               ByVal PlanId As Integer, ByVal ServiceTypeId As Integer, ByVal ADDomainId As Integer,
                                               ByVal OrganizationName As String, ByVal OUInternalName As String,
                                               ByVal UPNSuffix As String, ByVal OULDAPURL As String) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblHostedOrganizations (CustomerId, CompanyId, SubscriptionId, PlanId, ServiceTypeId, ADDomainId, OrganizationName, " &
                "OUInternalName, UPNSuffix, OULDAPURL) VALUES (@CustomerId, @CompanyId, @SubscriptionId, @PlanId, @ServiceTypeId, @ADDomainId, " &
                "@OrganizationName, @OUInternalName, @UPNSuffix, @OULDAPURL)",
                General.Param("@CustomerId", CustomerId), General.Param("@CompanyId", CompanyId), General.Param("@SubscriptionId", SubscriptionId),
                General.Param("@PlanId", PlanId), General.Param("@ServiceTypeId", ServiceTypeId),
                General.Param("@ADDomainId", ADDomainId), General.Param("@OrganizationName", OrganizationName),
                General.Param("@OUInternalName", OUInternalName), General.Param("@UPNSuffix", UPNSuffix),
                General.Param("@OULDAPURL", OULDAPURL))
        End Function

        ''' <summary>
        ''' Changes a hosted organisation's display name and its users' logon domain (UPN suffix). Returns the rows changed.
        ''' </summary>
        Public Shared Function UpdateHostedOrg(ByVal Cmd As SqlCommand, ByVal HostedOrgId As Integer, ByVal OrganizationName As String, ByVal UPNSuffix As String) As Integer
            Return General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblHostedOrganizations SET OrganizationName = @OrganizationName, UPNSuffix = @UPNSuffix WHERE HostedOrgId = @HostedOrgId",
                General.Param("@OrganizationName", OrganizationName), General.Param("@UPNSuffix", UPNSuffix),
                General.Param("@HostedOrgId", HostedOrgId))
        End Function

        ''' <summary>
        ''' What still lives in a hosted organisation: its directory users and Exchange organisations.
        ''' </summary>
        Public Shared Function CountHostedOrgContents(ByVal Cmd As SqlCommand, ByVal HostedOrgId As Integer) As Integer
            Return CInt(General.ExecuteScalar(Cmd,
                "SELECT (SELECT COUNT(*) FROM HB_tblADUsers WHERE HostedOrgId = @HostedOrgId) + " &
                "(SELECT COUNT(*) FROM HB_tblExchangeOrganizations WHERE HostedOrgId = @HostedOrgId)",
                General.Param("@HostedOrgId", HostedOrgId)))
        End Function

        ''' <summary>
        ''' Deletes the record of a hosted organisation.
        ''' </summary>
        Public Shared Sub DeleteHostedOrg(ByVal Cmd As SqlCommand, ByVal HostedOrgId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblHostedOrganizations WHERE HostedOrgId = @HostedOrgId",
                General.Param("@HostedOrgId", HostedOrgId))
        End Sub

#End Region

    End Class

End Namespace
