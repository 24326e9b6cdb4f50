Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' Exchange organisations (HB_tblExchangeOrganizations) of the Exchange subscriptions and their accepted
    ''' domains (HB_tblExchangeDomains), as the panel created them on the Exchange servers.
    ''' </summary>
    Partial Public Class HMC40

#Region "Organisations"

        ''' <summary>
        ''' The columns every organisation query returns: the organisation, its subscription's customer
        ''' (CustomerId, CompanyId), its hosted organisation (OrganizationalUnit: the unit's name, OULDAPURL,
        ''' ADDomainId, UPNSuffix) and its default accepted domain (DefaultDomain, empty when none).
        ''' </summary>
        Private Const OrganizationSelect As String =
            "SELECT o.OrganizationId, o.ExchHostingId, o.HostedOrgId AS HostedOrgID, o.ServerGroupId, o.SGMemberId, o.OrganizationName, " &
            "o.CreatedDate, s.CustomerId, c.CompanyId, ISNULL(h.OUInternalName, N'') AS OrganizationalUnit, " &
            "ISNULL(h.OULDAPURL, N'') AS OULDAPURL, ISNULL(h.ADDomainId, 0) AS ADDomainId, ISNULL(h.UPNSuffix, N'') AS UPNSuffix, " &
            "ISNULL((SELECT TOP 1 d.DomainName FROM HB_tblExchangeDomains d WHERE d.OrganizationId = o.OrganizationId AND d.IsDefault = 1), N'') AS DefaultDomain " &
            "FROM HB_tblExchangeOrganizations o " &
            "INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId " &
            "INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
            "LEFT JOIN HB_tblHostedOrganizations h ON h.HostedOrgId = o.HostedOrgId "

        ''' <summary>
        ''' An Exchange organisation (see OrganizationSelect). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetOrganization(ByVal OrganizationId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing, OrganizationSelect & "WHERE o.OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)))
        End Function

        ''' <summary>
        ''' An Exchange organisation of a company's customer (see OrganizationSelect). No row when the
        ''' organisation does not exist or belongs to another company's customer.
        ''' </summary>
        Public Shared Function GetOrganizationOfCompany(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal CompanyId As Integer) As SqlDataReader
            Return General.ExecuteReader(Cmd, OrganizationSelect & "WHERE o.OrganizationId = @OrganizationId AND c.CompanyId = @CompanyId",
                General.Param("@OrganizationId", OrganizationId), General.Param("@CompanyId", CompanyId))
        End Function

        ''' <summary>
        ''' The Exchange organisations of an Exchange subscription of a company's customer, by name. Empty
        ''' when the subscription belongs to another company's customer.
        ''' </summary>
        Public Shared Function GetOrganizations(ByVal ExchHostingId As Integer, ByVal CompanyId As Integer) As DataTable
            Return General.FillTable(Nothing, "ExchangeOrganizations", OrganizationSelect &
                "WHERE o.ExchHostingId = @ExchHostingId AND c.CompanyId = @CompanyId ORDER BY o.OrganizationName, o.OrganizationId",
                General.Param("@ExchHostingId", ExchHostingId), General.Param("@CompanyId", CompanyId))
        End Function

        ''' <summary>
        ''' An Exchange subscription (package type 16) of a company's customer: Id, CustomerId, CompanyId,
        ''' SubscriptionName, IsCancelled and ProviderId (its package's provider, 0 when none).
        ''' No row when it is not an Exchange subscription of that company.
        ''' </summary>
        Public Shared Function GetExchangeHostingOfCompany(ByVal Cmd As SqlCommand, ByVal ExchHostingId As Integer, ByVal CompanyId As Integer) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT s.Id, s.CustomerId, c.CompanyId, s.SubscriptionName, s.IsCancelled, ISNULL(p.ProviderId, 0) AS ProviderId " &
                "FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "LEFT JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "WHERE s.Id = @Id AND s.PackageTypeId = @PackageTypeId AND c.CompanyId = @CompanyId",
                General.Param("@Id", ExchHostingId), General.Param("@CompanyId", CompanyId),
                General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.Exchange)))
        End Function

        ''' <summary>
        ''' True when an Exchange organisation of that name exists on any server (the names are unique).
        ''' </summary>
        Public Shared Function OrganizationNameExists(ByVal Cmd As SqlCommand, ByVal OrganizationName As String) As Boolean
            Return CInt(General.ExecuteScalar(Cmd, "SELECT COUNT(*) FROM HB_tblExchangeOrganizations WHERE OrganizationName = @OrganizationName",
                General.Param("@OrganizationName", OrganizationName))) > 0
        End Function

        ''' <summary>
        ''' Records a new Exchange organisation and returns its OrganizationId.
        ''' </summary>
        Public Shared Function InsertOrganization(ByVal Cmd As SqlCommand, ByVal ExchHostingId As Integer, ByVal HostedOrgId As Integer,
                                                  ByVal ServerGroupId As Integer, ByVal SGMemberId As Integer, ByVal OrganizationName As String) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblExchangeOrganizations (ExchHostingId, HostedOrgId, ServerGroupId, SGMemberId, OrganizationName) " &
                "VALUES (@ExchHostingId, @HostedOrgId, @ServerGroupId, @SGMemberId, @OrganizationName)",
                General.Param("@ExchHostingId", ExchHostingId), General.Param("@HostedOrgId", HostedOrgId),
                General.Param("@ServerGroupId", ServerGroupId), General.Param("@SGMemberId", SGMemberId),
                General.Param("@OrganizationName", OrganizationName))
        End Function

        ''' <summary>
        ''' The recipients an organisation still holds: mailboxes, contacts and groups.
        ''' </summary>
        Public Shared Function CountOrganizationRecipients(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer) As Integer
            Return CInt(General.ExecuteScalar(Cmd,
                "SELECT (SELECT COUNT(*) FROM HB_tblExchangeMailboxes WHERE OrganizationId = @OrganizationId) + " &
                "(SELECT COUNT(*) FROM HB_tblExchangeMailContacts WHERE OrganizationId = @OrganizationId) + " &
                "(SELECT COUNT(*) FROM HB_tblExchangeDistributionLists WHERE OrganizationId = @OrganizationId)",
                General.Param("@OrganizationId", OrganizationId)))
        End Function

        ''' <summary>
        ''' Deletes the record of an organisation with its accepted domains.
        ''' </summary>
        Public Shared Sub DeleteOrganization(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDomains WHERE OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", OrganizationId))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeOrganizations WHERE OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", OrganizationId))
        End Sub

        ''' <summary>
        ''' The active mailbox databases of the servers of an organisation's server group, by name.
        ''' </summary>
        Public Shared Function GetAvailableMailboxDatabases(ByVal OrganizationId As Integer) As DataTable
            Return General.FillTable(Nothing, "MailboxDatabases",
                "SELECT db.DatabaseId, db.DatabaseName, db.SGMemberId, m.ServerAlias FROM HB_tblExchangeMailboxDatabases db " &
                "INNER JOIN HB_tblExchangeServerGroupMembers m ON m.SGMemberId = db.SGMemberId " &
                "INNER JOIN HB_tblExchangeOrganizations o ON o.ServerGroupId = m.ServerGroupId " &
                "WHERE o.OrganizationId = @OrganizationId AND db.IsActive = 1 AND m.IsActive = 1 ORDER BY db.DatabaseName",
                General.Param("@OrganizationId", OrganizationId))
        End Function

#End Region

#Region "Accepted domains"

        ''' <summary>
        ''' The accepted domains of an organisation (DomainId, OrganizationId, DomainName, DomainType,
        ''' IsDefault, RequireTLS), the default one first.
        ''' </summary>
        Public Shared Function GetOrganizationDomains(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer) As DataTable
            Return General.FillTable(Cmd, "ExchangeDomains",
                "SELECT DomainId, OrganizationId, DomainName, DomainType, IsDefault, RequireTLS FROM HB_tblExchangeDomains " &
                "WHERE OrganizationId = @OrganizationId ORDER BY IsDefault DESC, DomainName",
                General.Param("@OrganizationId", OrganizationId))
        End Function

        ''' <summary>
        ''' The organisation that has a domain as an accepted domain, or 0 (a domain is accepted by one
        ''' organisation at most).
        ''' </summary>
        Public Shared Function GetDomainOrganizationId(ByVal Cmd As SqlCommand, ByVal DomainName As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd, "SELECT TOP 1 OrganizationId FROM HB_tblExchangeDomains WHERE DomainName = @DomainName",
                General.Param("@DomainName", If(DomainName, String.Empty).Trim())))
        End Function

        ''' <summary>
        ''' Records an accepted domain of an organisation. A default domain takes the default from the others.
        ''' </summary>
        Public Shared Sub InsertDomain(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal DomainName As String,
                                       ByVal DomainType As String, ByVal IsDefault As Boolean)
            If IsDefault Then ClearDefaultDomain(Cmd, OrganizationId)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblExchangeDomains (OrganizationId, DomainName, DomainType, IsDefault) VALUES (@OrganizationId, @DomainName, @DomainType, @IsDefault)",
                General.Param("@OrganizationId", OrganizationId), General.Param("@DomainName", DomainName),
                General.Param("@DomainType", DomainType), General.Param("@IsDefault", IsDefault))
        End Sub

        ''' <summary>
        ''' Makes one accepted domain of an organisation its default. Returns False when the organisation has
        ''' no such domain.
        ''' </summary>
        Public Shared Function SetDefaultDomain(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal DomainName As String) As Boolean
            If GetDomainOrganizationId(Cmd, DomainName) <> OrganizationId Then Return False
            ClearDefaultDomain(Cmd, OrganizationId)
            Return General.ExecuteNonQuery(Cmd, "UPDATE HB_tblExchangeDomains SET IsDefault = 1 WHERE OrganizationId = @OrganizationId AND DomainName = @DomainName",
                General.Param("@OrganizationId", OrganizationId), General.Param("@DomainName", DomainName)) > 0
        End Function

        Private Shared Sub ClearDefaultDomain(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblExchangeDomains SET IsDefault = 0 WHERE OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", OrganizationId))
        End Sub

        ''' <summary>
        ''' Changes the type (Authoritative, InternalRelay, ExternalRelay) and the TLS requirement of an
        ''' accepted domain. Returns the rows changed.
        ''' </summary>
        Public Shared Function UpdateDomainType(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal DomainName As String,
                                                ByVal DomainType As String, ByVal RequireTLS As Boolean) As Integer
            Return General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblExchangeDomains SET DomainType = @DomainType, RequireTLS = @RequireTLS WHERE OrganizationId = @OrganizationId AND DomainName = @DomainName",
                General.Param("@DomainType", DomainType), General.Param("@RequireTLS", RequireTLS),
                General.Param("@OrganizationId", OrganizationId), General.Param("@DomainName", DomainName))
        End Function

        ''' <summary>
        ''' Deletes an accepted domain of an organisation.
        ''' </summary>
        Public Shared Sub DeleteDomain(ByVal Cmd As SqlCommand, ByVal OrganizationId As Integer, ByVal DomainName As String)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblExchangeDomains WHERE OrganizationId = @OrganizationId AND DomainName = @DomainName",
                General.Param("@OrganizationId", OrganizationId), General.Param("@DomainName", DomainName))
        End Sub

#End Region

    End Class

End Namespace
