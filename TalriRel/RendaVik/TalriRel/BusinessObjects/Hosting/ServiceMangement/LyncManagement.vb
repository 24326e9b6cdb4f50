Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.DataModels.OCS
Imports RendaVik.TalriRel.RemoteServer

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Skype for Business (Lync) management of one subscription of a company: its SIP domains, users, policies,
    ''' resources, DID specification, sold add-ons and group jobs. The panel keeps them in its database
    ''' (DBCore.OCS) and commands the Skype4B server through the agent at the RemoteAgentURL setting, whose
    ''' objects are the organisation's SIP domains ("sipdomain", by domain), its users ("csuser", by SIP address)
    ''' and the server's policies ("cspolicy", by kind/name). LyncManagement.Users.vb holds the users,
    ''' LyncManagement.Policies.vb the policies, resources and DID specification.
    ''' </summary>
    ''' <remarks>
    ''' Input the caller got wrong is refused with ArgumentNullException (missing), ArgumentOutOfRangeException
    ''' (a number out of range) or ArgumentException; a change the subscription's state does not allow with
    ''' InvalidOperationException; a refusal of the Skype4B server with RemoteServerException.
    ''' </remarks>
    Partial Public Class LyncManagement

#Region "Resources"

        ''' <summary>
        ''' The Skype for Business resources (HB_tblResources): users, users per unit of an add-on, Enterprise
        ''' Voice users and SIP domains.
        ''' </summary>
        Friend Const UsersResource As Integer = 800
        Friend Const UsersPerAddonUnitResource As Integer = 801
        Friend Const EnterpriseVoiceUsersResource As Integer = 802
        Friend Const SIPDomainsResource As Integer = 803

#End Region

#Region "Construction"

        Private ReadOnly _CompanyId As Integer
        Private ReadOnly _HostingId As Integer
        Private ReadOnly _CustomerId As Integer
        Private ReadOnly _OrgName As String
        Private ReadOnly _HostedOrgId As Integer
        Private ReadOnly _IsCancelled As Boolean
        Private ReadOnly _SoldPackageId As Integer
        Private ReadOnly _PackageId As Integer
        Private ReadOnly _PackageName As String
        Private _Agent As RemoteServerClient

        ''' <summary>
        ''' Management of a Skype for Business subscription (HostingId) of the company. A subscription that is
        ''' not a Skype4B one with an organisation, or that belongs to another company, throws ArgumentException.
        ''' </summary>
        Public Sub New(ByVal CompanyId As Object, ByVal HostingId As Integer)
            _CompanyId = DBCore.General.ToInt(CompanyId)
            _HostingId = HostingId
            Using hosting As SqlDataReader = DBCore.OCS.GetLyncHosting(Nothing, HostingId)
                If Not hosting.Read() Then Throw New ArgumentException("Subscription " & HostingId & " is not a Skype for Business subscription.", "HostingId")
                If CInt(hosting("CompanyId")) <> _CompanyId Then
                    Throw New ArgumentException("Subscription " & HostingId & " does not belong to company " & _CompanyId & ".", "HostingId")
                End If
                _CustomerId = CInt(hosting("CustomerId"))
                _OrgName = DBCore.General.ToText(hosting("OrgName"))
                _HostedOrgId = DBCore.General.ToInt(hosting("HostedOrgId"))
                _IsCancelled = CBool(hosting("IsCancelled"))
                _SoldPackageId = DBCore.General.ToInt(hosting("SoldPackageId"))
                _PackageId = DBCore.General.ToInt(hosting("PackageId"))
                _PackageName = DBCore.General.ToText(hosting("PackageName"))
            End Using
        End Sub

        ''' <summary>
        ''' The agent of the Skype4B server.
        ''' </summary>
        Private ReadOnly Property Agent As RemoteServerClient
            Get
                If _Agent Is Nothing Then _Agent = New RemoteServerClient(ConfigurationManager.AppSettings("RemoteAgentURL"))
                Return _Agent
            End Get
        End Property

        ''' <summary>
        ''' Changes are refused on a cancelled subscription.
        ''' </summary>
        Private Sub RequireActive()
            If _IsCancelled Then Throw New InvalidOperationException("Subscription " & _HostingId & " is cancelled.")
        End Sub

#End Region

#Region "SIP domains"

        ''' <summary>
        ''' The subscription's SIP domains, the default one first.
        ''' </summary>
        Public Function GetDomains() As List(Of String)
            Return DBCore.General.ReadList(DBCore.OCS.GetSIPDomains(Nothing, _HostingId), Function(row) DBCore.General.ToText(row("DomainName")))
        End Function

        ''' <summary>
        ''' Adds a SIP domain to the subscription and to its organisation on the Skype4B server; the first domain
        ''' is the default whatever IsDefault says. A domain in use by any subscription, or one more than the
        ''' subscription's SIP domains resource allows, is refused.
        ''' </summary>
        Public Sub AddDomain(ByVal DomainName As String, ByVal IsDefault As Boolean)
            RequireActive()
            Dim domain As String = NormalizeDomain(DomainName)
            If DBCore.OCS.GetSIPDomainSubscriptionId(Nothing, domain) <> 0 Then Throw New ArgumentException("The SIP domain " & domain & " is in use already.", "DomainName")
            Dim domains As List(Of String) = GetDomains()
            Dim limit As Integer = ResourceQuantity(SIPDomainsResource)
            If limit >= 0 AndAlso domains.Count >= limit Then
                Throw New InvalidOperationException("Subscription " & _HostingId & " has the " & limit & " SIP domains it may have.")
            End If
            Dim makeDefault As Boolean = IsDefault OrElse domains.Count = 0
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.InsertSIPDomain(cmd, _HostingId, domain, makeDefault)
                    Agent.CreateObject("sipdomain", domain, New JObject(New JProperty("organization", _OrgName), New JProperty("isDefault", makeDefault)))
                    If makeDefault AndAlso domains.Count > 0 Then Agent.ChangeObject("sipdomain", domains(0), New JObject(New JProperty("isDefault", False)))
                End Sub)
        End Sub

        ''' <summary>
        ''' Makes one of the subscription's SIP domains its default.
        ''' </summary>
        Public Sub SetDomainAsDefault(ByVal DomainName As String)
            RequireActive()
            Dim domains As List(Of String) = GetDomains()
            Dim domain As String = OwnDomain(domains, DomainName)
            If String.Equals(domain, domains(0), StringComparison.OrdinalIgnoreCase) Then Return
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.SetDefaultSIPDomain(cmd, _HostingId, domain)
                    Agent.ChangeObject("sipdomain", domains(0), New JObject(New JProperty("isDefault", False)))
                    Agent.ChangeObject("sipdomain", domain, New JObject(New JProperty("isDefault", True)))
                End Sub)
        End Sub

        ''' <summary>
        ''' Removes a SIP domain of the subscription. A domain users' SIP addresses are in, or the default while
        ''' the subscription has others, is refused (InvalidOperationException).
        ''' </summary>
        Public Sub DeleteDomain(ByVal DomainName As String)
            RequireActive()
            Dim domains As List(Of String) = GetDomains()
            Dim domain As String = OwnDomain(domains, DomainName)
            Dim inDomain As Integer = GetUsers().Where(Function(u) u.SIPAddress.EndsWith("@" & domain, StringComparison.OrdinalIgnoreCase)).Count()
            If inDomain > 0 Then Throw New InvalidOperationException(inDomain & " Skype4B users have SIP addresses in " & domain & "; remove them first.")
            If domains.Count > 1 AndAlso String.Equals(domain, domains(0), StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException(domain & " is the default SIP domain; make another domain the default first.")
            End If
            DBCore.General.InTransaction(
                Sub(cmd)
                    DBCore.OCS.DeleteSIPDomain(cmd, _HostingId, domain)
                    Agent.RemoveObject("sipdomain", domain)
                End Sub)
        End Sub

        ''' <summary>
        ''' A domain name as stored (trimmed, lower case); one that is not a DNS name throws ArgumentException.
        ''' </summary>
        Private Shared Function NormalizeDomain(ByVal DomainName As String) As String
            Dim domain As String = If(DomainName, String.Empty).Trim().ToLowerInvariant()
            If domain.Length = 0 Then Throw New ArgumentNullException("DomainName", "No SIP domain was given.")
            If domain.Length > 253 OrElse Not Regex.IsMatch(domain, "^([a-z0-9]([a-z0-9\-]{0,61}[a-z0-9])?\.)+[a-z]{2,63}$") Then
                Throw New ArgumentException("""" & DomainName & """ is not a domain name.", "DomainName")
            End If
            Return domain
        End Function

        ''' <summary>
        ''' The subscription's domain of the given name; one it does not have throws ArgumentException.
        ''' </summary>
        Private Function OwnDomain(ByVal Domains As List(Of String), ByVal DomainName As String) As String
            Dim domain As String = NormalizeDomain(DomainName)
            If Not Domains.Contains(domain, StringComparer.OrdinalIgnoreCase) Then
                Throw New ArgumentException("Subscription " & _HostingId & " has no SIP domain " & domain & ".", "DomainName")
            End If
            Return domain
        End Function

#End Region

#Region "Sold add-ons and assignment"

        ''' <summary>
        ''' The add-ons sold on the subscription and not cancelled.
        ''' </summary>
        Public Function GetSoldAddons() As List(Of SoldAddonInfo)
            Return DBCore.General.ReadList(DBCore.OCS.GetSoldAddons(Nothing, _HostingId), Function(row) New SoldAddonInfo With {
                .SoldAddonId = CInt(row("SoldAddOnId")),
                .AddonTypeId = CInt(row("AddOnTypeId")),
                .AddonName = DBCore.General.ToText(row("AddOnTypeName")),
                .Quantity = CInt(row("Quantity")),
                .Status = CInt(row("Status")),
                .AssignedUsers = DBCore.General.ToInt(row("AssignedUsers"))})
        End Function

        ''' <summary>
        ''' What a new user can be given: the subscription's plan (users allowed by its users resource) and each
        ''' sold add-on (units sold times the users per unit it gives), with the users each has and can still take.
        ''' </summary>
        Public Function GetPackageAndAddonsForNewUserAssignment() As List(Of PlanAndAddons)
            Dim result As New List(Of PlanAndAddons)
            result.Add(Assignment(_SoldPackageId, _PackageName, False, ResourceQuantity(UsersResource), DBCore.OCS.GetLyncUserCount(Nothing, _HostingId, False)))
            For Each addon As SoldAddonInfo In GetSoldAddons()
                result.Add(Assignment(addon.SoldAddonId, addon.AddonName, True, AddonCapacity(addon), addon.AssignedUsers))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The free numbers of the customer's phone group, which a user can get as its line; none when the
        ''' customer has no phone group.
        ''' </summary>
        Public Function GetPhoneNumbersForAssignment() As List(Of OCSPhoneNumber)
            Dim group As PhoneGroup = PhoneGroup.GetPhoneGroup(_CompanyId, _CustomerId)
            If group Is Nothing Then Return New List(Of OCSPhoneNumber)
            Return PhoneGroup.ReadNumbers(DBCore.OCS.GetPhoneGroupNumbers(Nothing, group.PhoneGroupId, True))
        End Function

        Private Shared Function Assignment(ByVal Id As Integer, ByVal Name As String, ByVal IsAddon As Boolean, ByVal Quantity As Integer, ByVal Assigned As Integer) As PlanAndAddons
            Return New PlanAndAddons With {.Id = Id, .Name = Name, .IsAddon = IsAddon, .Quantity = Quantity, .Assigned = Assigned,
                                           .Available = If(Quantity < 0, -1, Math.Max(0, Quantity - Assigned))}
        End Function

        ''' <summary>
        ''' The users a sold add-on allows: units sold times the users per unit it gives (-1: unlimited).
        ''' </summary>
        Private Function AddonCapacity(ByVal Addon As SoldAddonInfo) As Integer
            Dim perUnit As Integer = ResourceQuantity(UsersPerAddonUnitResource, Addon.SoldAddonId)
            Return If(perUnit < 0, -1, perUnit * Addon.Quantity)
        End Function

        ''' <summary>
        ''' One of the subscription's sold add-ons; another id throws ArgumentException.
        ''' </summary>
        Private Function OwnAddon(ByVal SoldAddonId As Integer) As SoldAddonInfo
            Dim addon As SoldAddonInfo = GetSoldAddons().FirstOrDefault(Function(a) a.SoldAddonId = SoldAddonId)
            If addon Is Nothing Then Throw New ArgumentException("Sold add-on " & SoldAddonId & " is not an add-on of subscription " & _HostingId & ".", "SoldAddonId")
            Return addon
        End Function

#End Region

#Region "Group jobs"

        ''' <summary>
        ''' The state of one of the subscription's group jobs: its status, the items done of all, and why items
        ''' failed, e.g. "Completed: 2 of 2 done." An unknown job throws ArgumentException.
        ''' </summary>
        Public Function GetJobStatus(ByVal JobId As String) As String
            If String.IsNullOrWhiteSpace(JobId) Then Throw New ArgumentNullException("JobId", "No job id was given.")
            Using job As SqlDataReader = DBCore.OCS.GetLyncJob(_HostingId, JobId)
                If Not job.Read() Then Throw New ArgumentException("Subscription " & _HostingId & " has no job " & JobId.Trim() & ".", "JobId")
                Dim status As DBCore.Constants.GroupOperationStatus = CType(CInt(job("Status")), DBCore.Constants.GroupOperationStatus)
                Dim text As String = status.ToString() & ": " & CInt(job("Succeeded")) & " of " & CInt(job("Total")) & " done."
                Dim failed As Integer = CInt(job("Failed"))
                If failed > 0 Then
                    text &= " " & failed & " failed: " & String.Join("; ", DBCore.General.ToText(job("Errors")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
                End If
                Return text
            End Using
        End Function

        ''' <summary>
        ''' Queues a job that adds users, runs it, and returns its id (GetJobStatus). Each user is added as
        ''' AddLyncUser adds one; a user that cannot be added fails the job, not the others.
        ''' </summary>
        Public Function AddBulkLyncUser(ByVal Users As List(Of LyncUser)) As String
            If Users Is Nothing OrElse Users.Count = 0 Then Throw New ArgumentNullException("BLUsers", "No Skype4B users were given.")
            RequireActive()
            Dim jobId As String = Guid.NewGuid().ToString()
            DBCore.OCS.InsertLyncJob(jobId, _HostingId, BusinessObjects.Constants.SchedulerJobTypes.Scheduler_Lync_Add_User,
                                     String.Join("×", Users.Select(Function(u) If(u Is Nothing, String.Empty, u.SIPAddress))), Users.Count)
            Dim succeeded As Integer = 0
            Dim errors As New List(Of String)
            DBCore.OCS.UpdateLyncJob(jobId, DBCore.Constants.GroupOperationStatus.Running, 0, 0, String.Empty)
            For Each user As LyncUser In Users
                Try
                    AddLyncUser(user)
                    succeeded += 1
                Catch ex As Exception
                    errors.Add(If(user Is Nothing, "(empty)", user.SIPAddress) & ": " & ex.Message.Replace(vbCr, " ").Replace(vbLf, " "))
                End Try
                DBCore.OCS.UpdateLyncJob(jobId, DBCore.Constants.GroupOperationStatus.Running, succeeded, errors.Count, String.Join(vbLf, errors))
            Next
            DBCore.OCS.UpdateLyncJob(jobId, If(errors.Count = 0, DBCore.Constants.GroupOperationStatus.Completed, DBCore.Constants.GroupOperationStatus.Failed),
                                     succeeded, errors.Count, String.Join(vbLf, errors))
            Return jobId
        End Function

#End Region

    End Class

End Namespace
