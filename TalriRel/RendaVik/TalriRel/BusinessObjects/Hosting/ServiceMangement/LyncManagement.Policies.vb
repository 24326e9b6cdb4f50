Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    Partial Public Class LyncManagement

#Region "Policies"

        ''' <summary>
        ''' The subscription's policies.
        ''' </summary>
        Public Function GetSubscriptionPolicies() As Policies
            Return ReadPolicies(0)
        End Function

        ''' <summary>
        ''' The policies of a sold add-on of the subscription.
        ''' </summary>
        Public Function GetAddonPolicies(ByVal SoldAddonId As Integer) As Policies
            OwnAddon(SoldAddonId)
            Return ReadPolicies(SoldAddonId)
        End Function

        ''' <summary>
        ''' Sets the subscription's policies and gives them to its users on the Skype4B server (where an add-on of
        ''' the user sets none of that kind). Each policy named must exist on the server.
        ''' </summary>
        Public Sub SetSubscriptionPolicies(ByVal Policies As Policies)
            SavePolicies(0, Policies)
        End Sub

        ''' <summary>
        ''' Sets the policies of a sold add-on of the subscription and gives them to the users assigned to it on the
        ''' Skype4B server. Each policy named must exist on the server.
        ''' </summary>
        Public Sub SetSoldAddonPolicies(ByVal SoldAddonId As Integer, ByVal Policies As Policies)
            OwnAddon(SoldAddonId)
            SavePolicies(SoldAddonId, Policies)
        End Sub

        ''' <summary>
        ''' Stores the policies of the subscription (SoldAddonId 0) or a sold add-on and sets the policies of the
        ''' users they reach on the server.
        ''' </summary>
        Private Sub SavePolicies(ByVal SoldAddonId As Integer, ByVal Policies As Policies)
            RequireActive()
            If Policies Is Nothing Then Throw New ArgumentNullException("Policies", "No policies were given.")
            Dim values As Dictionary(Of String, String) = Policies.ToDictionary()
            For Each policy As KeyValuePair(Of String, String) In values.Where(Function(p) p.Value.Length > 0)
                If Agent.FindObject("cspolicy", policy.Key & "/" & policy.Value) Is Nothing Then
                    Throw New ArgumentException("The Skype4B server has no " & policy.Key & " named " & policy.Value & ".", policy.Key)
                End If
            Next
            Dim changes As New Dictionary(Of String, JObject)(StringComparer.OrdinalIgnoreCase)
            For Each user As LyncUserSummary In GetUsers()
                Dim addons As List(Of Integer) = ReadUser(user.LyncUserId).SoldAddonIds
                If SoldAddonId <> 0 AndAlso Not addons.Contains(SoldAddonId) Then Continue For
                changes(user.SIPAddress) = JObject.FromObject(EffectivePolicies(addons, SoldAddonId, values))
            Next
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.SavePolicies(cmd, _HostingId, SoldAddonId, values)
                    For Each change As KeyValuePair(Of String, JObject) In changes
                        Agent.ChangeObject("csuser", change.Key, change.Value)
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' The stored policies of the subscription (SoldAddonId 0) or of a sold add-on.
        ''' </summary>
        Private Function ReadPolicies(ByVal SoldAddonId As Integer) As Policies
            Dim result As New Policies
            Using reader As SqlDataReader = DBCore.OCS.GetPolicies(Nothing, _HostingId, SoldAddonId)
                While reader.Read()
                    result.SetPolicy(DBCore.General.ToText(reader("PolicyType")), DBCore.General.ToText(reader("PolicyName")))
                End While
            End Using
            Return result
        End Function

        ''' <summary>
        ''' The policies a user with the given add-ons gets: the subscription's, each kind replaced by the add-ons'
        ''' that name one. The policies of one level (the subscription 0, or a sold add-on) can be given as Changed
        ''' in place of the stored ones (ChangedLevel -1: none).
        ''' </summary>
        Private Function EffectivePolicies(ByVal SoldAddonIds As List(Of Integer), ByVal ChangedLevel As Integer, ByVal Changed As Dictionary(Of String, String)) As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)(If(ChangedLevel = 0, Changed, ReadPolicies(0).ToDictionary()), StringComparer.OrdinalIgnoreCase)
            For Each id As Integer In SoldAddonIds
                For Each policy As KeyValuePair(Of String, String) In If(ChangedLevel = id, Changed, ReadPolicies(id).ToDictionary())
                    If policy.Value.Length > 0 Then result(policy.Key) = policy.Value
                Next
            Next
            Return result
        End Function

#End Region

