Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.DataModels.OCS
Imports RendaVik.TalriRel.RemoteServer

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    Partial Public Class LyncManagement

#Region "Users"

        ''' <summary>
        ''' The subscription's users by SIP address.
        ''' </summary>
        Public Function GetUsers() As List(Of LyncUserSummary)
            Return DBCore.General.ReadList(DBCore.OCS.GetLyncUsers(Nothing, _HostingId), Function(row) New LyncUserSummary With {
                .LyncUserId = CInt(row("LyncUserId")),
                .SIPAddress = DBCore.General.ToText(row("SIPAddress")),
                .DisplayName = DBCore.General.ToText(row("DisplayName")),
                .PhoneNumber = DBCore.General.ToText(row("PhoneNumber")),
                .EnterpriseVoiceEnabled = CBool(row("EnterpriseVoiceEnabled")),
                .Enabled = CBool(row("IsEnabled"))})
        End Function

        ''' <summary>
        ''' A user of the subscription with its add-ons and the policies the Skype4B server gives it; the password
        ''' is never read back. A user of another subscription throws ArgumentException.
        ''' </summary>
        Public Function GetUser(ByVal LyncUserId As Integer) As LyncUser
            Dim user As LyncUser = ReadUser(LyncUserId)
            Dim onServer As JObject = Agent.FindObject("csuser", user.SIPAddress)
            For Each kind As String In user.Policies.ToDictionary().Keys
                user.Policies.SetPolicy(kind, RemoteServerClient.TextOf(onServer, kind))
            Next
            Return user
        End Function

        ''' <summary>
        ''' Adds a user to the subscription and to its organisation on the Skype4B server and returns its id. The
        ''' SIP address must be new and in one of the subscription's SIP domains (a name alone takes the default
        ''' one); the password must meet the password policy (Helper.VerifyPasswordPolicy); a phone number must
        ''' be a free number of the customer's phone group; the subscription's users and Enterprise Voice users
        ''' resources and each add-on's users must leave room for the user (InvalidOperationException).
        ''' </summary>
        Public Function AddLyncUser(ByVal LUser As LyncUser) As Integer
            RequireActive()
            If LUser Is Nothing Then Throw New ArgumentNullException("LUser", "No Skype4B user was given.")
            Dim sip As String = NewSIPAddress(LUser.SIPAddress)
            Dim displayName As String = UserDisplayName(LUser)
            If String.IsNullOrEmpty(LUser.Password) Then Throw New ArgumentNullException("Password", "The new user " & sip & " has no password.")
            Global.Helper.VerifyPasswordPolicy(CStr(_CompanyId), LUser.Password, "0", CStr(_HostedOrgId), 1)
            Dim number As OCSPhoneNumber = LineNumber(LUser.PhoneNumber, 0)
            Dim voice As Boolean = LUser.EnterpriseVoiceEnabled OrElse number IsNot Nothing
            Dim addons As List(Of Integer) = AddonIds(LUser.SoldAddonIds)
            CheckRoom(0, voice, addons)
            Dim fields As JObject = UserFields(LUser, displayName, number, voice, True, EffectivePolicies(addons, -1, Nothing))
            fields("password") = LUser.Password
            Dim id As Integer
            DBCore.General.InTransaction(
                Sub(cmd)
                    id = DBCore.OCS.InsertLyncUser(cmd, _HostingId, sip, Trimmed(LUser.FirstName), Trimmed(LUser.LastName), displayName, voice)
                    If number IsNot Nothing Then DBCore.OCS.SetPhoneNumberUser(cmd, number.PhoneNumberId, id)
                    DBCore.OCS.SetLyncUserAddons(cmd, id, addons)
                    Agent.CreateObject("csuser", sip, fields)
                End Sub)
            Return id
        End Function

        ''' <summary>
        ''' Changes a user of the subscription: names, line (blank: none; a new one must be a free number of the
        ''' customer's phone group), Enterprise Voice, enabled state and add-ons, here and on the Skype4B server.
        ''' The SIP address cannot be changed; the resources must leave room as for AddLyncUser.
        ''' </summary>
        Public Sub EditLyncUser(ByVal LUser As LyncUser)
            RequireActive()
            If LUser Is Nothing Then Throw New ArgumentNullException("LUser", "No Skype4B user was given.")
            Dim current As LyncUser = ReadUser(LUser.LyncUserId)
            If Not String.IsNullOrWhiteSpace(LUser.SIPAddress) AndAlso Not String.Equals(LUser.SIPAddress.Trim(), current.SIPAddress, StringComparison.OrdinalIgnoreCase) Then
                Throw New ArgumentException("The SIP address of user " & current.SIPAddress & " cannot be changed.", "SIPAddress")
            End If
            Dim displayName As String = UserDisplayName(LUser)
            Dim oldNumber As OCSPhoneNumber = If(current.PhoneNumber.Length = 0, Nothing, PhoneGroup.FindNumber(Nothing, current.PhoneNumber))
            Dim number As OCSPhoneNumber = LineNumber(LUser.PhoneNumber, current.LyncUserId)
            Dim voice As Boolean = LUser.EnterpriseVoiceEnabled OrElse number IsNot Nothing
            Dim addons As List(Of Integer) = AddonIds(LUser.SoldAddonIds)
            CheckRoom(current.LyncUserId, voice AndAlso Not current.EnterpriseVoiceEnabled, addons.Except(current.SoldAddonIds).ToList())
            Dim fields As JObject = UserFields(LUser, displayName, number, voice, LUser.Enabled, EffectivePolicies(addons, -1, Nothing))
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.UpdateLyncUser(cmd, current.LyncUserId, Trimmed(LUser.FirstName), Trimmed(LUser.LastName), displayName, voice, LUser.Enabled)
                    If oldNumber IsNot Nothing Then DBCore.OCS.SetPhoneNumberUser(cmd, oldNumber.PhoneNumberId, 0)
                    If number IsNot Nothing Then DBCore.OCS.SetPhoneNumberUser(cmd, number.PhoneNumberId, current.LyncUserId)
                    DBCore.OCS.SetLyncUserAddons(cmd, current.LyncUserId, addons)
                    Agent.ChangeObject("csuser", current.SIPAddress, fields)
                End Sub)
        End Sub

        ''' <summary>
        ''' Sets the password of a user of the subscription on the Skype4B server; it must meet the password policy.
        ''' </summary>
        Public Sub SetLyncUserPassword(ByVal LUser As LyncUser)
            RequireActive()
            If LUser Is Nothing Then Throw New ArgumentNullException("LUser", "No Skype4B user was given.")
            Dim current As LyncUser = ReadUser(LUser.LyncUserId)
            If String.IsNullOrEmpty(LUser.Password) Then Throw New ArgumentNullException("Password", "No new password was given for " & current.SIPAddress & ".")
            Global.Helper.VerifyPasswordPolicy(CStr(_CompanyId), LUser.Password, "0", CStr(_HostedOrgId), 1)
            Agent.ChangeObject("csuser", current.SIPAddress, New JObject(New JProperty("password", LUser.Password)))
        End Sub

        ''' <summary>
        ''' Removes a user of the subscription, here and on the Skype4B server; its line goes back to the
        ''' customer's phone group.
        ''' </summary>
        Public Sub RemoveLyncUser(ByVal LyncUserId As Integer)
            Dim current As LyncUser = ReadUser(LyncUserId)
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.DeleteLyncUser(cmd, current.LyncUserId)
                    If Agent.FindObject("csuser", current.SIPAddress) IsNot Nothing Then Agent.RemoveObject("csuser", current.SIPAddress)
                End Sub)
        End Sub

