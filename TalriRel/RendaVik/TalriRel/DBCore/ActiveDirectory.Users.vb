Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The directory users of the hosted organisations (HB_tblADUsers) as the panel created them.
    ''' </summary>
    Partial Public Class ActiveDirectory

#Region "Directory users"

        ''' <summary>
        ''' The columns every user list returns: the user, its organisation (OrganizationName, UPNSuffix) and
        ''' its customer (CompanyId, CustomerName, CustomerCompanyName).
        ''' </summary>
        Private Const ADUserSelect As String =
            "SELECT u.ADUserId, u.ADDomainId, u.HostedOrgId, u.CustomerId, u.UserLDAPURL, u.UPName, u.DisplayName, u.FirstName, " &
            "u.LastName, u.AlternateEmail, u.AccountTypeId, u.Enabled, u.Locked, u.PasswordLastSet, u.CreatedDate, " &
            "o.OrganizationName, o.UPNSuffix, o.ServiceTypeId, c.CompanyId, c.FirstName + N' ' + c.LastName AS CustomerName, " &
            "c.CompanyName AS CustomerCompanyName " &
            "FROM HB_tblADUsers u " &
            "INNER JOIN HB_tblHostedOrganizations o ON o.HostedOrgId = u.HostedOrgId " &
            "INNER JOIN HB_tblCustomers c ON c.CustomerId = u.CustomerId "

        ''' <summary>
        ''' The directory users of a company's customers matching the filters, by display name. Each text
        ''' filter matches part of the value and is left out when blank; CustomerId narrows the list when
        ''' above 0.
        ''' </summary>
        Public Shared Function SearchADUsers(ByVal OrgName As String, ByVal CustomerId As Integer, ByVal CompanyId As Integer,
                                             ByVal CustomerName As String, ByVal CustomerCompanyName As String, ByVal DomainName As String,
                                             ByVal DisplayName As String, ByVal UPName As String) As DataTable
            Return General.FillTable(Nothing, "ADUsers", ADUserSelect &
                "WHERE c.CompanyId = @CompanyId AND (@CustomerId <= 0 OR u.CustomerId = @CustomerId) " &
                "AND o.OrganizationName LIKE N'%' + @OrgName + N'%' " &
                "AND (c.FirstName + N' ' + c.LastName) LIKE N'%' + @CustomerName + N'%' " &
                "AND c.CompanyName LIKE N'%' + @CustomerCompanyName + N'%' " &
                "AND o.UPNSuffix LIKE N'%' + @DomainName + N'%' " &
                "AND u.DisplayName LIKE N'%' + @DisplayName + N'%' " &
                "AND u.UPName LIKE N'%' + @UPName + N'%' ORDER BY u.DisplayName, u.ADUserId",
                General.Param("@CompanyId", CompanyId), General.Param("@CustomerId", CustomerId),
                General.Param("@OrgName", If(OrgName, String.Empty).Trim()),
                General.Param("@CustomerName", If(CustomerName, String.Empty).Trim()),
                General.Param("@CustomerCompanyName", If(CustomerCompanyName, String.Empty).Trim()),
                General.Param("@DomainName", If(DomainName, String.Empty).Trim()),
                General.Param("@DisplayName", If(DisplayName, String.Empty).Trim()),
                General.Param("@UPName", If(UPName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The directory users of a customer, by display name. HostedOrgId and ServiceTypeId (the package
        ''' type of the user's organisation) narrow the list when above 0.
        ''' </summary>
        Public Shared Function GetADUsers(ByVal CustomerId As Integer, ByVal HostedOrgId As Integer, ByVal ServiceTypeId As Integer) As DataTable
            Return General.FillTable(Nothing, "ADUsers", ADUserSelect &
                "WHERE u.CustomerId = @CustomerId AND (@HostedOrgId <= 0 OR u.HostedOrgId = @HostedOrgId) " &
                "AND (@ServiceTypeId <= 0 OR o.ServiceTypeId = @ServiceTypeId) ORDER BY u.DisplayName, u.ADUserId",
                General.Param("@CustomerId", CustomerId), General.Param("@HostedOrgId", HostedOrgId),
                General.Param("@ServiceTypeId", ServiceTypeId))
        End Function

        ''' <summary>
        ''' The directory user of a UPN (its ADUserId), or 0 when there is none.
        ''' </summary>
        Public Shared Function GetADUserIdByUPN(ByVal Cmd As SqlCommand, ByVal UPName As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd, "SELECT TOP 1 ADUserId FROM HB_tblADUsers WHERE UPName = @UPName",
                General.Param("@UPName", If(UPName, String.Empty).Trim())))
        End Function

        ''' <summary>
        ''' Records a new directory user and returns its ADUserId.
        ''' </summary>
        Public Shared Function InsertADUser(ByVal Cmd As SqlCommand, ByVal ADDomainId As Integer, ByVal HostedOrgId As Integer, ByVal CustomerId As Integer,
                                            ByVal UserLDAPURL As String, ByVal UPName As String, ByVal DisplayName As String,
                                            ByVal FirstName As String, ByVal LastName As String, ByVal AlternateEmail As String,
                                            ByVal AccountTypeId As Integer) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblADUsers (ADDomainId, HostedOrgId, CustomerId, UserLDAPURL, UPName, DisplayName, FirstName, LastName, " &
                "AlternateEmail, AccountTypeId, Enabled, Locked, PasswordLastSet) VALUES (@ADDomainId, @HostedOrgId, @CustomerId, @UserLDAPURL, " &
                "@UPName, @DisplayName, @FirstName, @LastName, @AlternateEmail, @AccountTypeId, 1, 0, GETDATE())",
                General.Param("@ADDomainId", ADDomainId), General.Param("@HostedOrgId", HostedOrgId),
                General.Param("@CustomerId", CustomerId), General.Param("@UserLDAPURL", UserLDAPURL),
                General.Param("@UPName", UPName), General.Param("@DisplayName", DisplayName),
                General.Param("@FirstName", If(FirstName, String.Empty)), General.Param("@LastName", If(LastName, String.Empty)),
                General.Param("@AlternateEmail", If(AlternateEmail, String.Empty)), General.Param("@AccountTypeId", AccountTypeId))
        End Function

        ''' <summary>
        ''' Changes a directory user's names, alternate e-mail address and account type.
        ''' </summary>
        Public Shared Sub UpdateADUser(ByVal Cmd As SqlCommand, ByVal ADUserId As Integer, ByVal DisplayName As String, ByVal FirstName As String,
                                       ByVal LastName As String, ByVal AlternateEmail As String, ByVal AccountTypeId As Integer)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblADUsers SET DisplayName = @DisplayName, FirstName = @FirstName, LastName = @LastName, " &
                "AlternateEmail = @AlternateEmail, AccountTypeId = @AccountTypeId WHERE ADUserId = @ADUserId",
                General.Param("@DisplayName", DisplayName), General.Param("@FirstName", If(FirstName, String.Empty)),
                General.Param("@LastName", If(LastName, String.Empty)), General.Param("@AlternateEmail", If(AlternateEmail, String.Empty)),
                General.Param("@AccountTypeId", AccountTypeId), General.Param("@ADUserId", ADUserId))
        End Sub

        ''' <summary>
        ''' Changes a directory user's logon name (UPN).
        ''' </summary>
        Public Shared Sub UpdateADUserUPN(ByVal Cmd As SqlCommand, ByVal ADUserId As Integer, ByVal UPName As String)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblADUsers SET UPName = @UPName WHERE ADUserId = @ADUserId",
                General.Param("@UPName", UPName), General.Param("@ADUserId", ADUserId))
        End Sub

        ''' <summary>
        ''' Records a directory user's state: enabled or disabled, locked out or not, and (when
        ''' PasswordChanged) that its password was set now. A Nothing flag leaves that state as it is.
        ''' </summary>
        Public Shared Sub SetADUserState(ByVal Cmd As SqlCommand, ByVal ADUserId As Integer, ByVal Enabled As Boolean?, ByVal Locked As Boolean?, ByVal PasswordChanged As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblADUsers SET Enabled = CASE WHEN @SetEnabled = 1 THEN @Enabled ELSE Enabled END, " &
                "Locked = CASE WHEN @SetLocked = 1 THEN @Locked ELSE Locked END, " &
                "PasswordLastSet = CASE WHEN @PasswordChanged = 1 THEN GETDATE() ELSE PasswordLastSet END WHERE ADUserId = @ADUserId",
                General.Param("@SetEnabled", If(Enabled.HasValue, 1, 0)), General.Param("@Enabled", Enabled.GetValueOrDefault()),
                General.Param("@SetLocked", If(Locked.HasValue, 1, 0)), General.Param("@Locked", Locked.GetValueOrDefault()),
                General.Param("@PasswordChanged", If(PasswordChanged, 1, 0)), General.Param("@ADUserId", ADUserId))
        End Sub

        ''' <summary>
        ''' Deletes the record of a directory user.
        ''' </summary>
        Public Shared Sub DeleteADUser(ByVal Cmd As SqlCommand, ByVal ADUserId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblADUsers WHERE ADUserId = @ADUserId", General.Param("@ADUserId", ADUserId))
        End Sub

#End Region

    End Class

End Namespace
