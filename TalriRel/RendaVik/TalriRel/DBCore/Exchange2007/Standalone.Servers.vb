Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' The servers of the Exchange server groups (HB_tblExchangeServerGroupMembers), their Client Access
    ''' arrays (HB_tblExchangeCASArrays) and the names Outlook reaches them by.
    ''' </summary>
    Partial Public Class Standalone

#Region "Server group members"

        ''' <summary>
        ''' A server of a server group: SGMemberId, ServerGroupId, ServerAlias, ServerFQDN, CASExternalFQDN,
        ''' RPCVirtualDirectoryFQDN, IsActive and its group's ProviderId. No row for an unknown id.
        ''' </summary>
        Public Shared Function GetExchangeServerGroupMember(ByVal SGMemberId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT m.SGMemberId, m.ServerGroupId, m.ServerAlias, m.ServerFQDN, m.CASExternalFQDN, m.RPCVirtualDirectoryFQDN, m.IsActive, g.ProviderId " &
                "FROM HB_tblExchangeServerGroupMembers m INNER JOIN HB_tblExchangeServerGroups g ON g.ServerGroupId = m.ServerGroupId " &
                "WHERE m.SGMemberId = @SGMemberId",
                General.Param("@SGMemberId", General.ToInt(SGMemberId)))
        End Function

        ''' <summary>
        ''' The server group new organisations of a provider's packages are placed on: the active group of
        ''' that ProviderId, else the first active group; 0 when there is none.
        ''' </summary>
        Public Shared Function GetServerGroupForProvider(ByVal Cmd As SqlCommand, ByVal ProviderId As Integer) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT TOP 1 ServerGroupId FROM HB_tblExchangeServerGroups WHERE IsActive = 1 " &
                "ORDER BY CASE WHEN ProviderId = @ProviderId THEN 0 ELSE 1 END, ServerGroupId", General.Param("@ProviderId", ProviderId)))
        End Function

        ''' <summary>
        ''' The first active server of a server group (the one new organisations' mailboxes are placed on),
        ''' or 0 when the group has none.
        ''' </summary>
        Public Shared Function GetFirstActiveServerGroupMember(ByVal Cmd As SqlCommand, ByVal ServerGroupId As Integer) As Integer
            Return General.ToInt(General.ExecuteScalar(Cmd,
                "SELECT TOP 1 SGMemberId FROM HB_tblExchangeServerGroupMembers WHERE ServerGroupId = @ServerGroupId AND IsActive = 1 ORDER BY SGMemberId",
                General.Param("@ServerGroupId", ServerGroupId)))
        End Function

        ''' <summary>
        ''' The Client Access array of a server group in a hosting domain, or an empty string.
        ''' </summary>
        Public Shared Function GetCASArrayFQDN(ByVal Member As SGMember, ByVal ADDomainId As String) As String
            Return General.ToText(General.ExecuteScalar(Nothing,
                "SELECT TOP 1 CASArrayFQDN FROM HB_tblExchangeCASArrays WHERE ServerGroupId = @ServerGroupId AND ADDomainId = @ADDomainId ORDER BY CASArrayId",
                General.Param("@ServerGroupId", Member.ServerGroupId), General.Param("@ADDomainId", General.ToInt(ADDomainId))))
        End Function

        ''' <summary>
        ''' The server's FQDN and the RPC-over-HTTP proxy Outlook profiles of the domain's users use, as
        ''' "ServerFQDN↝proxy": the domain's Client Access array when it has one, else the server's RPC
        ''' virtual directory name, else its external Client Access name.
        ''' </summary>
        Public Shared Function GetRPCVirtualDirectoryFQDN(ByVal Member As SGMember, ByVal ADDomainId As String) As String
            Dim proxy As String = GetCASArrayFQDN(Member, ADDomainId)
            If proxy.Length = 0 Then proxy = Member.RPCVirtualDirectoryFQDN
            If proxy.Length = 0 Then proxy = Member.CASExternalFQDN
            Return Member.ServerFQDN & "↝" & proxy
        End Function

#End Region

#Region "Agents"

        ''' <summary>
        ''' The agent of a hosted Active Directory domain's directory and of the Exchange servers of its
        ''' organisations (ADDomain.AgentURL: the domain's own, else web.config RemoteAgentURL); with ADDomainId
        ''' 0 the installation's agent (RemoteAgentURL). No address at all throws ConfigurationErrorsException.
        ''' </summary>
        Public Shared Function GetDomainAgent(ByVal ADDomainId As Integer) As RemoteServer.RemoteServerClient
            Dim url As String
            If ADDomainId > 0 Then
                url = New ADDomain(CStr(ADDomainId)).AgentURL
            Else
                url = If(ConfigurationManager.AppSettings(ADDomain.RemoteAgentUrlSetting), String.Empty).Trim()
            End If
            If url.Length = 0 Then Throw New ConfigurationErrorsException("No agent address for the directory and Exchange servers: set " & ADDomain.RemoteAgentUrlSetting & " in web.config.")
            Return New RemoteServer.RemoteServerClient(url)
        End Function

        ''' <summary>
        ''' The agent of an Exchange organisation's servers: that of its hosted organisation's domain.
        ''' </summary>
        Public Shared Function GetOrganizationAgent(ByVal OrganizationId As Integer) As RemoteServer.RemoteServerClient
            Return GetDomainAgent(General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT h.ADDomainId FROM HB_tblExchangeOrganizations o INNER JOIN HB_tblHostedOrganizations h ON h.HostedOrgId = o.HostedOrgId WHERE o.OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", OrganizationId))))
        End Function

#End Region

        ''' <summary>
        ''' A server of an Exchange server group, read from HB_tblExchangeServerGroupMembers.
        ''' </summary>
        Public Class SGMember

            Public Property SGMemberId As Integer
            Public Property ServerGroupId As Integer
            Public Property ServerAlias As String = String.Empty
            Public Property ServerFQDN As String = String.Empty
            Public Property CASExternalFQDN As String = String.Empty
            Public Property RPCVirtualDirectoryFQDN As String = String.Empty
            Public Property ProviderId As Integer

            ''' <summary>
            ''' The server of the given id. With LoadDetails its row is read now (an unknown id throws an
            ''' exception whose message contains "No record found"); otherwise only the id is kept.
            ''' </summary>
            Public Sub New(ByVal SGMemberId As String, ByVal LoadDetails As Boolean)
                Me.SGMemberId = General.ToInt(SGMemberId)
                If Not LoadDetails Then Return
                Using dr As SqlDataReader = GetExchangeServerGroupMember(Me.SGMemberId)
                    If Not dr.Read() Then Throw New DataException("No record found: Exchange server " & SGMemberId & ".")
                    ServerGroupId = CInt(dr("ServerGroupId"))
                    ServerAlias = dr("ServerAlias").ToString()
                    ServerFQDN = dr("ServerFQDN").ToString()
                    CASExternalFQDN = dr("CASExternalFQDN").ToString()
                    RPCVirtualDirectoryFQDN = dr("RPCVirtualDirectoryFQDN").ToString()
                    ProviderId = CInt(dr("ProviderId"))
                End Using
            End Sub

        End Class

    End Class

End Namespace
