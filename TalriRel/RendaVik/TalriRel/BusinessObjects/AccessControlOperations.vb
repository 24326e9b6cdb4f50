Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DataModels

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The stored side of the login lock-down (LoginLockdownPolicyHelper): the companies' policies
    ''' (HB_tblLoginLockdownPolicies), failed sign-ins (HB_tblFailedLoginAttempts) and locked accounts
    ''' (HB_tblLoginLockedoutAccounts). Statements take a caller's command (its connection and
    ''' transaction) or, given Nothing, run on a connection of their own; every value is a parameter.
    ''' </summary>
    Public Class AccessControlOperations

#Region "Policy"
        ''' <summary>
        ''' The company's lock-down policy; a company without one gets a policy that is switched off.
        ''' </summary>
        Public Shared Function GetLoginLockdownPolicy(ByVal CompanyId As Integer) As LoginLockdownPolicy
            ' Starts as a switched-off policy for this company, so a company with no row gets
            ' IsEnabled False and its other settings as LoginLockdownPolicy leaves them.
            Dim policy As New LoginLockdownPolicy With {.CompanyId = CompanyId, .IsEnabled = False}
            ' Nothing as the command runs the read on a connection of its own, so it cannot join a
            ' caller's open transaction.
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT IsEnabled, MaxAllowedAttempts, WithinDuration, UnblockAfter, SkipLocalAddresses " &
                "FROM HB_tblLoginLockdownPolicies WHERE CompanyId = @CompanyId",
                DBCore.General.Param("@CompanyId", CompanyId))
                ' Only the first row is read; any further row for the same company is ignored.
                If dr.Read() Then
                    ' CBool fails on a NULL IsEnabled or SkipLocalAddresses, while the integer
                    ' settings go through DBCore.General.ToInt.
                    policy.IsEnabled = CBool(dr("IsEnabled"))
                    policy.MaxAllowedAttempts = DBCore.General.ToInt(dr("MaxAllowedAttempts"))
                    policy.WithinDuration = DBCore.General.ToInt(dr("WithinDuration"))
                    policy.UnblockAfter = DBCore.General.ToInt(dr("UnblockAfter"))
                    policy.SkipLocalAddresses = CBool(dr("SkipLocalAddresses"))
                End If
            End Using
            Return policy
        End Function
#End Region

#Region "Failed sign-ins"
        ''' <summary>
        ''' Records a failed sign-in.
        ''' </summary>
        Public Shared Sub InsertFailedLoginAttempt(ByVal Attempt As FailedLoginAttempt, ByVal Cmd As SqlCommand)
            ' The account is trimmed before it is stored, and GetFailedLoginAttemptsInDuration
            ' trims its argument too, so "bob " and "bob" count as the same account; a null reason
            ' is stored as an empty string.
            If Attempt Is Nothing Then Throw New ArgumentNullException(NameOf(Attempt))
            ' The id of the new row is written back onto the caller's object.
            Attempt.Id = DBCore.General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblFailedLoginAttempts (Account, AttemptDateTimeUtc, FailureReason) VALUES (@Account, @AttemptDateTimeUtc, @FailureReason)",
                DBCore.General.Param("@Account", If(Attempt.Account, String.Empty).Trim()),
                DBCore.General.Param("@AttemptDateTimeUtc", Attempt.AttemptDateTimeUtc),
                DBCore.General.Param("@FailureReason", If(Attempt.FailureReason, String.Empty)))
        End Sub

        ''' <summary>
        ''' The account's failed sign-ins of the last WithinDuration minutes, oldest first. Failures
        ''' before the account's latest lifted lock are left out: lifting a lock starts a new count.
        ''' </summary>
        Public Shared Function GetFailedLoginAttemptsInDuration(ByVal Account As String, ByVal WithinDuration As Integer) As List(Of FailedLoginAttempt)
            Dim attempts As New List(Of FailedLoginAttempt)
            ' @Since is now minus WithinDuration minutes, and a negative duration counts as 0;
            ' e.g. 15 at 10:30 UTC gives 10:15. NOT EXISTS drops every failure at or before the
            ' UnlockedAtDateTimeUtc of any lifted lock on the same account, whatever its company:
            ' with failures at 10:16 and 10:20 and a lock lifted at 10:22, a failure at 10:25
            ' comes back alone.
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT Id, Account, AttemptDateTimeUtc, FailureReason FROM HB_tblFailedLoginAttempts " &
                "WHERE Account = @Account AND AttemptDateTimeUtc >= @Since AND NOT EXISTS (SELECT 1 FROM HB_tblLoginLockedoutAccounts l " &
                "WHERE l.Account = @Account AND l.IsUnlocked = 1 AND l.UnlockedAtDateTimeUtc >= HB_tblFailedLoginAttempts.AttemptDateTimeUtc) " &
                "ORDER BY AttemptDateTimeUtc, Id",
                DBCore.General.Param("@Account", If(Account, String.Empty).Trim()),
                DBCore.General.Param("@Since", Date.UtcNow.AddMinutes(-Math.Max(WithinDuration, 0))))
                ' Id as the second sort key gives a fixed order to failures with the same
                ' timestamp.
                While dr.Read()
                    ' CDate fails on a NULL AttemptDateTimeUtc; the text columns go through
                    ' ToText.
                    attempts.Add(New FailedLoginAttempt With {
                        .Id = DBCore.General.ToInt(dr("Id")),
                        .Account = DBCore.General.ToText(dr("Account")),
                        .AttemptDateTimeUtc = CDate(dr("AttemptDateTimeUtc")),
                        .FailureReason = DBCore.General.ToText(dr("FailureReason"))})
                End While
            End Using
            ' When nothing matches, the result is an empty list, not Nothing.
            Return attempts
        End Function
