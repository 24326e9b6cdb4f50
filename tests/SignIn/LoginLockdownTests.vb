Imports RendaVik.TalriRel.BusinessObjects
Imports Xunit

''' <summary>
''' Job C4, lock-out: LoginLockdownPolicyHelper as the login page drives it (check the account, then record a
''' failed sign-in) under company policies of the tests' own.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class LoginLockdownTests
    Implements IClassFixture(Of SignInFixture)

    Private ReadOnly _panel As SignInFixture

    Public Sub New(panel As SignInFixture)
        _panel = panel
    End Sub

    Private Sub SetPolicy(companyId As Integer, enabled As Boolean, skipLocal As Boolean)
        _panel.Execute("DELETE FROM HB_tblLoginLockdownPolicies WHERE CompanyId = @p0", companyId)
        _panel.Execute("INSERT INTO HB_tblLoginLockdownPolicies (CompanyId, IsEnabled, MaxAllowedAttempts, WithinDuration, UnblockAfter, SkipLocalAddresses) " &
                       "VALUES (@p0, @p1, 3, 15, 30, @p2)", companyId, enabled, skipLocal)
    End Sub

    Private Function FailedCount(account As String) As Integer
        Return CInt(_panel.Scalar("SELECT COUNT(*) FROM HB_tblFailedLoginAttempts WHERE Account = @p0", account))
    End Function

    <Fact>
    Public Sub FailedSignInsPastThePolicyLockTheAccountUntilThePeriodEnds()
        SetPolicy(1, True, False)
        Dim request As New WebRequest()
        Dim lockdown As New LoginLockdownPolicyHelper(1)
        Dim events As New List(Of LoginLockdownEventArgs)
        AddHandler lockdown.LoginLockdownEvent, Sub(sender, e) events.Add(e)

        For attempt = 1 To 3 ' a wrong password counts
            Assert.False(lockdown.ValidateLoginLockdownPolicy("lena@example.test", "Admin", 71).IsLockedout)
            lockdown.MarkFailedLoginAttempt("lena@example.test", 71, "Admin", "InvalidPassword")
        Next
        Assert.Equal({LoginLockdownLevels.Warning, LoginLockdownLevels.Error}, events.Select(Function(e) e.LockdownLevel).ToArray())
        Assert.Equal(1, events(0).RemainingAttempts)
        Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM HB_tblLoginLockedoutAccounts WHERE Account = N'lena@example.test' AND CompanyId = 1 AND ClientIP = N'127.0.0.1' AND BrowserInfo LIKE '%Windows NT 10.%'"))

        ' Locked: even the right password is refused, and the refusal itself is not counted.
        Dim result = lockdown.ValidateLoginLockdownPolicy("lena@example.test", "Admin", 71)
        Assert.True(result.IsLockedout)
        Assert.Equal("LoginLockdownPolicyApplied", result.LockedoutReason)
        lockdown.MarkFailedLoginAttempt("lena@example.test", 71, "Admin", result.LockedoutReason)
        Assert.Equal(3, FailedCount("lena@example.test"))

        ' 31 minutes on, the lock is lifted and counting starts again.
        _panel.Execute("UPDATE HB_tblLoginLockedoutAccounts SET LockedAtDateTimeUtc = @p0 WHERE Account = N'lena@example.test'", Date.UtcNow.AddMinutes(-31))
        Assert.False(lockdown.ValidateLoginLockdownPolicy("lena@example.test", "Admin", 71).IsLockedout)
        Assert.Equal("UnblockAfterPolicyApplied", _panel.Scalar("SELECT UnlockReason FROM HB_tblLoginLockedoutAccounts WHERE Account = N'lena@example.test'"))
        lockdown.MarkFailedLoginAttempt("lena@example.test", 71, "Admin", "InvalidPassword")
        Assert.Equal(2, events.Count)
        Assert.False(lockdown.ValidateLoginLockdownPolicy("lena@example.test", "Admin", 71).IsLockedout)
    End Sub

    <Theory>
    <InlineData(False, False)>
    <InlineData(True, True)>
    Public Sub LockoutOffOrALocalClientSkippedNeverLocks(enabled As Boolean, skipLocal As Boolean)
        SetPolicy(2, enabled, skipLocal)
        Dim request As New WebRequest()
        Dim lockdown As New LoginLockdownPolicyHelper(2)
        Dim account = $"max{enabled}@example.test"
        For attempt = 1 To 4
            lockdown.MarkFailedLoginAttempt(account, 72, "Admin", "InvalidPassword")
        Next
        Assert.Equal(0, FailedCount(account))
        Assert.False(lockdown.ValidateLoginLockdownPolicy(account, "Admin", 72).IsLockedout)
    End Sub

End Class
