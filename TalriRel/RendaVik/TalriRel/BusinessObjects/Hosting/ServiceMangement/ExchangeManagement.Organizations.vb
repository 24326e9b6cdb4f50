Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports ResponseType = RendaVik.TalriRel.Utility.Constants.ResponseType

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Exchange organisations and their accepted domains, and the choices a new mailbox offers.
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Organisations"

        ''' <summary>
        ''' The Exchange organisations of an Exchange subscription of the company's customer, by name. A
        ''' subscription of another company's customer has none.
        ''' </summary>
        Public Shared Function GetExchangeOrganizations(ByVal HostingId As Integer, ByVal CompanyId As Object) As List(Of ExchangeOrganization)
            ' Each row becomes one ExchangeOrganization. CInt and CDate throw on DBNull, so the
            ' query must return OrganizationId, ExchHostingId, HostedOrgID and CreatedDate filled
            ' in for every row. The subscription id is read from the ExchHostingId column, not
            ' from the HostingId argument.
            Dim result As New List(Of ExchangeOrganization)
            ' The company id reaches the query only through DBCore.General.ToInt, so the caller
            ' may pass it as any object. The query's rows limit the result to that company's
            ' subscriptions.
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetOrganizations(HostingId, DBCore.General.ToInt(CompanyId)).Rows
                result.Add(New ExchangeOrganization With {
                    .OrganizationId = CInt(row("OrganizationId")), .OrganizationName = row("OrganizationName").ToString(),
                    .HostingId = CInt(row("ExchHostingId")), .HostedOrgId = CInt(row("HostedOrgID")),
                    .DefaultDomain = row("DefaultDomain").ToString(), .CreatedDate = CDate(row("CreatedDate"))})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds an Exchange organisation to an Exchange subscription of the company's customer: the
        ''' organisation (ExOrg.OrganizationName, unique) is made on the subscription's Exchange server group
        ''' in the customer's hosted organisation ExOrg.HostedOrgId (0: the customer's first), with ExOrg.DefaultDomain as its first,
        ''' default accepted domain. AssociatedKey is the new OrganizationId.
        ''' </summary>
        Public Shared Function AddExchangeOrganization(ByVal ExOrg As ExchangeOrganization, ByVal HostingId As Integer, ByVal CompanyId As Object, ByVal AuditAccount As Object) As ResponseArguments
            ' The same title heads the refusal message and the audit text, so both name the same
            ' operation.
            Const Title As String = "Add Exchange organization"
            Dim response As ResponseArguments
            Try
                ' AddOrganization reports its input errors by throwing ArgumentException, and the
                ' agent reports its errors by throwing RemoteServerException. The Catch blocks
                ' below turn each kind into a refusal with its own response code, so no exception
                ' leaves this method.
                response = AddOrganization(ExOrg, HostingId, DBCore.General.ToInt(CompanyId), AuditAccount)
            Catch ex As RemoteServer.RemoteServerException
                ' A failure on the Exchange side becomes OperationFailed, with the server's
                ' message kept.
                response = Refused(Title, ResponseCodes.OperationFailed, ex.Message)
            Catch ex As ArgumentException
                ' Validation failures from AddOrganization arrive here and become InvalidInput.
                ' Subclasses such as ArgumentNullException land here too, because this Catch comes
                ' before the general one.
                response = Refused(Title, ResponseCodes.InvalidInput, ex.Message)
            Catch ex As Exception
                ' Any other exception still gives a response, with the Exception code, so the
                ' audit below runs on every path.
                response = Refused(Title, ResponseCodes.Exception, ex.Message)
            End Try
            ' The audit runs after success and after each kind of refusal. ResponseStatus chooses
            ' Success or Failure, and the message carries the response text, so a refused request
            ' is recorded together with its reason.
            Audit(Title & ": " & response.ResponseMessage, "Parameters: HostingId=" & HostingId & ", CompanyId=" & CStr(CompanyId),
                  EventItem.AddExchangeOrganization, If(response.ResponseStatus, ResponseType.Success, ResponseType.Failure), AuditAccount)
            Return response
        End Function

        ''' <summary>
        ''' Checks the input, resolves the server and the organisational unit, checks that name and
        ''' domain are unique, creates the objects on the Exchange side and only then writes the
        ''' database rows. Each refusal before the first CreateObject call returns with nothing made
        ''' on either side.
        ''' </summary>
        Private Shared Function AddOrganization(ByVal ExOrg As ExchangeOrganization, ByVal HostingId As Integer, ByVal CompanyId As Integer, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Add Exchange organization"
            If ExOrg Is Nothing Then Throw New ArgumentException("The organization is missing.")
            ' The name is trimmed before matching, so surrounding spaces are dropped, while the
            ' error message quotes the value as given.
            Dim name As String = If(ExOrg.OrganizationName, String.Empty).Trim()
            ' The name must start with a letter or digit and may go on with up to 63 letters,
            ' digits, spaces, dots, underscores or hyphens, so 1 to 64 characters. "Contoso Ltd"
            ' passes; "-Contoso" and an empty name fail.
            If Not Regex.IsMatch(name, "^[A-Za-z0-9][A-Za-z0-9 ._-]{0,63}$") Then Throw New ArgumentException("""" & ExOrg.OrganizationName & """ is not a valid organization name.")
            Dim domain As String = If(ExOrg.DefaultDomain, String.Empty).Trim().ToLowerInvariant()
            ' The domain is lower-cased before matching and needs at least two dot-separated
            ' labels of letters, digits and hyphens. " Mail.Example.COM" becomes
            ' "mail.example.com" and passes; "localhost" fails.
            If Not Regex.IsMatch(domain, "^[a-z0-9-]+(\.[a-z0-9-]+)+$") Then Throw New ArgumentException("""" & ExOrg.DefaultDomain & """ is not a valid domain name.")

            Dim customerId As Integer, serverGroupId As Integer
            ' A missing row means the subscription is not an Exchange subscription of this
            ' company, so the reader doubles as the ownership check.
            Using hosting As SqlDataReader = DBCore.Exchange2007.HMC40.GetExchangeHostingOfCompany(Nothing, HostingId, CompanyId)
                If Not hosting.Read() Then Return Refused(Title, ResponseCodes.Authorization_Failure, "The subscription " & HostingId & " is not an Exchange subscription of the current company.")
                If CBool(hosting("IsCancelled")) Then Return Refused(Title, ResponseCodes.OperationNotAllowed, "The subscription " & HostingId & " is cancelled.")
                customerId = CInt(hosting("CustomerId"))
                ' The server group is looked up from the subscription's provider while the reader
                ' is still open. A result of 0 is handled just below as "no group".
                serverGroupId = DBCore.Exchange2007.Standalone.GetServerGroupForProvider(Nothing, CInt(hosting("ProviderId")))
            End Using
            If serverGroupId = 0 Then Return Refused(Title, ResponseCodes.NoActiveServerFound, "No active Exchange server group.")
            ' The first active member of the group becomes the server the organisation is created
            ' on and recorded with.
            Dim memberId As Integer = DBCore.Exchange2007.Standalone.GetFirstActiveServerGroupMember(Nothing, serverGroupId)
            If memberId = 0 Then Return Refused(Title, ResponseCodes.NoActiveServerFound, "The Exchange server group " & serverGroupId & " has no active server.")

            Dim ouPath As String, adDomainId As Integer
            Dim hostedOrgId As Integer = ExOrg.HostedOrgId
            ' A HostedOrgId of 0 means "use the customer's first hosted organisation", i.e. the
            ' first row GetHostedOrgs returns for the customer.
            If hostedOrgId = 0 Then
                Dim units As DataTable = DBCore.ActiveDirectory.GetHostedOrgs(customerId, 0, 0)
                If units.Rows.Count = 0 Then Return Refused(Title, ResponseCodes.InvalidInput, "The subscription's customer has no hosted organization.")
                hostedOrgId = CInt(units.Rows(0)("HostedOrgId"))
            End If
            Using ou As SqlDataReader = DBCore.ActiveDirectory.GetHostedOrg(hostedOrgId)
                ' An explicitly given hosted organisation must still belong to the subscription's
                ' customer. OrElse skips reading CustomerID when there is no row.
                If Not ou.Read() OrElse CInt(ou("CustomerID")) <> customerId Then
                    Return Refused(Title, ResponseCodes.InvalidInput, "The hosted organization " & hostedOrgId & " is not one of the subscription's customer.")
                End If
                ' The LDAP path places the new organisation in the hosted organisation's unit, and
                ' the AD domain id chooses the agent that does the work.
                ouPath = ou("OULDAPURL").ToString()
                adDomainId = CInt(ou("ADDomainId"))
            End Using
            ' Both uniqueness checks run before any remote call, so a clash is refused with
            ' nothing yet created on the server.
            If DBCore.Exchange2007.HMC40.OrganizationNameExists(Nothing, name) Then Return Refused(Title, ResponseCodes.ServerNameNotAvailable, "An Exchange organization named " & name & " exists already.")
            ' GetDomainOrganizationId yields the owning organisation's id, or 0 when no
            ' organisation accepts the domain.
            If DBCore.Exchange2007.HMC40.GetDomainOrganizationId(Nothing, domain) <> 0 Then Return Refused(Title, ResponseCodes.UserDomainNameNotAvailable, "The domain " & domain & " is an accepted domain of another organization.")

            ' Gives the member's fully qualified server name for the create request.
            Dim server As New DBCore.Exchange2007.Standalone.SGMember(CStr(memberId), True)
            Dim agent As RemoteServer.RemoteServerClient = DBCore.Exchange2007.Standalone.GetDomainAgent(adDomainId)
            ' The organisation is created before its accepted domain because the domain request
            ' refers to it by name. The address book policy is named after the organisation, e.g.
            ' "Contoso Ltd ABP".
            agent.CreateObject("exchangeorganization", name, New JObject(
                New JProperty("organizationalUnit", ouPath), New JProperty("server", server.ServerFQDN),
                New JProperty("addressBookPolicy", name & " ABP"), New JProperty("customerId", customerId)))
            ' The first domain is always Authoritative and the default, without required TLS,
            ' whatever ExOrg otherwise carries.
            agent.CreateObject("accepteddomain", domain, New JObject(
                New JProperty("organization", name), New JProperty("domainType", "Authoritative"), New JProperty("default", True), New JProperty("requireTLS", False)))

            ' Assigned inside the lambda and read afterwards for the response key.
            Dim organizationId As Integer
            ' The organisation row and its first domain row are written in one transaction.
            ' InsertDomain needs the id that InsertOrganization returns, so the order is fixed.
            DBCore.General.InTransaction(Sub(cmd)
                                             organizationId = DBCore.Exchange2007.HMC40.InsertOrganization(cmd, HostingId, hostedOrgId, serverGroupId, memberId, name)
                                             DBCore.Exchange2007.HMC40.InsertDomain(cmd, organizationId, domain, "Authoritative", True)
                                         End Sub)
            ' The new OrganizationId is returned as a string in the associated key.
            Return Done(Title, "Exchange organization " & name & " added successfully.", CStr(organizationId))
        End Function

        ''' <summary>
        ''' Removes an Exchange organisation of the company's customer that holds no mailbox, contact or group
        ''' any more, with its accepted domains.
        ''' </summary>
        Public Shared Function RemoveExchangeOrganization(ByVal CompanyId As Object, ByVal OrganizationId As Integer, ByVal AuditAccount As Object) As ResponseArguments
            ' The lambda receives the organisation context for OrganizationId and the company, and
            ' returns the response.
            Return Run("Remove Exchange organization", OrganizationId, CompanyId, AuditAccount, EventItem.RemoveExchangeOrganization,
                Function(org)
                    ' Any remaining recipient blocks removal; nothing is touched on the server or
                    ' in the database before this check.
                    If DBCore.Exchange2007.HMC40.CountOrganizationRecipients(Nothing, org.OrganizationId) > 0 Then
                        Return Refused("Remove Exchange organization", ResponseCodes.OperationNotAllowed, "The organization " & org.OrganizationName & " still has mailboxes, contacts or groups.")
                    End If
                    Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(org)
                    ' Accepted domains are removed before the organisation they name. Each removal
                    ' is guarded by FindObject, so objects already gone on the server are skipped
                    ' and a repeated call can still finish.
                    For Each row As DataRow In DBCore.Exchange2007.HMC40.GetOrganizationDomains(Nothing, org.OrganizationId).Rows
                        If agent.FindObject("accepteddomain", row("DomainName").ToString()) IsNot Nothing Then agent.RemoveObject("accepteddomain", row("DomainName").ToString())
                    Next
                    If agent.FindObject("exchangeorganization", org.OrganizationName) IsNot Nothing Then agent.RemoveObject("exchangeorganization", org.OrganizationName)
                    ' The database rows go last, after the Exchange objects are gone.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.DeleteOrganization(cmd, org.OrganizationId))
                    Return Done("Remove Exchange organization", "Exchange organization " & org.OrganizationName & " removed successfully.")
                End Function)
        End Function

#End Region

#Region "Accepted domains"

        ''' <summary>
        ''' The accepted domains of an organisation of the company's customer, the default one first.
        ''' </summary>
        Public Shared Function GetExchangeDomains(ByVal OrganizationId As Integer, ByVal CompanyId As Object) As List(Of ExchangeDomain)
            ' The organisation is opened through the company id, so the domain list is read only
            ' for an organisation resolved for that company.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            Dim result As New List(Of ExchangeDomain)
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetOrganizationDomains(Nothing, org.OrganizationId).Rows
                result.Add(New ExchangeDomain With {
                    .OrganizationId = org.OrganizationId, .DomainName = row("DomainName").ToString(), .DomainType = row("DomainType").ToString(),
                    .IsDefault = CBool(row("IsDefault")), .RequireTLS = CBool(row("RequireTLS"))})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds an accepted domain (ExDomain.DomainName) to an organisation (ExDomain.OrganizationId). Its type
        ''' is DomainType when given, else ExDomain.DomainType; it becomes the default with MakeDefault,
        ''' ExDomain.IsDefault, or when the organisation has no default yet. A domain accepted by another
        ''' organisation is refused.
        ''' </summary>
        Public Shared Function AddExchangeDomain(ByVal ExDomain As ExchangeDomain, ByVal CompanyId As Object, ByVal AuditAccount As Object,
                                                 ByVal MakeDefault As Boolean, ByVal DomainType As String) As ResponseArguments
            Const Title As String = "Add Exchange domain"
            ' Only the organisation id is passed to Run up front; the domain itself is checked
            ' inside the lambda.
            Return Run(Title, If(ExDomain Is Nothing, 0, ExDomain.OrganizationId), CompanyId, AuditAccount, EventItem.AddExchangeOrganization,
                Function(org)
                    ' Normalised and checked the same way as an organisation's first domain.
                    Dim domain As String = If(ExDomain.DomainName, String.Empty).Trim().ToLowerInvariant()
                    If Not Regex.IsMatch(domain, "^[a-z0-9-]+(\.[a-z0-9-]+)+$") Then Throw New ArgumentException("""" & ExDomain.DomainName & """ is not a valid domain name.")
                    ' A non-empty DomainType argument overrides ExDomain.DomainType.
                    ' RequireDomainType gives the canonical spelling, e.g. "internalrelay" becomes
                    ' "InternalRelay", and a blank value becomes "Authoritative".
                    Dim kind As String = RequireDomainType(If(String.IsNullOrEmpty(DomainType), ExDomain.DomainType, DomainType))
                    ' Any owner counts, including this organisation, so adding a domain twice is
                    ' refused as well.
                    If DBCore.Exchange2007.HMC40.GetDomainOrganizationId(Nothing, domain) <> 0 Then
                        Return Refused(Title, ResponseCodes.UserDomainNameNotAvailable, "The domain " & domain & " is an accepted domain already.")
                    End If
                    ' Example: an organisation whose DefaultDomain is empty gets isDefault = True
                    ' even when MakeDefault and ExDomain.IsDefault are both False.
                    Dim isDefault As Boolean = MakeDefault OrElse ExDomain.IsDefault OrElse org.DefaultDomain.Length = 0
                    Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(org)
                    agent.CreateObject("accepteddomain", domain, New JObject(
                        New JProperty("organization", org.OrganizationName), New JProperty("domainType", kind),
                        New JProperty("default", isDefault), New JProperty("requireTLS", ExDomain.RequireTLS)))
                    ' After the new domain is created as default, the old default is switched off
                    ' on the server, so one default remains there. This is skipped when there was
                    ' no earlier default.
                    If isDefault AndAlso org.DefaultDomain.Length > 0 Then agent.ChangeObject("accepteddomain", org.DefaultDomain, New JObject(New JProperty("default", False)))
                    ' The row stores the same canonical type and default flag that were sent to
                    ' the server.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.InsertDomain(cmd, org.OrganizationId, domain, kind, isDefault))
                    Return Done(Title, "Domain " & domain & " added successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Makes an accepted domain of an organisation its default (the domain of new addresses).
        ''' </summary>
        Public Shared Function SetExchangeDomainAsDefault(ByVal ExDomain As ExchangeDomain, ByVal CompanyId As Object, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set Exchange domain as default"
            Return Run(Title, If(ExDomain Is Nothing, 0, ExDomain.OrganizationId), CompanyId, AuditAccount, EventItem.EditExchangeOrganization,
                Function(org)
                    ' Throws ArgumentException unless the domain is one of this organisation's
                    ' accepted domains, and returns it lower-cased.
                    Dim domain As String = RequireOrganizationDomain(org, ExDomain.DomainName)
                    Dim agent As RemoteServer.RemoteServerClient = ExchangeManagement.Agent(org)
                    ' The old default is cleared only when it is a different domain. Setting the
                    ' current default again reduces to one change that sets it to True.
                    If org.DefaultDomain.Length > 0 AndAlso Not String.Equals(org.DefaultDomain, domain, StringComparison.OrdinalIgnoreCase) Then
                        agent.ChangeObject("accepteddomain", org.DefaultDomain, New JObject(New JProperty("default", False)))
                    End If
                    agent.ChangeObject("accepteddomain", domain, New JObject(New JProperty("default", True)))
                    ' The database follows the server changes, in a transaction of its own.
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.SetDefaultDomain(cmd, org.OrganizationId, domain))
                    Return Done(Title, "Domain " & domain & " is now the default domain.")
                End Function)
        End Function

        ''' <summary>
        ''' Changes the type of an accepted domain (ExDomain.DomainType: Authoritative, InternalRelay,
        ''' ExternalRelay) and whether mail relayed for it needs TLS.
        ''' </summary>
        Public Shared Function UpdateExchangeDomainType(ByVal ExDomain As ExchangeDomain, ByVal CompanyId As Object, ByVal AuditAccount As Object, ByVal RequireTLS As Boolean) As ResponseArguments
            Const Title As String = "Update Exchange domain type"
            Return Run(Title, If(ExDomain Is Nothing, 0, ExDomain.OrganizationId), CompanyId, AuditAccount, EventItem.EditExchangeOrganization,
                Function(org)
                    ' The domain must belong to this organisation before its type or TLS setting
                    ' changes.
                    Dim domain As String = RequireOrganizationDomain(org, ExDomain.DomainName)
                    ' Unlike AddExchangeDomain there is no override argument; a blank
                    ' ExDomain.DomainType becomes "Authoritative".
                    Dim kind As String = RequireDomainType(ExDomain.DomainType)
                    ' Type and TLS flag are sent in one change; RequireTLS comes from the
                    ' argument, not from ExDomain.
                    Agent(org).ChangeObject("accepteddomain", domain, New JObject(New JProperty("domainType", kind), New JProperty("requireTLS", RequireTLS)))
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.UpdateDomainType(cmd, org.OrganizationId, domain, kind, RequireTLS))
                    Return Done(Title, "Domain " & domain & " is now " & kind & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Removes an accepted domain of an organisation. The default domain, and a domain an address of the
        ''' organisation still uses, are refused.
        ''' </summary>
        Public Shared Function RemoveExchangeDomain(ByVal ExDomain As ExchangeDomain, ByVal CompanyId As Object, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Remove Exchange domain"
            Return Run(Title, If(ExDomain Is Nothing, 0, ExDomain.OrganizationId), CompanyId, AuditAccount, EventItem.RemoveExchangeOrganization,
                Function(org)
                    Dim domain As String = RequireOrganizationDomain(org, ExDomain.DomainName)
                    ' Compared ignoring case, since the stored default may differ in case from the
                    ' lower-cased input.
                    If String.Equals(domain, org.DefaultDomain, StringComparison.OrdinalIgnoreCase) Then
                        Return Refused(Title, ResponseCodes.OperationNotAllowed, "The default domain " & domain & " cannot be removed.")
                    End If
                    For Each r As Recipient In LoadRecipients(org)
                        If r.Kind <> "contact" AndAlso r.Addresses.Exists(Function(a) a.EndsWith("@" & domain, StringComparison.OrdinalIgnoreCase)) Then
                            Return Refused(Title, ResponseCodes.OperationNotAllowed, "The domain " & domain & " is still used by " & r.Name & ".")
                        End If
                    Next
                    ' There is no FindObject guard here, so a domain missing on the server
                    ' surfaces as the agent's error, and the row is then not deleted.
                    Agent(org).RemoveObject("accepteddomain", domain)
                    DBCore.General.InTransaction(Sub(cmd) DBCore.Exchange2007.HMC40.DeleteDomain(cmd, org.OrganizationId, domain))
                    Return Done(Title, "Domain " & domain & " removed successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' The domain in lower case when it is an accepted domain of the organisation; throws ArgumentException
        ''' otherwise.
        ''' </summary>
        Private Shared Function RequireOrganizationDomain(ByVal Org As OrganizationContext, ByVal DomainName As String) As String
            ' Trimmed and lower-cased to match how domains are stored by the add methods.
            Dim domain As String = If(DomainName, String.Empty).Trim().ToLowerInvariant()
            ' An empty name is rejected without a lookup. Otherwise the owning organisation's id
            ' must equal this organisation's; 0 (no owner) or another id both fail.
            If domain.Length = 0 OrElse DBCore.Exchange2007.HMC40.GetDomainOrganizationId(Nothing, domain) <> Org.OrganizationId Then
                ' The message quotes the name as given rather than the normalised form.
                Throw New ArgumentException("The domain " & DomainName & " is not an accepted domain of the organization " & Org.OrganizationName & ".")
            End If
            Return domain
        End Function

        ''' <summary>
        ''' The accepted spellings; RequireDomainType returns these exact strings whatever case the
        ''' caller used.
        ''' </summary>
        Private Shared ReadOnly DomainTypes As String() = {"Authoritative", "InternalRelay", "ExternalRelay"}

        Private Shared Function RequireDomainType(ByVal DomainType As String) As String
            ' A null, empty or whitespace-only type defaults to "Authoritative"; anything else is
            ' trimmed before matching.
            Dim text As String = If(String.IsNullOrWhiteSpace(DomainType), "Authoritative", DomainType.Trim())
            ' Case-insensitive lookup; Array.Find returns Nothing when no entry matches.
            Dim found As String = Array.Find(DomainTypes, Function(t) String.Equals(t, text, StringComparison.OrdinalIgnoreCase))
            ' The message lists all three valid types.
            If found Is Nothing Then Throw New ArgumentException("""" & DomainType & """ is not a domain type: use " & String.Join(", ", DomainTypes) & ".")
            Return found
        End Function

#End Region

#Region "Mailbox choices"

        ''' <summary>
        ''' The mailbox types a mailbox may be added as.
        ''' </summary>
        Public Shared ReadOnly MailboxTypes As String() = {"User Mailbox", "Shared Mailbox", "Room Mailbox", "Equipment Mailbox", "Linked Mailbox"}

        ''' <summary>
        ''' The mailbox types a mailbox may be added as.
        ''' </summary>
        Public Shared Function GetMailboxTypes() As String()
            ' A copy is returned because ReadOnly protects only the field's reference, not the
            ' array's elements.
            Return CType(MailboxTypes.Clone(), String())
        End Function

        ''' <summary>
        ''' The states a mailbox listing shows: Enabled and Disabled.
        ''' </summary>
        Public Shared Function GetMailboxStatus() As String()
            ' A new array is built on each call, so callers may change it freely.
            Return {"Enabled", "Disabled"}
        End Function

        ''' <summary>
        ''' The languages a mailbox may be set to (culture codes).
        ''' </summary>
        Public Shared Function GetMailboxLanguages() As String()
            ' The language codes come from the Code column, in the order the query returns them.
            Return (From row As DataRow In DBCore.Exchange2007.Common.GetMailboxLanguages().Rows Select CStr(row("Code"))).ToArray()
        End Function

        ''' <summary>
        ''' The time zones a mailbox may be set to (Windows time-zone ids).
        ''' </summary>
        Public Shared Function GetMailboxTimeZones() As String()
            Return (From row As DataRow In DBCore.Exchange2007.Common.GetMailboxTimeZones().Rows Select CStr(row("TimeZone"))).ToArray()
        End Function

        ''' <summary>
        ''' The mailbox databases of the organisation's server group new mailboxes may be placed in.
        ''' </summary>
        Public Shared Function GetAvailableMailboxDatabases(ByVal OrganizationId As Integer, ByVal CompanyId As Object) As String()
            ' The organisation is resolved through the company before its databases are listed.
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The database names come from the DatabaseName column of the organisation's available
            ' databases.
            Return (From row As DataRow In DBCore.Exchange2007.HMC40.GetAvailableMailboxDatabases(org.OrganizationId).Rows Select CStr(row("DatabaseName"))).ToArray()
        End Function

        ''' <summary>
        ''' The mailbox plans (templates) the organisation's Exchange servers offer it, by name.
        ''' </summary>
        Public Shared Function GetMailboxTemplates(ByVal OrganizationId As Integer, ByVal CompanyId As Object) As String()
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The plans are read from the Exchange side, filtered by the organisation's name, not
            ' from the database.
            Dim plans As List(Of JObject) = Agent(org).ListObjects("mailboxplan", New JObject(New JProperty("organization", org.OrganizationName)))
            ' Each plan's "name" value is extracted and the list is sorted by it, so callers get
            ' plan names in alphabetical order.
            Return (From plan In plans Let name = RemoteServer.RemoteServerClient.TextOf(plan, "name") Order By name Select name).ToArray()
        End Function

#End Region

    End Class

End Namespace
