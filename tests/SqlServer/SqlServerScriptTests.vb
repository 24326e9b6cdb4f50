Imports System.Data.SqlClient
Imports Xunit

''' <summary>The stand-in started with a database made from a T-SQL script, as later fixtures start it with the shipped schema.</summary>
Public Class StandInSchemaFixture
    Inherits SqlServerFixture

    Public Sub New()
        MyBase.New(RepoPath("tests/SqlServer/StandInSchema.sql"))
    End Sub
End Class

Public Class SqlServerScriptTests
    Implements IClassFixture(Of StandInSchemaFixture)

    Private ReadOnly _server As StandInSchemaFixture

    Public Sub New(server As StandInSchemaFixture)
        _server = server
    End Sub

    <Fact>
    Public Sub ScriptGivesSchemaSeedAndIdentity()
        Using connection As New SqlConnection(_server.ConnectionString)
            connection.Open()
            Dim cmd As New SqlCommand("SELECT CompanyId, Credit, Enabled, Created FROM Companies WHERE Name = @name", connection)
            cmd.Parameters.AddWithValue("@name", "PROVIDER")
            Using reader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(1, reader.GetInt32(0))
                Assert.Equal(100.5D, reader.GetDecimal(1))
                Assert.True(reader.GetBoolean(2))
                Assert.InRange(reader.GetDateTime(3), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(1))
            End Using

            Dim insert As New SqlCommand("INSERT INTO dbo.Companies (Name) VALUES (@name); SELECT SCOPE_IDENTITY()", connection)
            insert.Parameters.AddWithValue("@name", "Customer")
            Assert.Equal(6, CInt(insert.ExecuteScalar()))
            Assert.Equal(2627, Assert.Throws(Of SqlException)(Sub() insert.ExecuteScalar()).Number)   ' the unique index
        End Using
    End Sub

End Class
