Imports RendaVik.TalriRel.BusinessObjects
Imports Xunit

''' <summary>
''' Lock-out: LoginLockdownPolicyHelper as the login page drives it (check the account, then the password
''' with SystemSettings.Authenticate, then record a failed sign-in) under company policies of the tests' own.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class LoginLockdownTests
    Implements IClassFixture(Of SignInFixture)

    Private ReadOnly _panel As SignInFixture

    Public Sub New(panel As SignInFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' This replaces company's policy row with 3 allowed attempts, WithinDuration 15 and
    ''' UnblockAfter 30. The lock is later moved 31 minutes back, which puts it past the 30.
    ''' </summary>
    Private Sub SetPolicy(companyId As Integer, enabled As Boolean, skipLocal As Boolean)
        _panel.Execute("DELETE FROM HB_tblLoginLockdownPolicies WHERE CompanyId = @p0", companyId)
        _panel.Execute("INSERT INTO HB_tblLoginLockdownPolicies (CompanyId, IsEnabled, MaxAllowedAttempts, WithinDuration, UnblockAfter, SkipLocalAddresses) " &
                       "VALUES (@p0, @p1, 3, 15, 30, @p2)", companyId, enabled, skipLocal)
    End Sub

    ''' <summary>
    ''' This counts the recorded failures for the account. It shows that a refusal while locked adds
    ''' no row, and that a disabled or skipped policy records nothing.
    ''' </summary>
    Private Function FailedCount(account As String) As Integer
        Return CInt(_panel.Scalar("SELECT COUNT(*) FROM HB_tblFailedLoginAttempts WHERE Account = @p0", account))
    End Function

    ''' <summary>A sign-in as the login page makes it: the lock-down first, then the password; a wrong one is recorded.</summary>
    Private Shared Function SignIn(lockdown As LoginLockdownPolicyHelper, login As String, password As String) As String
        ' The lock-down check runs before the password, so a locked account is refused even with
        ' the right password. The refusal is still passed to MarkFailedLoginAttempt with the lock
        ' reason.
        Dim check = lockdown.ValidateLoginLockdownPolicy(login, "Admin", 1)
        If check.IsLockedout Then
            lockdown.MarkFailedLoginAttempt(login, 1, "Admin", check.LockedoutReason)
            Return check.LockedoutReason
        End If
        ' Authenticate yields a reader, and a row means the credentials matched. The Using closes
        ' the reader before any failure is recorded.
        Using account = RendaVik.TalriRel.DBCore.SystemSettings.Authenticate(login, password)
            If account.Read() Then Return "EmployeeId " & account("EmployeeID").ToString()
        End Using
        lockdown.MarkFailedLoginAttempt(login, 1, "Admin", "InvalidPassword")
        Return "InvalidPassword"
    End Function

    <Fact>
    Public Sub FailedSignInsPastThePolicyLockTheAccountUntilThePeriodEnds()
        SetPolicy(1, True, False)
        Dim request As New PanelRequest()
        Dim lockdown As New LoginLockdownPolicyHelper(1)
        Dim events As New List(Of LoginLockdownEventArgs)
        ' The events are collected so the warning and error levels raised by the failures can be
        ' checked in order.
        AddHandler lockdown.LoginLockdownEvent, Sub(sender, e) events.Add(e)
        Const Admin = "admin@talrirel.example"

        ' With 3 allowed attempts, the wrong passwords raise a Warning with one attempt left and
        ' then an Error when the account is locked.
        For attempt = 1 To 3 ' a wrong password counts
            Assert.Equal("InvalidPassword", SignIn(lockdown, Admin, "wrong-" & attempt))
        Next
        Assert.Equal({LoginLockdownLevels.Warning, LoginLockdownLevels.Error}, events.Select(Function(e) e.LockdownLevel).ToArray())
        Assert.Equal(1, events(0).RemainingAttempts)
        ' The lock row must carry the request's client IP and browser string, as well as the
        ' company and the locked state.
        Assert.Equal(1, _panel.Scalar("SELECT COUNT(*) FROM HB_tblLoginLockedoutAccounts WHERE Account = @p0 AND CompanyId = 1 AND IsUnlocked = 0 " &
                                      "AND ClientIP = N'127.0.0.1' AND BrowserInfo LIKE '%Windows NT 10.%'", Admin))

        ' Locked: the right password is refused too, and the refusal itself is not counted.
        Assert.Equal("LoginLockdownPolicyApplied", SignIn(lockdown, Admin, "TalriRel-Admin1"))
        Assert.Equal(3, FailedCount(Admin))

        ' 31 minutes on, the lock is lifted and counting starts again.
        _panel.Execute("UPDATE HB_tblLoginLockedoutAccounts SET LockedAtDateTimeUtc = @p0 WHERE Account = @p1", Date.UtcNow.AddMinutes(-31), Admin)
        ' Once LockedAtDateTimeUtc is 31 minutes back, the next wrong password is checked normally
        ' and the row gets its unlock reason. The event count stays at 2, so this single new
        ' failure raises no event.
        Assert.Equal("InvalidPassword", SignIn(lockdown, Admin, "wrong-4"))
        Assert.Equal("UnblockAfterPolicyApplied", _panel.Scalar("SELECT UnlockReason FROM HB_tblLoginLockedoutAccounts WHERE Account = @p0", Admin))
        Assert.Equal(2, events.Count)
        ' With the lock lifted, the right password signs in as employee 1.
        Assert.Equal("EmployeeId 1", SignIn(lockdown, Admin, "TalriRel-Admin1"))
    End Sub

    <Theory>
    <InlineData(False, False)>
    <InlineData(True, True)>
    Public Sub LockoutOffOrALocalClientSkippedNeverLocks(enabled As Boolean, skipLocal As Boolean)
        ' Both cases must record nothing: a disabled policy, and an enabled one that skips local
        ' addresses while the request comes from the local address. Four attempts exceed the 3
        ' allowed, yet no row is written and no lock follows. Putting enabled in the account name
        ' keeps the two cases' accounts apart.
        SetPolicy(2, enabled, skipLocal)
        Dim request As New PanelRequest()
        Dim lockdown As New LoginLockdownPolicyHelper(2)
        Dim account = $"max{enabled}@example.test"
        For attempt = 1 To 4
            lockdown.MarkFailedLoginAttempt(account, 72, "Admin", "InvalidPassword")
        Next
        Assert.Equal(0, FailedCount(account))
        Assert.False(lockdown.ValidateLoginLockdownPolicy(account, "Admin", 72).IsLockedout)
    End Sub

End Class
