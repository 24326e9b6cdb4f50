Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports RendaVik.O365.DataModels
Imports RendaVik.O365.DataModels.Constants

Namespace RendaVik.TalriRel.BusinessObjects.O365

    ''' <summary>
    ''' The mailboxes of Microsoft 365 tenants as last read from Microsoft 365
    ''' (HB_tblO365SyncedMailboxes).
    ''' </summary>
    Public Class MailboxOperations

        ''' <summary>
        ''' A tenant's mailbox, by the tenant's record (O365HostingId) and the mailbox's object id, with
        ''' its delegates, automatic replies, calendar permissions and booking options (each Nothing
        ''' when not read); Nothing when the mailbox was not read.
        ''' </summary>
        Public Shared Function GetSyncdMailboxFromDB(ByVal O365HostingId As Object, ByVal ObjectId As Object) As MailboxEntity
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT TOP 1 ObjectId, MailboxDelegates, AutomaticReplies, CalendarPermissions, BookingOptions FROM HB_tblO365SyncedMailboxes " &
                "WHERE O365HostingId = @O365HostingId AND ObjectId = @ObjectId ORDER BY SyncedDate DESC, Id DESC",
                DBCore.General.Param("@O365HostingId", DBCore.General.ToInt(O365HostingId)),
                DBCore.General.Param("@ObjectId", DBCore.General.ToText(ObjectId).Trim()))
                If Not dr.Read() Then Return Nothing
                Return New MailboxEntity With {
                    .ObjectId = DBCore.General.ToText(dr("ObjectId")),
                    .MailboxDelegates = FromJson(Of List(Of MailboxDelegate))(dr("MailboxDelegates")),
                    .AutomaticReplies = FromJson(Of AutomaticReply)(dr("AutomaticReplies")),
                    .CalendarPermissions = FromJson(Of CalendarPermission)(dr("CalendarPermissions")),
                    .BookingOptions = FromJson(Of BookingOption)(dr("BookingOptions"))}
            End Using
        End Function

        ''' <summary>
        ''' The value of a JSON column; Nothing for an empty one.
        ''' </summary>
        Private Shared Function FromJson(Of T As Class)(ByVal Value As Object) As T
            Dim text As String = DBCore.General.ToText(Value)
            If text.Trim().Length = 0 Then Return Nothing
            Return JsonConvert.DeserializeObject(Of T)(text)
        End Function

    End Class

End Namespace
