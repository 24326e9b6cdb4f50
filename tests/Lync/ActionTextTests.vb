Imports RendaVik.O365.DataModels.Constants
Imports Xunit

''' <summary>
''' The texts of the group actions and jobs (Helper) and the Skype4B error messages
''' (LyncErrorHandler), as the pages use them: in a request (ASP.NET's configuration is swapped in with the first
''' one, so these run with the other classes that make requests).
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ActionTextTests

    ''' <summary>
    ''' xUnit makes a new class instance for each Fact, so every test gets its own PanelRequest and
    ''' runs Helper and LyncErrorHandler inside a request.
    ''' </summary>
    Private ReadOnly _request As New PanelRequest()

    <Fact>
    Public Sub JobTextOfAnActionTypeHasItsParametersFilledIn()
        ' GetO365CommandText puts the parameter into the action's text in bold and adds a <wbr>
        ' after the "@", so a long address can wrap there on the page.
        Assert.Equal("Update user <b>ann@<wbr>example.test</b>", Helper.GetO365CommandText(GroupActions.UpdateUser, "ann@example.test"))
        Assert.Equal("Delete User <b>ann@<wbr>example.test</b> and mailbox?", Helper.GetO365CommandText(GroupActions.RemoveUser, "ann@example.test"))
        Assert.Equal("Remove member(s) <b>ann@<wbr>example.test</b>?", Helper.GetO365CommandText(GroupActions.RemoveGroupMember, "ann@example.test"))
        ' Package type 18 is the one the Lync fixture gives its Skype packages; the expected text
        ' contains neither of the given parameters.
        Assert.Equal("Add Skype for Business User", Helper.GetCommandText(CStr(RendaVik.TalriRel.BusinessObjects.Constants.Scheduler_Lync_Add_User), 18, "ann×bob"))
        ' The exact count pins the action list for that package type, so adding or dropping an
        ' action fails this test.
        Assert.Equal(16, Helper.GetActionTypes("18").Count)
    End Sub

    <Fact>
    Public Sub GroupActionListsNameEachActionOnce()
        Dim actions = Helper.GetOffice365GroupActionTypes()
        Assert.Equal(actions.Count, actions.Select(Function(a) a.Value).Distinct().Count())
        Assert.Single(actions, Function(a) a.Value = CStr(CInt(GroupActions.SetArchiveEnabledDisable)))
        Dim names = Helper.GetOffice365GroupActionTypeslstOfString()
        Assert.Equal(names.Count, names.Distinct().Count())
        ' Action 34 reads "Sync Mailbox", not its enum name.
        Assert.Contains("Sync Mailbox", names)
        Assert.DoesNotContain("SynchronizeMailbox", names)
        Dim exchangeTexts = Helper.GetExchangeGroupActionTypes().Select(Function(a) a.Text).ToList()
        Assert.Equal(exchangeTexts.Count, exchangeTexts.Distinct().Count())
    End Sub

    <Fact>
    Public Sub UnknownActionTypeHasNoText()
        ' Unknown input is handled three ways: GetO365CommandText throws a plain Exception that
        ' names the value, GetCommandText returns "", and GetActionTypes returns an empty list.
        Assert.Equal("Resource string for 9999 is not found", Assert.Throws(Of Exception)(Function() Helper.GetO365CommandText(CType(9999, GroupActions), "x")).Message)
        Assert.Equal("", Helper.GetCommandText("99", 18, "x"))
        Assert.Empty(Helper.GetActionTypes("77"))
    End Sub

    <Fact>
    Public Sub PowerShellErrorBecomesItsMessage()
        ' Each handler maps a known PowerShell or SQL error text to its own message with an
        ' "Error! " prefix.
        Assert.Equal("Error! A queue with this name already exists.",
                     LyncErrorHandler.HandleErrorForQueues("Cannot insert duplicate key row in object 'dbo.Queues' with unique index 'IX_Queues_Name'."))
        Assert.Equal("Error! The response group was not found.", LyncErrorHandler.HandleErrorForGroups("Cannot find the instance ""sales"" of the agent group."))
        ' The script location from " at " onward is cut off, and the space before it stays at the
        ' end of the message.
        Assert.Equal("Error! The one to one enforcement failed. ", LyncErrorHandler.HandleErrorForCSMeetingRooms("The one to one enforcement failed. at C:\Program Files\Skype\x.ps1"))
        ' Text the handler does not recognise is passed through after the prefix.
        Assert.Equal("Error! Something else.", LyncErrorHandler.HandleErrorForGroups("Something else."))
    End Sub

End Class
