Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels

Namespace RendaVik.TalriRel.BusinessObjects.O365

    ''' <summary>
    ''' The users of Microsoft 365 tenants as last read from Microsoft 365 (HB_tblO365SyncedUsers).
    ''' </summary>
    Public Class UserOperations

        ''' <summary>
        ''' A tenant's user, by the tenant's record (O365HostingId) and the user's object id, with the
        ''' groups it is a member of; Nothing when the user was not read.
        ''' </summary>
        Public Shared Function GetSyncdUserFromDB(ByVal O365HostingId As Object, ByVal ObjectId As Object) As UserEntity
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT TOP 1 ObjectId, MemberOf FROM HB_tblO365SyncedUsers WHERE O365HostingId = @O365HostingId AND ObjectId = @ObjectId " &
                "ORDER BY SyncedDate DESC, Id DESC",
                DBCore.General.Param("@O365HostingId", DBCore.General.ToInt(O365HostingId)),
                DBCore.General.Param("@ObjectId", DBCore.General.ToText(ObjectId).Trim()))
                If Not dr.Read() Then Return Nothing
                Dim user As New UserEntity With {.ObjectId = DBCore.General.ToText(dr("ObjectId"))}
                Dim memberOf As String = DBCore.General.ToText(dr("MemberOf"))
                If memberOf.Trim().Length > 0 Then
                    user.MemberOf = JsonConvert.DeserializeObject(Of List(Of String))(memberOf)
                End If
                Return user
            End Using
        End Function

    End Class

End Namespace
