Imports System.Configuration
Imports System.Reflection
Imports Xunit

''' <summary>
''' The SQL Server stand-in with a fresh database made from the panel's shipped schema and seed, and the
''' panel's "TalriRel" connection string pointed at it.
''' </summary>
Public Class PanelFixture
    Inherits SqlServerFixture

    ''' <summary>The collection of the test classes with a panel fixture (see PanelCollection).</summary>
    Public Const Collection = "Panel database"

    Public Sub New()
        MyBase.New(RepoPath("TalriRel/App_Data/TalriRel.sql"))
        Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("TalriRel")
        GetType(ConfigurationElement).GetField("readOnly", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(settings, False)
        settings.ConnectionString = ConnectionString
    End Sub

    ''' <summary>Points one of the panel's appSettings at a value for this test run.</summary>
    Public Shared Sub SetAppSetting(name As String, value As String)
        ' Mono makes ConfigurationManager.AppSettings anew from the elements of its Configuration at each read.
        Dim configSystem = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim configuration = CType(configSystem.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(configSystem), Configuration)
        Dim setting = configuration.AppSettings.Settings(name)
        GetType(ConfigurationElement).GetField("readOnly", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(setting, False)
        setting.Value = value
    End Sub

    ''' <summary>The first value a query on the panel's database gives (values as @p0, @p1 ...).</summary>
    Public Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using connection As New SqlClient.SqlConnection(ConnectionString), command As New SqlClient.SqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs a statement against the panel's database.</summary>
    Public Sub Execute(sql As String, ParamArray values As Object())
        Using connection As New SqlClient.SqlConnection(ConnectionString), command As New SqlClient.SqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The Dispose of a fixture with a remote agent stand-in: stops the agent, deletes its store file and the
    ''' folder of files it kept beside it (STORE.files), then stops the database.
    ''' </summary>
    Protected Sub DisposeWithAgent(agent As StandInProcess, store As String)
        agent.Dispose()
        IO.File.Delete(store)
        If IO.Directory.Exists(store & ".files") Then IO.Directory.Delete(store & ".files", True)
        MyBase.Dispose()
    End Sub
End Class

''' <summary>
''' The test classes whose fixture is a PanelFixture: the connection string the fixture points at its stand-in is
''' the one of the whole process, so these classes run one after another, each with its own fixture.
''' </summary>
<CollectionDefinition(PanelFixture.Collection)>
Public Class PanelCollection
End Class
