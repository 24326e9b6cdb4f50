Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class OCS

#Region "Sold add-ons"

        ''' <summary>
        ''' The add-ons sold on a subscription and not cancelled: SoldAddOnId, AddOnTypeId, AddOnTypeName, Quantity
        ''' (units sold), Status and AssignedUsers (the users assigned to it), by SoldAddOnId.
        ''' </summary>
        Public Shared Function GetSoldAddons(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT sa.SoldAddOnId, sa.AddOnTypeId, ISNULL(t.AddOnTypeName, N'') AS AddOnTypeName, sa.Quantity, sa.Status, " &
                "(SELECT COUNT(*) FROM HB_tblLyncUserAddOns ua WHERE ua.SoldAddOnId = sa.SoldAddOnId) AS AssignedUsers " &
                "FROM HB_tblSoldAddOns sa LEFT JOIN HB_tblAddOnTypes t ON t.AddOnTypeId = sa.AddOnTypeId " &
                "WHERE sa.AccountId = @SubscriptionId AND sa.IsCancelled = 0 ORDER BY sa.SoldAddOnId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)))
        End Function

#End Region

#Region "Policies"

        ''' <summary>
        ''' The Skype4B policies of a subscription (SoldAddOnId 0) or of one of its sold add-ons: PolicyType and
        ''' PolicyName, one row per kind set.
        ''' </summary>
        Public Shared Function GetPolicies(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal SoldAddOnId As Integer) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT PolicyType, PolicyName FROM HB_tblLyncPolicies WHERE SubscriptionId = @SubscriptionId AND SoldAddOnId = @SoldAddOnId ORDER BY PolicyType",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@SoldAddOnId", SoldAddOnId))
        End Function

        ''' <summary>
        ''' Replaces the policies of a subscription (SoldAddOnId 0) or of a sold add-on: one row per kind with a
        ''' name; kinds with a blank name are not stored.
        ''' </summary>
        Public Shared Sub SavePolicies(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal SoldAddOnId As Integer, ByVal Policies As IDictionary(Of String, String))
            Dim id As Integer = General.ToInt(SubscriptionId)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblLyncPolicies WHERE SubscriptionId = @SubscriptionId AND SoldAddOnId = @SoldAddOnId",
                General.Param("@SubscriptionId", id),
                General.Param("@SoldAddOnId", SoldAddOnId))
            For Each policy As KeyValuePair(Of String, String) In Policies
                If String.IsNullOrWhiteSpace(policy.Value) Then Continue For
                General.ExecuteNonQuery(Cmd,
                    "INSERT INTO HB_tblLyncPolicies (SubscriptionId, SoldAddOnId, PolicyType, PolicyName) VALUES (@SubscriptionId, @SoldAddOnId, @PolicyType, @PolicyName)",
                    General.Param("@SubscriptionId", id),
                    General.Param("@SoldAddOnId", SoldAddOnId),
                    General.Param("@PolicyType", policy.Key),
                    General.Param("@PolicyName", policy.Value.Trim()))
            Next
        End Sub

#End Region

#Region "DID sets"

        ''' <summary>
        ''' The DID (phone number) specification of a subscription (SoldAddOnId 0) or sold add-on: DIDSetId,
        ''' CountryId, Area, NumberType and Quantity, one row per set.
        ''' </summary>
        Public Shared Function GetDIDSets(ByVal SubscriptionId As Object, ByVal SoldAddOnId As Integer) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT DIDSetId, CountryId, Area, NumberType, Quantity FROM HB_tblLyncDIDSets " &
                "WHERE SubscriptionId = @SubscriptionId AND SoldAddOnId = @SoldAddOnId ORDER BY DIDSetId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@SoldAddOnId", SoldAddOnId))
        End Function

        ''' <summary>
        ''' Removes the DID sets of a subscription (SoldAddOnId 0) or sold add-on.
        ''' </summary>
        Public Shared Sub DeleteDIDSets(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal SoldAddOnId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblLyncDIDSets WHERE SubscriptionId = @SubscriptionId AND SoldAddOnId = @SoldAddOnId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@SoldAddOnId", SoldAddOnId))
        End Sub

        ''' <summary>
        ''' Adds a DID set to a subscription (SoldAddOnId 0) or sold add-on.
        ''' </summary>
        Public Shared Sub InsertDIDSet(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal SoldAddOnId As Integer, ByVal CountryId As Integer,
                                       ByVal Area As String, ByVal NumberType As String, ByVal Quantity As Integer)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblLyncDIDSets (SubscriptionId, SoldAddOnId, CountryId, Area, NumberType, Quantity) " &
                "VALUES (@SubscriptionId, @SoldAddOnId, @CountryId, @Area, @NumberType, @Quantity)",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@SoldAddOnId", SoldAddOnId),
                General.Param("@CountryId", CountryId),
                General.Param("@Area", If(Area, String.Empty)),
                General.Param("@NumberType", If(NumberType, String.Empty)),
                General.Param("@Quantity", Quantity))
        End Sub

