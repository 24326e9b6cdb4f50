Imports RendaVik.TalriRel.Utility
Imports Xunit

''' <summary>
''' A panel page reads a tenant's synced Office 365 users and mailboxes through O365Svc with
''' parameters it encrypted for its own session.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class O365SvcTests
    Implements IClassFixture(Of PanelFixture)

    ''' <summary>
    ''' Reads a seeded Office 365 user and mailbox back through O365Svc, using the encrypted
    ''' parameter string that a page builds for its session. The constructor runs before each test:
    ''' it empties both synced tables, then inserts user u-1 of tenant record 4 with two groups and
    ''' that user's mailbox with one delegate and calendar rights. Parameters names that tenant and
    ''' object, so every call resolves to those rows. The fact checks all three results for the
    ''' request's own session, and the theory checks that altered or foreign-session parameters give
    ''' an empty result instead of an error.
    ''' </summary>
    Public Sub New(panel As PanelFixture)
        panel.Execute("DELETE FROM HB_tblO365SyncedUsers; DELETE FROM HB_tblO365SyncedMailboxes")
        panel.Execute("INSERT INTO HB_tblO365SyncedUsers (O365HostingId, ObjectId, MemberOf) VALUES (4, N'u-1', N'[""Sales"",""Staff""]')")
        panel.Execute("INSERT INTO HB_tblO365SyncedMailboxes (O365HostingId, ObjectId, MailboxDelegates, CalendarPermissions) " &
                      "VALUES (4, N'u-1', N'[{""Identity"":""bo@acme.example"",""ObjectId"":""8a1c1b1e-0000-4000-8000-000000000001"",""DelegateType"":1}]', " &
                      "N'{""DefaultAccessRight"":""AvailabilityOnly"",""UserAccessRights"":{""bo@acme.example"":""Editor""}}')")
    End Sub

    ''' <summary>The parameters a page of the session writes: session id, tenant record, (unused), object id, delegate type.</summary>
    Private Shared Function Parameters(sessionId As String) As String
        ' The fields are joined with "|" in a fixed order, so the position of each value has to
        ' match the order in which O365Svc splits them.
        Return Utility.Encrypt(String.Join("|", sessionId, "4", "", "u-1", "1"))
    End Function

    <Fact>
    Public Sub TenantUserAndMailboxReadBackForTheSession()
        Dim request As New PanelRequest("O365Svc.asmx")
        Dim svc As New O365Svc()
        Assert.Equal({"Sales", "Staff"}, svc.GetUserMemberShipInfo(Parameters(request.Session.SessionID)))
        ' Each delegate comes back as its identity and object id joined by "|", not as the stored
        ' JSON object.
        Assert.Equal({"bo@acme.example|8a1c1b1e-0000-4000-8000-000000000001"}, svc.GetMailboxDelegates(Parameters(request.Session.SessionID)))
        ' Unlike the group and delegate lists, the calendar permission comes back encrypted, so it
        ' is decrypted before it is parsed. The last assertion reads a Value member from the
        ' single entry of UserAccessRights, so it expects key/value entries rather than the stored
        ' map.
        Dim calendar = Newtonsoft.Json.Linq.JObject.Parse(Utility.Decrypt(svc.GetMailboxCalendarPermission(Parameters(request.Session.SessionID))))
        Assert.Equal("AvailabilityOnly", CStr(calendar("DefaultAccessRight")))
        Assert.Equal("Editor", CStr(calendar("UserAccessRights").Single()("Value")))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub TamperedOrForeignParametersReadNothing(tampered As Boolean)
        Dim request As New PanelRequest("O365Svc.asmx")
        ' When the parameters are not tampered with, they are encrypted for a session other than
        ' this request's.
        Dim text = Parameters(If(tampered, request.Session.SessionID, "another-session"))
        ' Replaces the eleventh character with A, or with B when it already is A, so the
        ' ciphertext always differs from the one just produced.
        If tampered Then text = text.Substring(0, 10) & If(text(10) = "A"c, "B", "A") & text.Substring(11)
        Assert.Empty(New O365Svc().GetUserMemberShipInfo(text))
    End Sub
End Class