#End Region

#Region "Locked accounts"
        ''' <summary>
        ''' Saves a lock of the company: a lock with LockId 0 is added and gets its new id, any other
        ''' replaces the stored lock with that id.
        ''' </summary>
        ''' <param name="LockedBy">The employee who set the lock; 0 for the policy.</param>
        Public Shared Sub SaveLoginLockedoutAccount(ByVal LockedAccount As LoginLockedoutAccount, ByVal CompanyId As Integer, ByVal LockedBy As Integer, ByVal Cmd As SqlCommand)
            If LockedAccount Is Nothing Then Throw New ArgumentNullException(NameOf(LockedAccount))
            ' The CompanyId argument replaces whatever the object held, and is written back so the
            ' object matches the row.
            LockedAccount.CompanyId = CompanyId
            ' The parameters are built once and shared by both statements; the account is trimmed
            ' so that the trimmed lookups of GetLoginLockedoutAccounts find it.
            Dim values As New List(Of SqlParameter) From {
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@Account", If(LockedAccount.Account, String.Empty).Trim()),
                DBCore.General.Param("@AccountId", LockedAccount.AccountId),
                DBCore.General.Param("@AccountType", If(LockedAccount.AccountType, String.Empty)),
                DBCore.General.Param("@IsUnlocked", LockedAccount.IsUnlocked),
                DBCore.General.Param("@LockedAtDateTimeUtc", LockedAccount.LockedAtDateTimeUtc),
                DBCore.General.Param("@LockedBy", LockedBy),
                DBCore.General.Param("@ClientIP", If(LockedAccount.ClientIP, String.Empty)),
                DBCore.General.Param("@BrowserInfo", If(LockedAccount.BrowserInfo, String.Empty))}
            If LockedAccount.LockId = 0 Then
                ' The insert does not write UnlockedAtDateTimeUtc, UnlockedBy or UnlockReason; in
                ' this class only UnlockLoginLockedoutAccount sets them.
                LockedAccount.LockId = DBCore.General.ExecuteInsert(Cmd,
                    "INSERT INTO HB_tblLoginLockedoutAccounts (CompanyId, Account, AccountId, AccountType, IsUnlocked, LockedAtDateTimeUtc, LockedBy, ClientIP, BrowserInfo) " &
                    "VALUES (@CompanyId, @Account, @AccountId, @AccountType, @IsUnlocked, @LockedAtDateTimeUtc, @LockedBy, @ClientIP, @BrowserInfo)",
                    values.ToArray())
            Else
                ' @LockId is added only here, because the INSERT does not use it.
                values.Add(DBCore.General.Param("@LockId", LockedAccount.LockId))
                ' The update also leaves the unlock columns alone, so setting IsUnlocked through
                ' this method stamps no UnlockedAtDateTimeUtc, and the failure count of
                ' GetFailedLoginAttemptsInDuration does not restart from it.
                DBCore.General.ExecuteNonQuery(Cmd,
                    "UPDATE HB_tblLoginLockedoutAccounts SET CompanyId = @CompanyId, Account = @Account, AccountId = @AccountId, AccountType = @AccountType, " &
                    "IsUnlocked = @IsUnlocked, LockedAtDateTimeUtc = @LockedAtDateTimeUtc, LockedBy = @LockedBy, ClientIP = @ClientIP, BrowserInfo = @BrowserInfo " &
                    "WHERE LockId = @LockId",
                    values.ToArray())
            End If
        End Sub

        ''' <summary>
        ''' The locks that match every filter given, newest first. A filter of 0 or "" matches all.
        ''' </summary>
        ''' <param name="IsUnlocked">0: locks in force, 1: lifted locks, -1: both.</param>
        ''' <param name="ClientIP">The address of the client that set the lock.</param>
        Public Shared Function GetLoginLockedoutAccounts(ByVal LockId As Integer, ByVal CompanyId As Integer, ByVal AccountId As Integer, ByVal Account As String,
                                                         ByVal AccountType As String, ByVal IsUnlocked As Integer, ByVal ClientIP As String) As List(Of LoginLockedoutAccount)
            Dim locks As New List(Of LoginLockedoutAccount)
            ' Each filter is written as "sentinel OR equal", so one statement serves any mix of
            ' filters; e.g. CompanyId 5, Account "bob", IsUnlocked 0 and the rest 0 or "" returns
            ' bob's locks in force at company 5. A null text filter becomes "" and matches all,
            ' and any negative IsUnlocked becomes -1 and any positive one 1 (7 asks for lifted
            ' locks).
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT LockId, CompanyId, Account, AccountId, AccountType, IsUnlocked, LockedAtDateTimeUtc, ClientIP, BrowserInfo FROM HB_tblLoginLockedoutAccounts " &
                "WHERE (@LockId = 0 OR LockId = @LockId) AND (@CompanyId = 0 OR CompanyId = @CompanyId) AND (@AccountId = 0 OR AccountId = @AccountId) " &
                "AND (@Account = '' OR Account = @Account) AND (@AccountType = '' OR AccountType = @AccountType) " &
                "AND (@IsUnlocked = -1 OR IsUnlocked = @IsUnlocked) AND (@ClientIP = '' OR ClientIP = @ClientIP) " &
                "ORDER BY LockedAtDateTimeUtc DESC, LockId DESC",
                DBCore.General.Param("@LockId", LockId),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@AccountId", AccountId),
                DBCore.General.Param("@Account", If(Account, String.Empty).Trim()),
                DBCore.General.Param("@AccountType", If(AccountType, String.Empty)),
                DBCore.General.Param("@IsUnlocked", If(IsUnlocked < 0, -1, If(IsUnlocked > 0, 1, 0))),
                DBCore.General.Param("@ClientIP", If(ClientIP, String.Empty)))
                ' Rows come newest lock first; locks set at the same moment are ordered by the
                ' higher LockId first.
                While dr.Read()
                    ' LockedBy and the unlock columns are not selected, so those properties stay
                    ' as LoginLockedoutAccount leaves them.
                    locks.Add(New LoginLockedoutAccount With {
                        .LockId = DBCore.General.ToInt(dr("LockId")),
                        .CompanyId = DBCore.General.ToInt(dr("CompanyId")),
                        .Account = DBCore.General.ToText(dr("Account")),
                        .AccountId = DBCore.General.ToInt(dr("AccountId")),
                        .AccountType = DBCore.General.ToText(dr("AccountType")),
                        .IsUnlocked = CBool(dr("IsUnlocked")),
                        .LockedAtDateTimeUtc = CDate(dr("LockedAtDateTimeUtc")),
                        .ClientIP = DBCore.General.ToText(dr("ClientIP")),
                        .BrowserInfo = DBCore.General.ToText(dr("BrowserInfo"))})
                End While
            End Using
            ' When nothing matches, the result is an empty list.
            Return locks
        End Function

        ''' <summary>
        ''' Lifts a lock, now.
        ''' </summary>
        ''' <param name="UnlockedBy">The employee who lifted it; 0 for the policy.</param>
        ''' <param name="UnlockReason">Why it was lifted, e.g. "UnblockAfterPolicyApplied".</param>
        Public Shared Sub UnlockLoginLockedoutAccount(ByVal LockId As Object, ByVal UnlockedBy As Integer, ByVal UnlockReason As String)
            ' LockId arrives as an Object and is converted with ToInt. The unlock moment is the
            ' current UTC time, and it is this stamp that GetFailedLoginAttemptsInDuration
            ' compares failures against.
            DBCore.General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblLoginLockedoutAccounts SET IsUnlocked = 1, UnlockedAtDateTimeUtc = @UnlockedAtDateTimeUtc, UnlockedBy = @UnlockedBy, " &
                "UnlockReason = @UnlockReason WHERE LockId = @LockId",
                DBCore.General.Param("@UnlockedAtDateTimeUtc", Date.UtcNow),
                DBCore.General.Param("@UnlockedBy", UnlockedBy),
                DBCore.General.Param("@UnlockReason", If(UnlockReason, String.Empty)),
                DBCore.General.Param("@LockId", DBCore.General.ToInt(LockId)))
        End Sub
#End Region

    End Class

End Namespace
