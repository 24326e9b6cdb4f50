Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class ActiveDirectory

#Region "AD Sync agent"

        ''' <summary>
        ''' True when the AD Sync utility of ClientVersion works with the panel of PanelVersion: both are
        ''' version numbers (8.5.1520) with the same major and minor version.
        ''' </summary>
        Public Shared Function ADSyncVersionCompatible(ByVal ClientVersion As String, ByVal PanelVersion As Object) As Boolean
            Dim client As Version = Nothing
            Dim panel As Version = Nothing
            If Not Version.TryParse(If(ClientVersion, String.Empty).Trim(), client) Then Return False
            If Not Version.TryParse(General.ToText(PanelVersion).Trim(), panel) Then Return False
            Return client.Major = panel.Major AndAlso client.Minor = panel.Minor
        End Function

        ''' <summary>
        ''' Binds to the hosted directory of the domain as the user at UserLDAPURL: Login is the user's logon
        ''' name (UPN), or DomainNETBIOS\samAccountName. The directory's user when the login and password are
        ''' its own, else Nothing. An unreachable directory throws RemoteServer.RemoteServerException.
        ''' </summary>
        Public Shared Function AuthenticateADUser(ByVal ADDomainId As String, ByVal DomainNETBIOS As Object, ByVal Login As String,
                                                  ByVal Password As String, ByVal UserLDAPURL As String) As RemoteServer.ActiveDirectory.DirectoryObject
            Dim name As String = If(Login, String.Empty).Trim()
            Dim slash As Integer = name.IndexOf("\"c)
            If slash >= 0 AndAlso Not String.Equals(name.Substring(0, slash), General.ToText(DomainNETBIOS), StringComparison.OrdinalIgnoreCase) Then
                Return Nothing
            End If
            Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(New Exchange2007.Standalone.ADDomain(ADDomainId))
            Return directory.Bind(UserLDAPURL, name.Substring(slash + 1), Password, slash >= 0)
        End Function

        ''' <summary>
        ''' The hosted user (HB_tblADUsers row) uploaded from the on-premises user with this SID into the
        ''' hosted organisation whose unit is OUInternalName. No row when there is none.
        ''' </summary>
        Public Shared Function GetADUserByOnPremisesUserSID(ByVal OnPremisesUserSID As String, ByVal OUInternalName As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 u.* FROM HB_tblADUsers u INNER JOIN HB_tblHostedOrganizations o ON o.HostedOrgId = u.HostedOrgId " &
                "WHERE u.OnPremisesUserSID = @OnPremisesUserSID AND u.OnPremisesUserSID <> N'' AND o.OUInternalName = @OUInternalName ORDER BY u.ADUserId",
                General.Param("@OnPremisesUserSID", If(OnPremisesUserSID, String.Empty).Trim()),
                General.Param("@OUInternalName", If(OUInternalName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' Records the on-premises users now uploaded into the hosted organisation whose unit is
        ''' OUInternalName: ClientOUName becomes the organisation's on-premises unit, and its hosted users
        ''' whose on-premises SID is not in OnPremisesUserSIDs stop being linked to an on-premises user. With
        ''' OnPremisesUserSIDs Nothing only the unit is recorded. An unknown organisation throws
        ''' "No record found".
        ''' </summary>
        Public Shared Sub SetOnPremisesUserSIDs(ByVal OUInternalName As String, ByVal OnPremisesUserSIDs() As String, ByVal ClientOUName As String)
            Dim org As Object = General.ExecuteScalar(Nothing,
                "SELECT HostedOrgId FROM HB_tblHostedOrganizations WHERE OUInternalName = @OUInternalName",
                General.Param("@OUInternalName", If(OUInternalName, String.Empty).Trim()))
            If org Is Nothing Then Throw New DataException("No record found: hosted organisation " & OUInternalName & ".")
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblHostedOrganizations SET OnPremisesOUName = @OnPremisesOUName WHERE HostedOrgId = @HostedOrgId",
                General.Param("@OnPremisesOUName", If(ClientOUName, String.Empty).Trim()),
                General.Param("@HostedOrgId", CInt(org)))
            If OnPremisesUserSIDs Is Nothing Then Return

            Dim parameters As New List(Of SqlParameter) From {General.Param("@HostedOrgId", CInt(org))}
            Dim names As New List(Of String)
            For Each sid As String In OnPremisesUserSIDs
                If String.IsNullOrWhiteSpace(sid) Then Continue For
                names.Add("@Sid" & names.Count)
                parameters.Add(General.Param(names(names.Count - 1), sid.Trim()))
            Next
            Dim keep As String = If(names.Count = 0, String.Empty, " AND OnPremisesUserSID NOT IN (" & String.Join(", ", names) & ")")
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblADUsers SET OnPremisesUserSID = N'' WHERE HostedOrgId = @HostedOrgId AND OnPremisesUserSID <> N''" & keep,
                parameters.ToArray())
        End Sub