#Region "Resources"

        ''' <summary>
        ''' The subscription's resources with what is in use of each.
        ''' </summary>
        Public Function GetSubscriptionResources() As List(Of ResourceInfo)
            Return WithUse(ReadResources(DBCore.OCS.GetSubscriptionResources(Nothing, _HostingId, _PackageId)), Nothing)
        End Function

        ''' <summary>
        ''' The resources of one unit of a sold add-on of the subscription, with what is in use of each.
        ''' </summary>
        Public Function GetAddonResources(ByVal SoldAddonId As Integer) As List(Of ResourceInfo)
            Dim addon As SoldAddonInfo = OwnAddon(SoldAddonId)
            Return WithUse(ReadResources(DBCore.OCS.GetSoldAddOnResources(Nothing, SoldAddonId)), addon)
        End Function

        ''' <summary>
        ''' Sets the subscription's own quantities of resources (-1: unlimited): users, Enterprise Voice users and
        ''' SIP domains. A quantity below what is in use is refused (ArgumentOutOfRangeException).
        ''' </summary>
        Public Sub SetSubscriptionResources(ByVal Resources As List(Of ResourceInfo))
            Dim checked As List(Of ResourceInfo) = CheckResources(Resources, Nothing)
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each resource As ResourceInfo In checked
                        DBCore.OCS.SaveSubscriptionResource(cmd, _HostingId, resource.ResourceId, resource.Quantity)
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' Sets a sold add-on's own users per unit (-1: unlimited). Fewer than its assigned users need is refused
        ''' (ArgumentOutOfRangeException).
        ''' </summary>
        Public Sub SetAddonResources(ByVal SoldAddonId As Integer, ByVal Resources As List(Of ResourceInfo))
            Dim addon As SoldAddonInfo = OwnAddon(SoldAddonId)
            Dim checked As List(Of ResourceInfo) = CheckResources(Resources, addon)
            DBCore.General.InTransaction(
                Sub(cmd)
                    For Each resource As ResourceInfo In checked
                        DBCore.OCS.SaveSoldAddOnResource(cmd, SoldAddonId, resource.ResourceId, resource.Quantity)
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' The quantity of a resource of the subscription, or of one unit of a sold add-on (SoldAddonId above 0);
        ''' 0 when it gives none, -1 unlimited.
        ''' </summary>
        Private Function ResourceQuantity(ByVal ResourceId As Integer, Optional ByVal SoldAddonId As Integer = 0) As Integer
            Dim resources As List(Of ResourceInfo) = ReadResources(If(SoldAddonId > 0,
                DBCore.OCS.GetSoldAddOnResources(Nothing, SoldAddonId), DBCore.OCS.GetSubscriptionResources(Nothing, _HostingId, _PackageId)))
            Dim resource As ResourceInfo = resources.FirstOrDefault(Function(r) r.ResourceId = ResourceId)
            Return If(resource Is Nothing, 0, resource.Quantity)
        End Function

        Private Shared Function ReadResources(ByVal Reader As SqlDataReader) As List(Of ResourceInfo)
            Return DBCore.General.ReadList(Reader, Function(row) New ResourceInfo With {
                .ResourceId = CInt(row("ResourceId")),
                .ResourceName = DBCore.General.ToText(row("ResourceName")),
                .Quantity = CInt(row("Quantity"))})
        End Function

        ''' <summary>
        ''' Fills in what is in use of each resource of the subscription, or of a sold add-on (Addon).
        ''' </summary>
        Private Function WithUse(ByVal Resources As List(Of ResourceInfo), ByVal Addon As SoldAddonInfo) As List(Of ResourceInfo)
            For Each resource As ResourceInfo In Resources
                resource.Used = ResourceUse(resource.ResourceId, Addon)
            Next
            Return Resources
        End Function

        Private Function ResourceUse(ByVal ResourceId As Integer, ByVal Addon As SoldAddonInfo) As Integer
            Select Case ResourceId
                Case UsersResource : Return DBCore.OCS.GetLyncUserCount(Nothing, _HostingId, False)
                Case EnterpriseVoiceUsersResource : Return DBCore.OCS.GetLyncUserCount(Nothing, _HostingId, True)
                Case SIPDomainsResource : Return GetDomains().Count
                Case UsersPerAddonUnitResource : Return If(Addon Is Nothing, 0, Addon.AssignedUsers)
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>
        ''' Checks resources to set on the subscription (Addon Nothing) or a sold add-on: each a Skype for Business
        ''' resource of that level, a quantity of -1 or more that covers what is in use.
        ''' </summary>
        Private Function CheckResources(ByVal Resources As List(Of ResourceInfo), ByVal Addon As SoldAddonInfo) As List(Of ResourceInfo)
            RequireActive()
            If Resources Is Nothing OrElse Resources.Count = 0 Then Throw New ArgumentNullException("Resources", "No resources were given.")
            For Each resource As ResourceInfo In Resources
                If resource Is Nothing Then Throw New ArgumentNullException("Resources", "A resource of the list is empty.")
                Dim name As String = DBCore.OCS.GetResourceName(resource.ResourceId, CInt(Utility.Constants.PackageTypes.Lync))
                If name Is Nothing OrElse (resource.ResourceId = UsersPerAddonUnitResource) <> (Addon IsNot Nothing) Then
                    Throw New ArgumentException("Resource " & resource.ResourceId & " is not a Skype for Business resource of " & If(Addon Is Nothing, "a subscription.", "an add-on."), "ResourceId")
                End If
                If resource.Quantity < -1 Then Throw New ArgumentOutOfRangeException("Quantity", name & ": " & resource.Quantity & " is not a quantity (-1 is unlimited).")
                Dim used As Integer = ResourceUse(resource.ResourceId, Addon)
                Dim allowed As Integer = If(Addon Is Nothing, resource.Quantity, resource.Quantity * Addon.Quantity)
                If resource.Quantity >= 0 AndAlso allowed < used Then
                    Throw New ArgumentOutOfRangeException("Quantity", name & ": " & used & " are in use, more than " & allowed & ".")
                End If
            Next
            Return Resources
        End Function

#End Region

#Region "DID specification"

        ''' <summary>
        ''' The subscription's DID specification.
        ''' </summary>
        Public Function GetSubscriptionDIDSpecification() As List(Of DIDSet)
            Return ReadDIDSets(0)
        End Function

        ''' <summary>
        ''' The DID specification of a sold add-on of the subscription.
        ''' </summary>
        Public Function GetAddonDIDSpecification(ByVal SoldAddonId As Integer) As List(Of DIDSet)
            OwnAddon(SoldAddonId)
            Return ReadDIDSets(SoldAddonId)
        End Function

        ''' <summary>
        ''' Replaces the subscription's DID specification (an empty list clears it). Each set needs a known country
        ''' and a quantity of 1 or more; two sets of the same country, area and number type are refused.
        ''' </summary>
        Public Sub SetSubscriptionDIDSpecification(ByVal DIDSets As List(Of DIDSet))
            RequireActive()
            If DIDSets Is Nothing Then Throw New ArgumentNullException("DIDSets", "No DID specification was given.")
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each didSet As DIDSet In DIDSets
                If didSet Is Nothing Then Throw New ArgumentNullException("DIDSets", "A DID set of the list is empty.")
                Using country As SqlDataReader = DBCore.OCS.GetCountryInformation(didSet.CountryId)
                    If Not country.HasRows Then Throw New ArgumentOutOfRangeException("CountryId", "A DID set has no known country (" & didSet.CountryId & ").")
                End Using
                If didSet.Quantity < 1 Then Throw New ArgumentOutOfRangeException("Quantity", "A DID set has a quantity of " & didSet.Quantity & "; it must be 1 or more.")
                If Not seen.Add(didSet.CountryId & "|" & Trimmed(didSet.Area) & "|" & Trimmed(didSet.NumberType)) Then
                    Throw New ArgumentException("Two DID sets have country " & didSet.CountryId & ", area """ & Trimmed(didSet.Area) & """ and number type """ & Trimmed(didSet.NumberType) & """.", "DIDSets")
                End If
            Next
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.DeleteDIDSets(cmd, _HostingId, 0)
                    For Each didSet As DIDSet In DIDSets
                        DBCore.OCS.InsertDIDSet(cmd, _HostingId, 0, didSet.CountryId, Trimmed(didSet.Area), Trimmed(didSet.NumberType), didSet.Quantity)
                    Next
                End Sub)
        End Sub

        Private Function ReadDIDSets(ByVal SoldAddonId As Integer) As List(Of DIDSet)
            Return DBCore.General.ReadList(DBCore.OCS.GetDIDSets(_HostingId, SoldAddonId), Function(row) New DIDSet With {
                .DIDSetId = CInt(row("DIDSetId")),
                .CountryId = CInt(row("CountryId")),
                .Area = DBCore.General.ToText(row("Area")),
                .NumberType = DBCore.General.ToText(row("NumberType")),
                .Quantity = CInt(row("Quantity"))})
        End Function

#End Region

    End Class

End Namespace
