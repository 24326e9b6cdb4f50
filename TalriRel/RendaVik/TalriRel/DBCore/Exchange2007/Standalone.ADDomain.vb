Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    Partial Public Class Standalone

        ''' <summary>
        ''' A hosted Active Directory domain (HB_tblADDomains): its names and the address of the agent of
        ''' its directory.
        ''' </summary>
        Public Class ADDomain

            ''' <summary>
            ''' The appSetting with the address of the installation's agent, for domains that name none.
            ''' </summary>
            Public Const RemoteAgentUrlSetting As String = "RemoteAgentURL"

            ''' <summary>
            ''' The domain's id.
            ''' </summary>
            Public ReadOnly Property ADDomainId As String

            ''' <summary>
            ''' The domain's DNS name (e.g. hosted.example).
            ''' </summary>
            Public ReadOnly Property DomainName As String

            ''' <summary>
            ''' The domain's NetBIOS name (e.g. HOSTED).
            ''' </summary>
            Public ReadOnly Property DomainNETBIOS As String

            ''' <summary>
            ''' The address of the agent of the domain's directory: the domain's own AgentURL, else the
            ''' appSetting RemoteAgentURL; "" when neither is set.
            ''' </summary>
            Public ReadOnly Property AgentURL As String

            ''' <summary>
            ''' Reads the domain's record. A domain that does not exist throws an exception whose message
            ''' contains "No record found".
            ''' </summary>
            Public Sub New(ByVal ADDomainId As String)
                Dim id As Integer = General.ToInt(ADDomainId)
                Using reader As SqlDataReader = General.ExecuteRequiredReader(Nothing, "AD domain " & id,
                        "SELECT DomainName, DomainNETBIOS, AgentURL FROM HB_tblADDomains WHERE ADDomainId = @ADDomainId",
                        General.Param("@ADDomainId", id))
                    reader.Read()
                    Me.ADDomainId = id.ToString()
                    Me.DomainName = General.ToText(reader("DomainName"))
                    Me.DomainNETBIOS = General.ToText(reader("DomainNETBIOS"))
                    Dim url As String = General.ToText(reader("AgentURL")).Trim()
                    If url.Length = 0 Then url = If(ConfigurationManager.AppSettings(RemoteAgentUrlSetting), String.Empty).Trim()
                    Me.AgentURL = url
                End Using
            End Sub

        End Class

    End Class

End Namespace