#End Region

#Region "Hosted organisations"

        ''' <summary>
        ''' The customer's hosted organisations, by name: HostedOrgId, ADDomainId, CompanyId,
        ''' OrganizationName, OUInternalName, OULDAPURL, UPNSuffix and OnPremisesOUName.
        ''' </summary>
        Public Shared Function GetHostedOrgsOfCustomer(ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT HostedOrgId, ADDomainId, CompanyId, OrganizationName, OUInternalName, OULDAPURL, UPNSuffix, OnPremisesOUName " &
                "FROM HB_tblHostedOrganizations WHERE CustomerId = @CustomerId ORDER BY OrganizationName, HostedOrgId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
        End Function

        ''' <summary>
        ''' The customer's hosted organisation whose unit is OUInternalName, with the columns of
        ''' <see cref="GetHostedOrgsOfCustomer"/>. Throws "No record found" when the customer (of the
        ''' company, when CompanyId is not Nothing) has no such organisation.
        ''' </summary>
        Public Shared Function GetHostedOrgOfCustomer(ByVal OUInternalName As String, ByVal CustomerId As Object, ByVal CompanyId As Object) As SqlDataReader
            Dim companyCheck As String = If(CompanyId Is Nothing, String.Empty, " AND CompanyId = @CompanyId")
            Return General.ExecuteRequiredReader(Nothing, "hosted organisation " & OUInternalName & " of customer " & General.ToText(CustomerId),
                "SELECT HostedOrgId, ADDomainId, CompanyId, OrganizationName, OUInternalName, OULDAPURL, UPNSuffix, OnPremisesOUName " &
                "FROM HB_tblHostedOrganizations WHERE OUInternalName = @OUInternalName AND CustomerId = @CustomerId" & companyCheck,
                General.Param("@OUInternalName", If(OUInternalName, String.Empty).Trim()),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The users of a hosted organisation, by display name: ADUserId, UserLDAPURL, UPName, DisplayName,
        ''' Enabled and OnPremisesUserSID.
        ''' </summary>
        Public Shared Function GetHostedOrgUsers(ByVal HostedOrgId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT ADUserId, UserLDAPURL, UPName, DisplayName, Enabled, OnPremisesUserSID FROM HB_tblADUsers " &
                "WHERE HostedOrgId = @HostedOrgId ORDER BY DisplayName, ADUserId",
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)))
        End Function

#End Region

#Region "Uploaded users and groups"

        ''' <summary>
        ''' True when a hosted user or group of the domain already has this LDAP path.
        ''' </summary>
        Public Shared Function IsLDAPPathInUse(ByVal ADDomainId As Object, ByVal LDAPURL As String) As Boolean
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT (SELECT COUNT(*) FROM HB_tblADUsers WHERE ADDomainId = @ADDomainId AND UserLDAPURL = @Path) + " &
                "(SELECT COUNT(*) FROM HB_tblADGroups WHERE ADDomainId = @ADDomainId AND GroupLDAPURL = @Path)",
                General.Param("@ADDomainId", General.ToInt(ADDomainId)),
                General.Param("@Path", If(LDAPURL, String.Empty)))) > 0
        End Function

        ''' <summary>
        ''' Records a user uploaded from the on-premises user OnPremisesUserSID: a new hosted user of the
        ''' organisation (with its path, logon name and Password, stored encrypted; it must change the password
        ''' at next logon) when ADUserId is 0, else the new display name and state of hosted user ADUserId.
        ''' Returns the user's ADUserId.
        ''' </summary>
        Public Shared Function SaveSyncedADUser(ByVal ADUserId As Integer, ByVal ADDomainId As Object, ByVal HostedOrgId As Object, ByVal CustomerId As Object,
                                                ByVal UserLDAPURL As String, ByVal UPName As String, ByVal DisplayName As String, ByVal Enabled As Boolean,
                                                ByVal Password As String, ByVal OnPremisesUserSID As String) As Integer
            If ADUserId > 0 Then
                General.ExecuteNonQuery(Nothing,
                    "UPDATE HB_tblADUsers SET DisplayName = @DisplayName, Enabled = @Enabled, OnPremisesUserSID = @OnPremisesUserSID WHERE ADUserId = @ADUserId",
                    General.Param("@DisplayName", If(DisplayName, String.Empty)),
                    General.Param("@Enabled", Enabled),
                    General.Param("@OnPremisesUserSID", If(OnPremisesUserSID, String.Empty)),
                    General.Param("@ADUserId", ADUserId))
                Return ADUserId
            End If
            Return General.ExecuteInsert(Nothing,
                "INSERT INTO HB_tblADUsers (ADDomainId, HostedOrgId, CustomerId, UserLDAPURL, UPName, DisplayName, Enabled, Password, MustChangePassword, OnPremisesUserSID) " &
                "VALUES (@ADDomainId, @HostedOrgId, @CustomerId, @UserLDAPURL, @UPName, @DisplayName, @Enabled, @Password, 1, @OnPremisesUserSID)",
                General.Param("@ADDomainId", General.ToInt(ADDomainId)),
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@UserLDAPURL", UserLDAPURL),
                General.Param("@UPName", UPName),
                General.Param("@DisplayName", If(DisplayName, String.Empty)),
                General.Param("@Enabled", Enabled),
                General.Param("@Password", Utility.Utility.Encrypt(Password)),
                General.Param("@OnPremisesUserSID", If(OnPremisesUserSID, String.Empty)))
        End Function

        ''' <summary>
        ''' The hosted group of the organisation uploaded from the on-premises group with this SID:
        ''' ADGroupId, GroupName and GroupLDAPURL. No row when there is none.
        ''' </summary>
        Public Shared Function GetSyncedADGroup(ByVal HostedOrgId As Object, ByVal OnPremisesGroupSID As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 ADGroupId, GroupName, GroupLDAPURL FROM HB_tblADGroups " &
                "WHERE HostedOrgId = @HostedOrgId AND OnPremisesGroupSID = @OnPremisesGroupSID ORDER BY ADGroupId",
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)),
                General.Param("@OnPremisesGroupSID", If(OnPremisesGroupSID, String.Empty)))
        End Function

        ''' <summary>
        ''' Records a group uploaded from the on-premises group OnPremisesGroupSID: a new hosted group of the
        ''' organisation when ADGroupId is 0, else the new name of group ADGroupId. Returns the ADGroupId.
        ''' </summary>
        Public Shared Function SaveSyncedADGroup(ByVal ADGroupId As Integer, ByVal ADDomainId As Object, ByVal HostedOrgId As Object, ByVal CustomerId As Object,
                                                 ByVal GroupName As String, ByVal GroupLDAPURL As String, ByVal OnPremisesGroupSID As String) As Integer
            If ADGroupId > 0 Then
                General.ExecuteNonQuery(Nothing,
                    "UPDATE HB_tblADGroups SET GroupName = @GroupName WHERE ADGroupId = @ADGroupId",
                    General.Param("@GroupName", GroupName),
                    General.Param("@ADGroupId", ADGroupId))
                Return ADGroupId
            End If
            Return General.ExecuteInsert(Nothing,
                "INSERT INTO HB_tblADGroups (ADDomainId, HostedOrgId, CustomerId, GroupName, GroupLDAPURL, OnPremisesGroupSID) " &
                "VALUES (@ADDomainId, @HostedOrgId, @CustomerId, @GroupName, @GroupLDAPURL, @OnPremisesGroupSID)",
                General.Param("@ADDomainId", General.ToInt(ADDomainId)),
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@GroupName", GroupName),
                General.Param("@GroupLDAPURL", GroupLDAPURL),
                General.Param("@OnPremisesGroupSID", If(OnPremisesGroupSID, String.Empty)))
        End Function

#End Region

    End Class

End Namespace