#End Region

#Region "Resources"

        ''' <summary>
        ''' The name of a resource of a package type, or Nothing when the type has no such resource.
        ''' </summary>
        Public Shared Function GetResourceName(ByVal ResourceId As Integer, ByVal PackageTypeId As Integer) As String
            Dim name As Object = General.ExecuteScalar(Nothing,
                "SELECT ResourceName FROM HB_tblResources WHERE ResourceId = @ResourceId AND PackageTypeId = @PackageTypeId",
                General.Param("@ResourceId", ResourceId),
                General.Param("@PackageTypeId", PackageTypeId))
            Return If(name Is Nothing, Nothing, CStr(name))
        End Function

        ''' <summary>
        ''' The resources of a subscription: ResourceId, ResourceName and Quantity (the subscription's own, else its
        ''' package's; -1 unlimited), for each resource either gives.
        ''' </summary>
        Public Shared Function GetSubscriptionResources(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal PackageId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT r.ResourceId, r.ResourceName, COALESCE(sr.Quantity, pr.Quantity, 0) AS Quantity FROM HB_tblResources r " &
                "LEFT JOIN HB_tblSubscriptionResources sr ON sr.ResourceId = r.ResourceId AND sr.SubscriptionId = @SubscriptionId " &
                "LEFT JOIN HB_tblPackageResources pr ON pr.ResourceId = r.ResourceId AND pr.PackageId = @PackageId " &
                "WHERE sr.Id IS NOT NULL OR pr.Id IS NOT NULL ORDER BY r.ResourceId",
                General.Param("@SubscriptionId", General.ToInt(SubscriptionId)),
                General.Param("@PackageId", General.ToInt(PackageId)))
        End Function

        ''' <summary>
        ''' The resources of one unit of a sold add-on: ResourceId, ResourceName and Quantity (the sold add-on's own,
        ''' else its add-on type's; -1 unlimited), for each resource either gives.
        ''' </summary>
        Public Shared Function GetSoldAddOnResources(ByVal Cmd As SqlCommand, ByVal SoldAddOnId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT r.ResourceId, r.ResourceName, COALESCE(sr.Quantity, tr.Quantity, 0) AS Quantity FROM HB_tblResources r " &
                "INNER JOIN HB_tblSoldAddOns sa ON sa.SoldAddOnId = @SoldAddOnId " &
                "LEFT JOIN HB_tblSoldAddOnResources sr ON sr.ResourceId = r.ResourceId AND sr.SoldAddOnId = sa.SoldAddOnId " &
                "LEFT JOIN HB_tblAddOnTypeResources tr ON tr.ResourceId = r.ResourceId AND tr.AddOnTypeId = sa.AddOnTypeId " &
                "WHERE sr.Id IS NOT NULL OR tr.Id IS NOT NULL ORDER BY r.ResourceId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddOnId)))
        End Function

        ''' <summary>
        ''' Sets a subscription's own quantity of a resource.
        ''' </summary>
        Public Shared Sub SaveSubscriptionResource(ByVal Cmd As SqlCommand, ByVal SubscriptionId As Object, ByVal ResourceId As Integer, ByVal Quantity As Integer)
            SaveResource(Cmd, "HB_tblSubscriptionResources", "SubscriptionId", General.ToInt(SubscriptionId), ResourceId, Quantity)
        End Sub

        ''' <summary>
        ''' Sets a sold add-on's own quantity of a resource per unit.
        ''' </summary>
        Public Shared Sub SaveSoldAddOnResource(ByVal Cmd As SqlCommand, ByVal SoldAddOnId As Object, ByVal ResourceId As Integer, ByVal Quantity As Integer)
            SaveResource(Cmd, "HB_tblSoldAddOnResources", "SoldAddOnId", General.ToInt(SoldAddOnId), ResourceId, Quantity)
        End Sub

        ''' <summary>
        ''' Updates the owner's row of a resource, or adds it. Table and OwnerColumn are the constant names above.
        ''' </summary>
        Private Shared Sub SaveResource(ByVal Cmd As SqlCommand, ByVal Table As String, ByVal OwnerColumn As String, ByVal OwnerId As Integer, ByVal ResourceId As Integer, ByVal Quantity As Integer)
            If General.ExecuteNonQuery(Cmd,
                    "UPDATE " & Table & " SET Quantity = @Quantity WHERE " & OwnerColumn & " = @OwnerId AND ResourceId = @ResourceId",
                    General.Param("@Quantity", Quantity), General.Param("@OwnerId", OwnerId), General.Param("@ResourceId", ResourceId)) = 0 Then
                General.ExecuteNonQuery(Cmd,
                    "INSERT INTO " & Table & " (" & OwnerColumn & ", ResourceId, Quantity) VALUES (@OwnerId, @ResourceId, @Quantity)",
                    General.Param("@OwnerId", OwnerId), General.Param("@ResourceId", ResourceId), General.Param("@Quantity", Quantity))
            End If
        End Sub

#End Region

    End Class

End Namespace
