Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Hosted Active Directory as the panel records it: directory users (HB_tblADUsers), their account
    ''' types (HB_tblADUserAccountTypes) and each hosted organisation's password policy
    ''' (HB_tblADPasswordPolicies). The directory servers themselves are reached through RemoteServer;
    ''' these tables keep what the panel created and read there.
    ''' </summary>
    Partial Public Class ActiveDirectory

        ''' <summary>
        ''' The directory user row: ADUserId, ADDomainId, HostedOrgId, CustomerId, UserLDAPURL, UPName,
        ''' DisplayName, AccountTypeId, Enabled…
        ''' </summary>
        Public Shared Function GetADUser(ByVal ADUserId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblADUsers", "ADUserId", ADUserId)
        End Function

        ''' <summary>
        ''' The account type row: AccountTypeId, AccountTypeName, PasswordLength, PasswordMustMeetComplexity.
        ''' </summary>
        Public Shared Function GetUserAccountType(ByVal AccountTypeId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblADUserAccountTypes", "AccountTypeId", AccountTypeId)
        End Function

        ''' <summary>
        ''' The password policy of a hosted organisation (MinPasswordLength,
        ''' PasswordMustMeetComplexityRequirements, MaxPasswordAgeDays…): of HostedOrgId when given,
        ''' otherwise of the AD user's organisation. Throws an exception whose message contains
        ''' "No record found" when there is no policy. With Cmd it is read on the caller's command.
        ''' </summary>
        Public Shared Function GetADPasswordPolicy(ByVal Cmd As SqlCommand, ByVal ADUserId As Object, ByVal HostedOrgId As Object) As SqlDataReader
            Dim org As Integer = General.ToInt(HostedOrgId)
            If org > 0 Then
                Return General.ExecuteRequiredReader(Cmd, "password policy of hosted organisation " & org,
                    "SELECT TOP 1 * FROM HB_tblADPasswordPolicies WHERE HostedOrgId = @HostedOrgId ORDER BY PolicyId DESC",
                    General.Param("@HostedOrgId", org))
            End If
            Dim user As Integer = General.ToInt(ADUserId)
            Return General.ExecuteRequiredReader(Cmd, "password policy of AD user " & user,
                "SELECT TOP 1 p.* FROM HB_tblADPasswordPolicies p INNER JOIN HB_tblADUsers u ON u.HostedOrgId = p.HostedOrgId " &
                "WHERE u.ADUserId = @ADUserId ORDER BY p.PolicyId DESC",
                General.Param("@ADUserId", user))
        End Function

        ''' <summary>
        ''' The properties of a directory user found by domain and LDAP path, keyed by column name in any
        ''' case ("enabled", "UPName", "MustChangePassword"…). Nothing when the domain holds no such user.
        ''' </summary>
        Public Shared Function GetADUserProperties(ByVal ADDomainId As Object, ByVal UserLDAPURL As String) As Hashtable
            Dim table As DataTable = General.FillTable(Nothing, "ADUser",
                "SELECT * FROM HB_tblADUsers WHERE ADDomainId = @ADDomainId AND UserLDAPURL = @UserLDAPURL",
                General.Param("@ADDomainId", General.ToInt(ADDomainId)),
                General.Param("@UserLDAPURL", If(UserLDAPURL, String.Empty)))
            If table.Rows.Count = 0 Then Return Nothing
            Dim properties As New Hashtable(StringComparer.OrdinalIgnoreCase)
            Dim row As DataRow = table.Rows(0)
            For Each column As DataColumn In table.Columns
                Dim value As Object = row(column)
                properties(column.ColumnName.ToLowerInvariant()) = If(IsDBNull(value), Nothing, value)
            Next
            Return properties
        End Function

        ''' <summary>
        ''' The state of an Active Directory subscription (Status, IsPending, IsSuspended, IsCancelled…).
        ''' </summary>
        Public Shared Function GetADHosting_Status_Advanced(ByVal Cmd As SqlCommand, ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Cmd, Id)
        End Function

    End Class

End Namespace
