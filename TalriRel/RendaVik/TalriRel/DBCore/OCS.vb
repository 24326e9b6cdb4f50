Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Skype for Business (Lync / OCS) subscriptions: the organisation of a subscription on the Skype4B
    ''' server (HB_tblLyncHosting), its SIP domains, users and group jobs. OCS.Telephony.vb holds the phone
    ''' groups and numbers, OCS.Policies.vb the policies, DID sets, resources and sold add-ons.
    ''' </summary>
    Partial Public Class OCS

#Region "Subscriptions"

        ''' <summary>
        ''' The state of a Skype for Business (Lync / OCS) subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' </summary>
        Public Shared Function GetHosting_Status_Advanced(ByVal Id As Object) As SqlDataReader
            Return Subscriptions.GetStatusReader(Nothing, Id)
        End Function

        ''' <summary>
        ''' A Skype for Business subscription (package type 18) with its organisation: Id, CompanyId, CustomerId,
        ''' SubscriptionName, Status, IsCancelled, SoldPackageId, PackageId, PackageName, PGId, LyncHostingId,
        ''' OrgName and HostedOrgId. No row when the subscription is not a Skype4B one or has no organisation.
        ''' </summary>
        Public Shared Function GetLyncHosting(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT s.Id, s.CompanyId, s.CustomerId, s.SubscriptionName, s.Status, s.IsCancelled, s.SoldPackageId, " &
                "ISNULL(sp.PackageId, 0) AS PackageId, ISNULL(p.PackageName, N'') AS PackageName, ISNULL(sp.PGID, 0) AS PGId, " &
                "h.LyncHostingId, h.OrgName, h.HostedOrgId " &
                "FROM HB_tblSubscriptions s " &
                "INNER JOIN HB_tblLyncHosting h ON h.SubscriptionId = s.Id " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "LEFT JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "WHERE s.Id = @Id AND s.PackageTypeId = @PackageTypeId",
                General.Param("@Id", General.ToInt(SubscriptionId)),
                General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.Lync)))
        End Function

        ''' <summary>
        ''' The Skype4B organisation that belongs to a hosted Active Directory organisation: LyncHostingId,
        ''' SubscriptionId, OrgName, CustomerID and CompanyId. No row when there is none.
        ''' </summary>
        Public Shared Function GetLyncHostingByOrgId(ByVal OrgId As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 h.LyncHostingId, h.SubscriptionId, h.OrgName, s.CustomerId AS CustomerID, s.CompanyId " &
                "FROM HB_tblLyncHosting h INNER JOIN HB_tblSubscriptions s ON s.Id = h.SubscriptionId " &
                "WHERE h.HostedOrgId = @HostedOrgId ORDER BY h.LyncHostingId",
                General.Param("@HostedOrgId", General.ToInt(OrgId)))
        End Function

        ''' <summary>
        ''' A country of the phone numbers and DID sets: CountryId, CountryName, Country_ISO_2, Country_ISO_3.
        ''' No row for an unknown country.
        ''' </summary>
        Public Shared Function GetCountryInformation(ByVal CountryId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblCountries", "CountryId", CountryId)
        End Function

#End Region

#Region "SIP domains"

        ''' <summary>
        ''' The SIP domains of a subscription (SIPDomainId, DomainName, IsDefault), the default one first.
        ''' </summary>
        Public Shared Function GetSIPDomains(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT SIPDomainId, DomainName, IsDefault FROM HB_tblLyncSIPDomains WHERE SubscriptionId = @SubscriptionId " &
                "ORDER BY IsDefault DESC, SIPDomainId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
        End Function

        ''' <summary>
        ''' The subscription that has a SIP domain (any case), or 0 when no subscription has it.
        ''' </summary>
        Public Shared Function GetSIPDomainSubscriptionId(ByVal Cmd As SqlCommand, ByVal DomainName As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT TOP 1 SubscriptionId FROM HB_tblLyncSIPDomains WHERE LOWER(DomainName) = LOWER(@DomainName)",
                General.Param("@DomainName", If(DomainName, String.Empty).Trim())))
        End Function

        ''' <summary>
        ''' Records a SIP domain of a subscription; as the default, the subscription's other domains stop being it.
        ''' </summary>
        Public Shared Sub InsertSIPDomain(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal DomainName As String, ByVal IsDefault As Boolean)
            If IsDefault Then ClearDefaultSIPDomain(Cmd, SubscriptionId)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblLyncSIPDomains (SubscriptionId, DomainName, IsDefault, CreatedDate) VALUES (@SubscriptionId, @DomainName, @IsDefault, GETDATE())",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@DomainName", DomainName),
                General.Param("@IsDefault", IsDefault))
        End Sub

        ''' <summary>
        ''' Makes a SIP domain of a subscription its default. Returns False when the subscription has no such domain.
        ''' </summary>
        Public Shared Function SetDefaultSIPDomain(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal DomainName As String) As Boolean
            ClearDefaultSIPDomain(Cmd, SubscriptionId)
            Return General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblLyncSIPDomains SET IsDefault = @IsDefault WHERE SubscriptionId = @SubscriptionId AND LOWER(DomainName) = LOWER(@DomainName)",
                General.Param("@IsDefault", True),
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@DomainName", DomainName)) > 0
        End Function

        ''' <summary>
        ''' Removes a SIP domain of a subscription.
        ''' </summary>
        Public Shared Sub DeleteSIPDomain(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal DomainName As String)
            General.ExecuteNonQuery(Cmd,
                "DELETE FROM HB_tblLyncSIPDomains WHERE SubscriptionId = @SubscriptionId AND LOWER(DomainName) = LOWER(@DomainName)",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@DomainName", DomainName))
        End Sub

        Private Shared Sub ClearDefaultSIPDomain(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblLyncSIPDomains SET IsDefault = @IsDefault WHERE SubscriptionId = @SubscriptionId",
                General.Param("@IsDefault", False),
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
        End Sub

#End Region

#Region "Users"

        Private Const UserColumns As String =
            "u.LyncUserId, u.SubscriptionId, u.SIPAddress, u.FirstName, u.LastName, u.DisplayName, u.EnterpriseVoiceEnabled, u.IsEnabled, " &
            "ISNULL(n.PhoneNumberId, 0) AS PhoneNumberId, ISNULL(n.PhoneNumber, N'') AS PhoneNumber " &
            "FROM HB_tblLyncUsers u LEFT JOIN HB_tblOCSPhoneNumbers n ON n.LyncUserId = u.LyncUserId "

        ''' <summary>
        ''' The users of a subscription by SIP address: LyncUserId, SubscriptionId, SIPAddress, FirstName, LastName,
        ''' DisplayName, EnterpriseVoiceEnabled, IsEnabled, and the PhoneNumberId and PhoneNumber of their line
        ''' (0 and "" for none).
        ''' </summary>
        Public Shared Function GetLyncUsers(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd, "SELECT " & UserColumns & "WHERE u.SubscriptionId = @SubscriptionId ORDER BY u.SIPAddress",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
        End Function

        ''' <summary>
        ''' One user, with the columns of GetLyncUsers. No row when it does not exist.
        ''' </summary>
        Public Shared Function GetLyncUser(ByVal Cmd As SqlCommand, ByVal LyncUserId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd, "SELECT " & UserColumns & "WHERE u.LyncUserId = @LyncUserId",
                General.Param("@LyncUserId", General.ToInt(LyncUserId)))
        End Function

        ''' <summary>
        ''' The user (any subscription) with a SIP address (any case), or 0.
        ''' </summary>
        Public Shared Function GetLyncUserIdBySIPAddress(ByVal Cmd As SqlCommand, ByVal SIPAddress As String) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT TOP 1 LyncUserId FROM HB_tblLyncUsers WHERE LOWER(SIPAddress) = LOWER(@SIPAddress)",
                General.Param("@SIPAddress", If(SIPAddress, String.Empty).Trim())))
        End Function

        ''' <summary>
        ''' The users assigned to a sold add-on (LyncUserId, SIPAddress, DisplayName), one row each.
        ''' </summary>
        Public Shared Function GetLyncUsersBySoldAddonId(ByVal SoldAddonId As Object) As DataTable
            Return General.FillTable(Nothing, "LyncUsers",
                "SELECT u.LyncUserId, u.SIPAddress, u.DisplayName FROM HB_tblLyncUsers u " &
                "INNER JOIN HB_tblLyncUserAddOns a ON a.LyncUserId = u.LyncUserId WHERE a.SoldAddOnId = @SoldAddOnId ORDER BY u.SIPAddress",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
        End Function

        ''' <summary>
        ''' The number of users of a subscription; with EnterpriseVoiceOnly those enabled for Enterprise Voice.
        ''' </summary>
        Public Shared Function GetLyncUserCount(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal EnterpriseVoiceOnly As Boolean) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT COUNT(*) FROM HB_tblLyncUsers WHERE SubscriptionId = @SubscriptionId AND (@VoiceOnly = 0 OR EnterpriseVoiceEnabled = 1)",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@VoiceOnly", If(EnterpriseVoiceOnly, 1, 0))))
        End Function

        ''' <summary>
        ''' Records a user of a subscription and returns its LyncUserId.
        ''' </summary>
        Public Shared Function InsertLyncUser(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal SIPAddress As String, ByVal FirstName As String,
                                              ByVal LastName As String, ByVal DisplayName As String, ByVal EnterpriseVoiceEnabled As Boolean) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblLyncUsers (SubscriptionId, SIPAddress, FirstName, LastName, DisplayName, EnterpriseVoiceEnabled, IsEnabled, CreatedDate, UpdatedDate) " &
                "VALUES (@SubscriptionId, @SIPAddress, @FirstName, @LastName, @DisplayName, @EnterpriseVoiceEnabled, @IsEnabled, GETDATE(), GETDATE())",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@SIPAddress", SIPAddress),
                General.Param("@FirstName", If(FirstName, String.Empty)),
                General.Param("@LastName", If(LastName, String.Empty)),
                General.Param("@DisplayName", If(DisplayName, String.Empty)),
                General.Param("@EnterpriseVoiceEnabled", EnterpriseVoiceEnabled),
                General.Param("@IsEnabled", True))
        End Function

        ''' <summary>
        ''' Changes a user's names, Enterprise Voice and enabled state.
        ''' </summary>
        Public Shared Sub UpdateLyncUser(ByVal Cmd As SqlCommand, ByVal LyncUserId As Object, ByVal FirstName As String, ByVal LastName As String,
                                         ByVal DisplayName As String, ByVal EnterpriseVoiceEnabled As Boolean, ByVal IsEnabled As Boolean)
            General.ExecuteNonQuery(Cmd,
                "UPDATE HB_tblLyncUsers SET FirstName = @FirstName, LastName = @LastName, DisplayName = @DisplayName, " &
                "EnterpriseVoiceEnabled = @EnterpriseVoiceEnabled, IsEnabled = @IsEnabled, UpdatedDate = GETDATE() WHERE LyncUserId = @LyncUserId",
                General.Param("@FirstName", If(FirstName, String.Empty)),
                General.Param("@LastName", If(LastName, String.Empty)),
                General.Param("@DisplayName", If(DisplayName, String.Empty)),
                General.Param("@EnterpriseVoiceEnabled", EnterpriseVoiceEnabled),
                General.Param("@IsEnabled", IsEnabled),
                General.Param("@LyncUserId", General.ToInt(LyncUserId)))
        End Sub

        ''' <summary>
        ''' Removes a user with its add-on assignments; its phone number stays in its phone group, free.
        ''' </summary>
        Public Shared Sub DeleteLyncUser(ByVal Cmd As SqlCommand, ByVal LyncUserId As Object)
            Dim id As Integer = General.ToInt(LyncUserId)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblOCSPhoneNumbers SET LyncUserId = 0 WHERE LyncUserId = @LyncUserId", General.Param("@LyncUserId", id))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblLyncUserAddOns WHERE LyncUserId = @LyncUserId", General.Param("@LyncUserId", id))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblLyncUsers WHERE LyncUserId = @LyncUserId", General.Param("@LyncUserId", id))
        End Sub

        ''' <summary>
        ''' The sold add-ons a user is assigned to (SoldAddOnId), one row each.
        ''' </summary>
        Public Shared Function GetLyncUserAddons(ByVal Cmd As SqlCommand, ByVal LyncUserId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd, "SELECT SoldAddOnId FROM HB_tblLyncUserAddOns WHERE LyncUserId = @LyncUserId ORDER BY SoldAddOnId",
                General.Param("@LyncUserId", General.ToInt(LyncUserId)))
        End Function

        ''' <summary>
        ''' Replaces the sold add-ons a user is assigned to.
        ''' </summary>
        Public Shared Sub SetLyncUserAddons(ByVal Cmd As SqlCommand, ByVal LyncUserId As Object, ByVal SoldAddonIds As IEnumerable(Of Integer))
            Dim id As Integer = General.ToInt(LyncUserId)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblLyncUserAddOns WHERE LyncUserId = @LyncUserId", General.Param("@LyncUserId", id))
            For Each soldAddonId As Integer In SoldAddonIds
                General.ExecuteNonQuery(Cmd, "INSERT INTO HB_tblLyncUserAddOns (LyncUserId, SoldAddOnId) VALUES (@LyncUserId, @SoldAddOnId)",
                    General.Param("@LyncUserId", id),
                    General.Param("@SoldAddOnId", soldAddonId))
            Next
        End Sub

#End Region

#Region "Group jobs"

        ''' <summary>
        ''' Queues a group job of a subscription (status Pending) with the number of its items.
        ''' </summary>
        Public Shared Sub InsertLyncJob(ByVal JobId As String, ByVal SubscriptionId As Object, ByVal ActionTypeId As Integer, ByVal Parameters As String, ByVal Total As Integer)
            General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblLyncJobs (JobId, SubscriptionId, ActionTypeId, Parameters, Status, Total, CreatedDate, UpdatedDate) " &
                "VALUES (@JobId, @SubscriptionId, @ActionTypeId, @Parameters, @Status, @Total, GETDATE(), GETDATE())",
                General.Param("@JobId", JobId),
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@ActionTypeId", ActionTypeId),
                General.Param("@Parameters", If(Parameters, String.Empty)),
                General.Param("@Status", CInt(Constants.GroupOperationStatus.Pending)),
                General.Param("@Total", Total))
        End Sub

        ''' <summary>
        ''' Records the progress of a group job: its status, the items done and failed so far and why they failed.
        ''' </summary>
        Public Shared Sub UpdateLyncJob(ByVal JobId As String, ByVal Status As Constants.GroupOperationStatus, ByVal Succeeded As Integer, ByVal Failed As Integer, ByVal Errors As String)
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblLyncJobs SET Status = @Status, Succeeded = @Succeeded, Failed = @Failed, Errors = @Errors, UpdatedDate = GETDATE() WHERE JobId = @JobId",
                General.Param("@Status", CInt(Status)),
                General.Param("@Succeeded", Succeeded),
                General.Param("@Failed", Failed),
                General.Param("@Errors", If(Errors, String.Empty)),
                General.Param("@JobId", JobId))
        End Sub

        ''' <summary>
        ''' A group job of a subscription: JobId, ActionTypeId, Parameters, Status, Total, Succeeded, Failed, Errors,
        ''' CreatedDate, UpdatedDate. No row when the subscription has no such job.
        ''' </summary>
        Public Shared Function GetLyncJob(ByVal SubscriptionId As Object, ByVal JobId As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT JobId, ActionTypeId, Parameters, Status, Total, Succeeded, Failed, Errors, CreatedDate, UpdatedDate " &
                "FROM HB_tblLyncJobs WHERE SubscriptionId = @SubscriptionId AND JobId = @JobId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@JobId", If(JobId, String.Empty).Trim()))
        End Function

#End Region

    End Class

End Namespace