#End Region

#Region "User rules"

        ''' <summary>
        ''' A user of the subscription as the panel has it (no policies, no password); another id throws
        ''' ArgumentException.
        ''' </summary>
        Private Function ReadUser(ByVal LyncUserId As Integer) As LyncUser
            Dim user As LyncUser
            Using reader As SqlDataReader = DBCore.OCS.GetLyncUser(Nothing, LyncUserId)
                If Not reader.Read() OrElse CInt(reader("SubscriptionId")) <> _HostingId Then
                    Throw New ArgumentException("Skype4B user " & LyncUserId & " is not a user of subscription " & _HostingId & ".", "LyncUserId")
                End If
                user = New LyncUser With {
                    .LyncUserId = LyncUserId,
                    .SIPAddress = DBCore.General.ToText(reader("SIPAddress")),
                    .FirstName = DBCore.General.ToText(reader("FirstName")),
                    .LastName = DBCore.General.ToText(reader("LastName")),
                    .DisplayName = DBCore.General.ToText(reader("DisplayName")),
                    .PhoneNumber = DBCore.General.ToText(reader("PhoneNumber")),
                    .EnterpriseVoiceEnabled = CBool(reader("EnterpriseVoiceEnabled")),
                    .Enabled = CBool(reader("IsEnabled"))}
            End Using
            user.SoldAddonIds = DBCore.General.ReadList(DBCore.OCS.GetLyncUserAddons(Nothing, LyncUserId), Function(row) CInt(row("SoldAddOnId")))
            Return user
        End Function

        ''' <summary>
        ''' The SIP address of a new user (lower case): a name alone takes the default SIP domain; the domain must
        ''' be one of the subscription's, and the address must be in use nowhere.
        ''' </summary>
        Private Function NewSIPAddress(ByVal SIPAddress As String) As String
            Dim sip As String = If(SIPAddress, String.Empty).Trim().ToLowerInvariant()
            If sip.StartsWith("sip:") Then sip = sip.Substring(4)
            If sip.Length = 0 Then Throw New ArgumentNullException("SIPAddress", "The new user has no SIP address.")
            Dim domains As List(Of String) = GetDomains()
            If Not sip.Contains("@") Then
                If domains.Count = 0 Then Throw New InvalidOperationException("Subscription " & _HostingId & " has no SIP domain.")
                sip &= "@" & domains(0)
            End If
            Dim at As Integer = sip.LastIndexOf("@"c)
            If Not Regex.IsMatch(sip.Substring(0, at), "^[a-z0-9!#$%&'*+/=?^_`{|}~\-]+(\.[a-z0-9!#$%&'*+/=?^_`{|}~\-]+)*$") Then
                Throw New ArgumentException("""" & SIPAddress & """ is not a SIP address.", "SIPAddress")
            End If
            OwnDomain(domains, sip.Substring(at + 1))
            If DBCore.OCS.GetLyncUserIdBySIPAddress(Nothing, sip) <> 0 Then Throw New ArgumentException("The SIP address " & sip & " is in use already.", "SIPAddress")
            Return sip
        End Function

        ''' <summary>
        ''' The display name of a user: the one given, else first and last name; none throws.
        ''' </summary>
        Private Shared Function UserDisplayName(ByVal LUser As LyncUser) As String
            Dim name As String = Trimmed(LUser.DisplayName)
            If name.Length = 0 Then name = (Trimmed(LUser.FirstName) & " " & Trimmed(LUser.LastName)).Trim()
            If name.Length = 0 Then Throw New ArgumentNullException("DisplayName", "The user " & LUser.SIPAddress & " has no display name nor first and last name.")
            Return name
        End Function

        Private Shared Function Trimmed(ByVal Text As String) As String
            Return If(Text, String.Empty).Trim()
        End Function

        ''' <summary>
        ''' The number a user's line is to be, or Nothing for a blank one: it must be a number of the customer's
        ''' phone group that is no other user's line (ArgumentException).
        ''' </summary>
        Private Function LineNumber(ByVal PhoneNumber As String, ByVal LyncUserId As Integer) As OCSPhoneNumber
            If String.IsNullOrWhiteSpace(PhoneNumber) Then Return Nothing
            Dim number As OCSPhoneNumber = PhoneGroup.FindNumber(Nothing, PhoneNumber)
            Dim group As PhoneGroup = PhoneGroup.GetPhoneGroup(_CompanyId, _CustomerId)
            If number Is Nothing OrElse group Is Nothing OrElse number.PhoneGroupId <> group.PhoneGroupId Then
                Throw New ArgumentException("The number " & PhoneNumber.Trim() & " is not a number of the customer's phone group.", "PhoneNumber")
            End If
            If number.LyncUserId <> 0 AndAlso number.LyncUserId <> LyncUserId Then
                Throw New ArgumentException("The number " & number.PhoneNumber & " is assigned to another user already.", "PhoneNumber")
            End If
            Return number
        End Function

        ''' <summary>
        ''' The add-ons a user is to be assigned to, each once; one that is not a sold add-on of the subscription
        ''' throws ArgumentException.
        ''' </summary>
        Private Function AddonIds(ByVal SoldAddonIds As List(Of Integer)) As List(Of Integer)
            Dim ids As List(Of Integer) = If(SoldAddonIds, New List(Of Integer)).Distinct().ToList()
            For Each id As Integer In ids
                OwnAddon(id)
            Next
            Return ids
        End Function

        ''' <summary>
        ''' Checks there is room for a user (a new one when LyncUserId is 0): the users resource for a new user,
        ''' the Enterprise Voice users resource when it gets Enterprise Voice, each add-on it is newly assigned to.
        ''' </summary>
        Private Sub CheckRoom(ByVal LyncUserId As Integer, ByVal GetsVoice As Boolean, ByVal NewAddons As List(Of Integer))
            If LyncUserId = 0 Then CheckResourceRoom(UsersResource, DBCore.OCS.GetLyncUserCount(Nothing, _HostingId, False), "users")
            If GetsVoice Then CheckResourceRoom(EnterpriseVoiceUsersResource, DBCore.OCS.GetLyncUserCount(Nothing, _HostingId, True), "Enterprise Voice users")
            For Each addon As SoldAddonInfo In GetSoldAddons().Where(Function(a) NewAddons.Contains(a.SoldAddonId))
                Dim capacity As Integer = AddonCapacity(addon)
                If capacity >= 0 AndAlso addon.AssignedUsers >= capacity Then
                    Throw New InvalidOperationException("Sold add-on " & addon.SoldAddonId & " (" & addon.AddonName & ") has the " & capacity & " users it may have.")
                End If
            Next
        End Sub

        Private Sub CheckResourceRoom(ByVal ResourceId As Integer, ByVal Used As Integer, ByVal What As String)
            Dim limit As Integer = ResourceQuantity(ResourceId)
            If limit >= 0 AndAlso Used >= limit Then
                Throw New InvalidOperationException("Subscription " & _HostingId & " has the " & limit & " " & What & " it may have.")
            End If
        End Sub

        ''' <summary>
        ''' A user's object on the Skype4B server: organisation, names, line URI, Enterprise Voice, enabled state
        ''' and one field per policy kind ("" the global policy).
        ''' </summary>
        Private Function UserFields(ByVal LUser As LyncUser, ByVal DisplayName As String, ByVal Number As OCSPhoneNumber, ByVal Voice As Boolean,
                                    ByVal Enabled As Boolean, ByVal Policies As Dictionary(Of String, String)) As JObject
            Dim fields As New JObject(
                New JProperty("organization", _OrgName),
                New JProperty("displayName", DisplayName),
                New JProperty("firstName", Trimmed(LUser.FirstName)),
                New JProperty("lastName", Trimmed(LUser.LastName)),
                New JProperty("lineUri", If(Number Is Nothing, String.Empty, "tel:" & Number.PhoneNumber)),
                New JProperty("enterpriseVoiceEnabled", Voice),
                New JProperty("enabled", Enabled))
            For Each policy As KeyValuePair(Of String, String) In Policies
                fields(policy.Key) = policy.Value
            Next
            Return fields
        End Function

#End Region

    End Class

End Namespace
