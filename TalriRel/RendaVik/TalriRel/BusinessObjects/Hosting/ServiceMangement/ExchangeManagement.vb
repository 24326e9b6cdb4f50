Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventGroup = RendaVik.TalriRel.Utility.Constants.EventGroup
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem
Imports ResponseType = RendaVik.TalriRel.Utility.Constants.ResponseType

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Hosted Exchange management of the web methods and pages: the organisations of an Exchange
    ''' subscription with their accepted domains, and their mailboxes, mail contacts and distribution groups.
    ''' Every member takes the organisation and the caller's company: an organisation of another company's
    ''' customer is refused (ResponseCodes.Authorization_Failure; thrown by the members that read, returned
    ''' by those that change). The Exchange and Active Directory servers are commanded through their agent
    ''' (of the organisation's hosted Active Directory domain: DBCore.Exchange2007.Standalone.GetDomainAgent),
    ''' which keeps the directory and mail objects; the panel's
    ''' database records what was created there (DBCore.Exchange2007, DBCore.ActiveDirectory).
    ''' </summary>
    ''' <remarks>
    ''' The objects on the servers, by kind and id: "exchangeorganization" (the organisation's name),
    ''' "accepteddomain" (the domain), "mailbox" (the LDAP path of its directory user, an "aduser" of
    ''' RemoteServer.ActiveDirectory.HostedDirectory), "mailcontact" and "distributiongroup" (their LDAP paths).
    ''' Addresses are kept Exchange-style in "emailAddresses" ("SMTP:" the primary one, "smtp:" the others);
    ''' group members, permissions and delivery restrictions hold LDAP paths.
    ''' </remarks>
    Partial Public Class ExchangeManagement

#Region "Organisation access"

        ''' <summary>
        ''' An Exchange organisation as its members work on it (read from DBCore.Exchange2007.HMC40.GetOrganization).
        ''' </summary>
        Friend Class OrganizationContext
            Public OrganizationId As Integer
            Public OrganizationName As String
            Public ExchHostingId As Integer
            Public HostedOrgId As Integer
            Public CustomerId As Integer
            Public CompanyId As Integer
            Public SGMemberId As Integer
            Public ServerGroupId As Integer
            Public OULDAPURL As String
            Public ADDomainId As Integer
            Public UPNSuffix As String
            Public DefaultDomain As String
        End Class

        ''' <summary>
        ''' The organisation, when it belongs to a customer of the company; otherwise throws
        ''' AuthenticationException ("Authorization_Failure, …").
        ''' </summary>
        Friend Shared Function OpenOrganization(ByVal OrganizationId As Integer, ByVal CompanyId As Object) As OrganizationContext
            Using dr As SqlDataReader = DBCore.Exchange2007.HMC40.GetOrganizationOfCompany(Nothing, OrganizationId, DBCore.General.ToInt(CompanyId))
                If Not dr.Read() Then
                    Throw New AuthenticationException(ResponseCodes.Authorization_Failure.ToString() & ", the Exchange organization " & OrganizationId & " does not belong to the current company.")
                End If
                Return ReadOrganization(dr)
            End Using
        End Function

        ''' <summary>
        ''' An organisation of any company (for the work queued on it, whose company was checked when it was
        ''' queued); throws ArgumentException for an unknown organisation.
        ''' </summary>
        Friend Shared Function OpenOrganization(ByVal OrganizationId As Integer) As OrganizationContext
            Using dr As SqlDataReader = DBCore.Exchange2007.HMC40.GetOrganization(OrganizationId)
                If Not dr.Read() Then Throw New ArgumentException("There is no Exchange organization " & OrganizationId & ".")
                Return ReadOrganization(dr)
            End Using
        End Function

        Private Shared Function ReadOrganization(ByVal dr As SqlDataReader) As OrganizationContext
                Return New OrganizationContext With {
                    .OrganizationId = CInt(dr("OrganizationId")), .OrganizationName = dr("OrganizationName").ToString(),
                    .ExchHostingId = CInt(dr("ExchHostingId")), .HostedOrgId = CInt(dr("HostedOrgID")), .CustomerId = CInt(dr("CustomerId")),
                    .CompanyId = CInt(dr("CompanyId")), .SGMemberId = CInt(dr("SGMemberId")), .ServerGroupId = CInt(dr("ServerGroupId")),
                    .OULDAPURL = dr("OULDAPURL").ToString(), .ADDomainId = CInt(dr("ADDomainId")), .UPNSuffix = dr("UPNSuffix").ToString(),
                    .DefaultDomain = dr("DefaultDomain").ToString()}
        End Function

        ''' <summary>
        ''' The agent of the Exchange and Active Directory servers of an organisation (of its hosted domain).
        ''' </summary>
        Friend Shared Function Agent(ByVal Org As OrganizationContext) As RemoteServer.RemoteServerClient
            Return DBCore.Exchange2007.Standalone.GetDomainAgent(Org.ADDomainId)
        End Function

        ''' <summary>
        ''' Runs a change of an organisation and returns its response: an organisation of another company is
        ''' refused with Authorization_Failure, a request the servers refuse gives OperationFailed with their
        ''' message, a thrown ArgumentException InvalidInput, any other error Exception. The outcome is written
        ''' to the audit log (EventGroup Exchange, the given item) with the caller's audit account.
        ''' </summary>
        Friend Shared Function Run(ByVal Title As String, ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal AuditAccount As Object,
                                   ByVal Item As EventItem, ByVal Work As Func(Of OrganizationContext, ResponseArguments)) As ResponseArguments
            Dim response As ResponseArguments
            Try
                response = Work(OpenOrganization(OrganizationId, CompanyId))
            Catch ex As AuthenticationException
                response = New ResponseArguments(Title, ResponseCodes.Authorization_Failure, ex.Message, False)
            Catch ex As RemoteServer.RemoteServerException
                response = New ResponseArguments(Title, ResponseCodes.OperationFailed, ex.Message, False)
            Catch ex As ArgumentException
                response = New ResponseArguments(Title, ResponseCodes.InvalidInput, ex.Message, False)
            Catch ex As Exception
                response = New ResponseArguments(Title, ResponseCodes.Exception, ex.Message, False)
            End Try
            Audit(Title & ": " & response.ResponseMessage, "Parameters: OrganizationId=" & OrganizationId & ", CompanyId=" & CStr(CompanyId) & ", Result=" & response.ResponseCode.ToString(),
                  Item, If(response.ResponseStatus, ResponseType.Success, ResponseType.Failure), AuditAccount)
            Return response
        End Function

        ''' <summary>
        ''' A successful response.
        ''' </summary>
        Friend Shared Function Done(ByVal Title As String, ByVal Message As String, Optional ByVal Key As String = "") As ResponseArguments
            Return New ResponseArguments(Title, ResponseCodes.Success, Message, True, Key)
        End Function

        ''' <summary>
        ''' A refused request: the code and the reason.
        ''' </summary>
        Friend Shared Function Refused(ByVal Title As String, ByVal Code As ResponseCodes, ByVal Message As String) As ResponseArguments
            Return New ResponseArguments(Title, Code, Message, False)
        End Function

        ''' <summary>
        ''' Writes an Exchange audit entry; a failing write is ignored (the operation's outcome stands).
        ''' </summary>
        Friend Shared Sub Audit(ByVal Title As String, ByVal Details As String, ByVal Item As EventItem, ByVal Outcome As ResponseType, ByVal AuditAccount As Object)
            Try
                DBCore.SystemSettings.InsertAuditLog(Date.Now, EventGroup.Exchange, Item, Title, Title & " " & Details, Outcome, AuditAccount)
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Recipients of an organisation"

        ''' <summary>
        ''' A recipient of an organisation as the panel recorded it: kind (mailbox, group, contact), row id,
        ''' LDAP path (DN), primary address, UPN (mailboxes), display name and type detail.
        ''' </summary>
        Friend Class Recipient
            Public Kind As String
            Public Id As Integer
            Public DN As String
            Public Address As String
            Public UPN As String = String.Empty
            Public Name As String
            Public Detail As String = String.Empty
            Public Addresses As New List(Of String)
        End Class

        ''' <summary>
        ''' The mailboxes, groups and contacts of an organisation with every address recorded for them.
        ''' </summary>
        Friend Shared Function LoadRecipients(ByVal Org As OrganizationContext) As List(Of Recipient)
            Dim result As New List(Of Recipient)
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetMailboxes(Org.OrganizationId, "", "").Rows
                result.Add(New Recipient With {.Kind = "mailbox", .Id = CInt(row("MailboxID")), .DN = row("UserLDAPUrl").ToString(),
                    .Address = row("EmailAddress").ToString(), .UPN = row("UPN").ToString(), .Name = row("MailboxDisplayName").ToString(),
                    .Detail = row("MailboxType").ToString()})
            Next
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetDistributionLists(Org.OrganizationId, "", "").Rows
                result.Add(New Recipient With {.Kind = "group", .Id = CInt(row("DistListId")), .DN = row("LDAPGroup").ToString(),
                    .Address = row("EmailAddress").ToString(), .Name = row("DistListName").ToString(), .Detail = row("DistributionListType").ToString()})
            Next
            For Each row As DataRow In DBCore.Exchange2007.HMC40.GetOrganizationMailContacts(Org.OrganizationId, "").Rows
                result.Add(New Recipient With {.Kind = "contact", .Id = CInt(row("MailContactID")), .DN = row("ContactLDAPUrl").ToString(),
                    .Address = row("ExternalEmailAddress").ToString(), .Name = row("MailContactDisplayName").ToString(),
                    .Detail = If(CBool(row("IsMailContact")), "contact", "mailuser")})
            Next
            For Each r As Recipient In result
                r.Addresses.Add(r.Address)
                r.Addresses.AddRange(DBCore.Exchange2007.HMC40.GetRecipientAddresses(Nothing, r.Kind, r.Id))
                If r.UPN.Length > 0 Then r.Addresses.Add(r.UPN)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The recipient of an organisation with that address (primary, other, or a mailbox's UPN), or Nothing.
        ''' </summary>
        Friend Shared Function FindRecipient(ByVal Recipients As List(Of Recipient), ByVal Address As String) As Recipient
            Dim wanted As String = If(Address, String.Empty).Trim()
            If wanted.Length = 0 Then Return Nothing
            Return Recipients.Find(Function(r) r.Addresses.Exists(Function(a) String.Equals(a, wanted, StringComparison.OrdinalIgnoreCase)))
        End Function

        ''' <summary>
        ''' The recipient of an organisation with that address; throws ArgumentException naming the address
        ''' when there is none.
        ''' </summary>
        Friend Shared Function RequireRecipient(ByVal Recipients As List(Of Recipient), ByVal Address As String) As Recipient
            Dim found As Recipient = FindRecipient(Recipients, Address)
            If found Is Nothing Then Throw New ArgumentException("The organization has no recipient " & Address & ".")
            Return found
        End Function

        ''' <summary>
        ''' The primary addresses of the recipients whose LDAP paths are listed (paths of no recipient
        ''' are left out).
        ''' </summary>
        Friend Shared Function AddressesOf(ByVal Recipients As List(Of Recipient), ByVal DNs As IEnumerable(Of String)) As List(Of String)
            Dim result As New List(Of String)
            For Each dn As String In DNs
                Dim r As Recipient = Recipients.Find(Function(x) String.Equals(x.DN, dn, StringComparison.OrdinalIgnoreCase))
                If r IsNot Nothing Then result.Add(r.Address)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The primary address of the recipient at an LDAP path, or an empty string (no recipient there).
        ''' </summary>
        Friend Shared Function AddressOfDN(ByVal Recipients As List(Of Recipient), ByVal DN As String) As String
            Return AddressesOf(Recipients, {DN}).DefaultIfEmpty(String.Empty).First()
        End Function

        ''' <summary>
        ''' The LDAP paths of the recipients of the addresses; an unknown address throws ArgumentException.
        ''' </summary>
        Friend Shared Function DNsOf(ByVal Recipients As List(Of Recipient), ByVal Addresses As IEnumerable(Of String)) As JArray
            Dim result As New JArray()
            If Addresses Is Nothing Then Return result
            For Each address As String In Addresses
                If String.IsNullOrWhiteSpace(address) Then Continue For
                Dim dn As String = RequireRecipient(Recipients, address).DN
                If Not result.Any(Function(t) String.Equals(t.ToString(), dn, StringComparison.OrdinalIgnoreCase)) Then result.Add(dn)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The text values of an array field of a server object (none when the field is missing).
        ''' </summary>
        Friend Shared Function TextList(ByVal Obj As JObject, ByVal Field As String) As List(Of String)
            Dim result As New List(Of String)
            Dim value As JToken = If(Obj Is Nothing, Nothing, Obj.GetValue(Field, StringComparison.OrdinalIgnoreCase))
            If value IsNot Nothing AndAlso value.Type = JTokenType.Array Then
                For Each item As JToken In CType(value, JArray)
                    result.Add(item.ToString())
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' A Boolean field of a server object (False when missing).
        ''' </summary>
        Friend Shared Function Flag(ByVal Obj As JObject, ByVal Field As String) As Boolean
            Dim value As JToken = If(Obj Is Nothing, Nothing, Obj.GetValue(Field, StringComparison.OrdinalIgnoreCase))
            Return value IsNot Nothing AndAlso value.Type = JTokenType.Boolean AndAlso CBool(value)
        End Function

        ''' <summary>
        ''' A whole-number field of a server object (the default when missing).
        ''' </summary>
        Friend Shared Function Number(ByVal Obj As JObject, ByVal Field As String, Optional ByVal DefaultValue As Integer = 0) As Integer
            Dim value As JToken = If(Obj Is Nothing, Nothing, Obj.GetValue(Field, StringComparison.OrdinalIgnoreCase))
            If value Is Nothing OrElse value.Type = JTokenType.Null Then Return DefaultValue
            Return CInt(value)
        End Function

        ''' <summary>
        ''' The LDAP path of an object in a container: "LDAP://CN=Name,OU=…" for the relative name
        ''' "CN=Name" in the container "LDAP://OU=…" (a container "LDAP://host/OU=…" keeps its host).
        ''' </summary>
        Friend Shared Function ChildLDAPURL(ByVal ContainerLDAPURL As String, ByVal RelativeName As String) As String
            Dim container As String = If(ContainerLDAPURL, String.Empty)
            Dim prefix As String = "LDAP://"
            If container.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
                Dim slash As Integer = container.IndexOf("/"c, prefix.Length)
                Dim equals As Integer = container.IndexOf("="c, prefix.Length)
                If slash > 0 AndAlso (equals < 0 OrElse slash < equals) Then prefix = container.Substring(0, slash + 1)
                container = container.Substring(prefix.Length)
            End If
            Return prefix & RelativeName & If(container.Length = 0, String.Empty, "," & container)
        End Function

        ''' <summary>
        ''' A directory name's relative part for a display name: commas, plus signs and quotes escaped.
        ''' </summary>
        Friend Shared Function EscapeRDN(ByVal Name As String) As String
            Return Regex.Replace(If(Name, String.Empty).Trim(), "([,+""\\<>;=#])", "\$1")
        End Function

#End Region

#Region "Address rules"

        ''' <summary>
        ''' A valid e-mail address in lower case; throws ArgumentException otherwise.
        ''' </summary>
        Friend Shared Function RequireAddress(ByVal Address As String, ByVal What As String) As String
            Dim text As String = If(Address, String.Empty).Trim().ToLowerInvariant()
            If Not Regex.IsMatch(text, "^[a-z0-9!#$%&'*+/=?^_`{|}~.-]+@[a-z0-9-]+(\.[a-z0-9-]+)+$") Then
                Throw New ArgumentException(What & " """ & Address & """ is not a valid e-mail address.")
            End If
            Return text
        End Function

        ''' <summary>
        ''' Checks that an address is on an accepted domain of the organisation and that no recipient uses
        ''' it yet; throws ArgumentException otherwise. Returns the address in lower case.
        ''' </summary>
        Friend Shared Function RequireFreeOrganizationAddress(ByVal Org As OrganizationContext, ByVal Address As String, ByVal What As String) As String
            Dim text As String = RequireAddress(Address, What)
            Dim domain As String = text.Substring(text.IndexOf("@"c) + 1)
            If DBCore.Exchange2007.HMC40.GetDomainOrganizationId(Nothing, domain) <> Org.OrganizationId Then
                Throw New ArgumentException("The domain " & domain & " of " & text & " is not an accepted domain of the organization " & Org.OrganizationName & ".")
            End If
            Dim inUse As String = DBCore.Exchange2007.Common.CheckAliasInUse(Org.OrganizationId, text, False, Nothing)
            If inUse.Length > 0 Then Throw New ArgumentException(inUse)
            Return text
        End Function

        ''' <summary>
        ''' The Exchange form of a recipient's addresses: "SMTP:" the primary one, "smtp:" the others.
        ''' </summary>
        Friend Shared Function ProxyAddresses(ByVal Primary As String, ByVal Others As IEnumerable(Of String)) As JArray
            Dim result As New JArray("SMTP:" & Primary)
            For Each address As String In Others
                If Not String.Equals(address, Primary, StringComparison.OrdinalIgnoreCase) Then result.Add("smtp:" & address)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The addresses of a server object's "emailAddresses" other than its primary one.
        ''' </summary>
        Friend Shared Function SecondaryAddresses(ByVal Obj As JObject) As List(Of String)
            Dim result As New List(Of String)
            For Each proxy As String In TextList(Obj, "emailAddresses")
                If proxy.StartsWith("smtp:", StringComparison.Ordinal) Then result.Add(proxy.Substring(5))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The addresses of a server object, the primary one first, each made by Make (the address, whether
        ''' it is the primary one).
        ''' </summary>
        Friend Shared Function AddressList(Of T)(ByVal Obj As JObject, ByVal Make As Func(Of String, Boolean, T)) As List(Of T)
            Dim result As New List(Of T) From {Make(RemoteServer.RemoteServerClient.TextOf(Obj, "primarySmtpAddress"), True)}
            For Each address As String In SecondaryAddresses(Obj)
                result.Add(Make(address, False))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds an address to a server object's addresses (with AsPrimary as its primary one, the old primary
        ''' then one of the others) and has Save keep the primary and the others. Name names the object in the
        ''' answer.
        ''' </summary>
        Friend Shared Function AddAddress(ByVal Title As String, ByVal Obj As JObject, ByVal Address As String, ByVal AsPrimary As Boolean, ByVal Name As String,
                                          ByVal Save As Action(Of String, List(Of String))) As ResponseArguments
            Dim primary As String = RemoteServer.RemoteServerClient.TextOf(Obj, "primarySmtpAddress")
            Dim others As List(Of String) = SecondaryAddresses(Obj)
            If AsPrimary Then
                others.Add(primary)
                primary = Address
            Else
                others.Add(Address)
            End If
            Save(primary, others)
            Return Done(Title, "Address " & Address & " added to " & Name & ".")
        End Function

        ''' <summary>
        ''' Takes an address other than the primary one out of a server object's addresses and has Save keep
        ''' the primary and the others left. Refused with PrimaryRefusal for the primary address, and with
        ''' Refusal when it is not Nothing; an ArgumentException with NotFound when the object has no such
        ''' address. Name names the object in the answer.
        ''' </summary>
        Friend Shared Function RemoveAddress(ByVal Title As String, ByVal Obj As JObject, ByVal Address As String, ByVal Name As String, ByVal PrimaryRefusal As String,
                                             ByVal Refusal As String, ByVal NotFound As String, ByVal Save As Action(Of String, List(Of String))) As ResponseArguments
            Dim primary As String = RemoteServer.RemoteServerClient.TextOf(Obj, "primarySmtpAddress")
            If String.Equals(Address, primary, StringComparison.OrdinalIgnoreCase) Then Return Refused(Title, ResponseCodes.OperationNotAllowed, PrimaryRefusal)
            If Refusal IsNot Nothing Then Return Refused(Title, ResponseCodes.OperationNotAllowed, Refusal)
            Dim others As List(Of String) = SecondaryAddresses(Obj)
            If others.RemoveAll(Function(a) String.Equals(a, Address, StringComparison.OrdinalIgnoreCase)) = 0 Then Throw New ArgumentException(NotFound)
            Save(primary, others)
            Return Done(Title, "Address " & Address & " removed from " & Name & ".")
        End Function

#End Region

    End Class

End Namespace
