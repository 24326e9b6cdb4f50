Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.RemoteServer

''' <summary>
''' The panel's database with the API user of company 1 (ApiFixture) and the remote agent stand-in (stubs/RemoteAgent)
''' as the Skype4B server, with the panel's RemoteAgentURL pointed at it; Skype4B subscriptions of company 1 made on demand.
''' </summary>
Public Class LyncFixture
    Inherits ApiFixture
    Implements IDisposable

    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-agent-" & Guid.NewGuid().ToString("N") & ".json")
    Private ReadOnly _agentProcess As StandInProcess

    ''' <summary>The Skype4B server's agent, as the panel reaches it.</summary>
    Public ReadOnly Property Agent As RemoteServerClient

    Public Sub New()
        _agentProcess = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent", "TALRIREL_REMOTEAGENT_DLL"), $"--store ""{_store}""")
        Dim url = $"http://127.0.0.1:{_agentProcess.Port}/"
        PanelFixture.SetAppSetting("RemoteAgentURL", url)
        Agent = New RemoteServerClient(url)
    End Sub

    ''' <summary>Runs a statement and returns the first column of its first row (an INSERT's new id with
    ''' "; SELECT CAST(SCOPE_IDENTITY() AS INT)").</summary>
    Public Shadows Function Scalar(sql As String, ParamArray values As Object()) As Integer
        Using connection As New SqlClient.SqlConnection(ConnectionString), command As New SqlClient.SqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Return CInt(command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' A new customer of company 1 with a Skype4B subscription (returned: its id) on a package of users,
    ''' users, Enterprise Voice users and SIP domains as given, with its organisation and one SIP domain
    ''' "s&lt;id&gt;.example.test"; and a sold add-on ("Voice pack") of one unit of two users.
    ''' </summary>
    Public Function NewSubscription(Optional users As Integer = 5, Optional voiceUsers As Integer = 2) As Integer
        Dim customer = Scalar("INSERT INTO HB_tblCustomers (CompanyId, FirstName, LastName) VALUES (1, N'Lync', N'Customer'); SELECT CAST(SCOPE_IDENTITY() AS INT)")
        Dim package = Scalar("INSERT INTO HB_tblPackages (CompanyId, PackageTypeId, PackageName) VALUES (1, 18, N'Skype Basic'); SELECT CAST(SCOPE_IDENTITY() AS INT)")
        Execute("INSERT INTO HB_tblPackageResources (PackageId, ResourceId, Quantity) VALUES (@p0, 800, @p1)", package, users)
        Execute("INSERT INTO HB_tblPackageResources (PackageId, ResourceId, Quantity) VALUES (@p0, 802, @p1)", package, voiceUsers)
        Execute("INSERT INTO HB_tblPackageResources (PackageId, ResourceId, Quantity) VALUES (@p0, 803, 2)", package)
        Dim sold = Scalar("INSERT INTO HB_tblSoldPackages (PackageId, CustomerId, CompanyId, PGID, CycleId) VALUES (@p0, @p1, 1, 1, 4); SELECT CAST(SCOPE_IDENTITY() AS INT)", package, customer)
        Dim subscription = Scalar("INSERT INTO HB_tblSubscriptions (PackageTypeId, SoldPackageId, CustomerId, CompanyId, SubscriptionName, Status) " &
                                  "VALUES (18, @p0, @p1, 1, N'Skype', 1); SELECT CAST(SCOPE_IDENTITY() AS INT)", sold, customer)
        Execute("INSERT INTO HB_tblLyncHosting (SubscriptionId, OrgName) VALUES (@p0, @p1)", subscription, "org" & subscription)
        Execute("INSERT INTO HB_tblLyncSIPDomains (SubscriptionId, DomainName, IsDefault) VALUES (@p0, @p1, 1)", subscription, Domain(subscription))
        Dim addonType = Scalar("INSERT INTO HB_tblAddOnTypes (CompanyId, AddOnTypeName, PackageTypeId, PlanAddOn) VALUES (1, N'Voice pack', 18, 1); SELECT CAST(SCOPE_IDENTITY() AS INT)")
        Execute("INSERT INTO HB_tblAddOnTypeResources (AddOnTypeId, ResourceId, Quantity) VALUES (@p0, 801, 2)", addonType)
        Execute("INSERT INTO HB_tblSoldAddOns (AddOnTypeId, AccountId, CustomerId, CompanyId, Quantity) VALUES (@p0, @p1, @p2, 1, 1)", addonType, subscription, customer)
        Agent.CreateObject("sipdomain", Domain(subscription), New JObject(New JProperty("organization", "org" & subscription), New JProperty("isDefault", True)))
        Return subscription
    End Function

    ''' <summary>The SIP domain NewSubscription gives a subscription.</summary>
    Public Shared Function Domain(subscription As Integer) As String
        Return $"s{subscription}.example.test"
    End Function

    ''' <summary>Stops the agent and deletes its store, then stops the database.</summary>
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        DisposeWithAgent(_agentProcess, _store)
    End Sub
End Class
