' Records failed logins per account, locks an account once it fails too often within a company's
' policy window, and checks for an existing lock at login. MarkFailedLoginAttempt stores each
' failure and counts recent ones. It then saves a lockout record and raises LoginLockdownEvent at
' Error level, or raises a Warning below the limit. ValidateLoginLockdownPolicy reads that lockout
' record and lifts it once UnblockAfter minutes pass. Every Policy read fetches the policy again
' and writes it to the session under "LoginLockdownPolicy".
Imports System.Web
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports System.Data.SqlClient
Imports System.Data.Common
Imports RendaVik.TalriRel.Utility
Imports System.Web.HttpContext


''' <summary>
''' Event data for LoginLockdownEvent handlers: the policy in force, the level, and the failure
''' count at the moment of raising.
''' </summary>
Public Class LoginLockdownEventArgs
    Inherits EventArgs

    Private _lockdownLevel As LoginLockdownLevels
    Private _lockdownPolicy As DataModels.LoginLockdownPolicy
    Private _failedAttemptsCount As Integer

    Public ReadOnly Property LockdownLevel As LoginLockdownLevels
        Get
            Return _lockdownLevel
        End Get
    End Property

    Public ReadOnly Property LockdownPolicy As DataModels.LoginLockdownPolicy
        Get
            Return _lockdownPolicy
        End Get
    End Property

    Public ReadOnly Property FailedAttemptsCount As Integer
        Get
            Return _failedAttemptsCount
        End Get
    End Property

    ''' <summary>
    ''' With MaxAllowedAttempts 5 and 3 failures this gives 2; at Error level the count has reached
    ''' the maximum, so the value is zero or negative.
    ''' </summary>
    Public ReadOnly Property RemainingAttempts As Integer
        Get
            Return LockdownPolicy.MaxAllowedAttempts - FailedAttemptsCount
        End Get
    End Property

    Public Sub New(policy As LoginLockdownPolicy, level As LoginLockdownLevels, attemptsCount As Integer)
        MyBase.New()
        _lockdownLevel = level
        _lockdownPolicy = policy
        _failedAttemptsCount = attemptsCount
    End Sub
End Class

Public Class LoginLockdownPolicyHelper

    Public Delegate Sub OnLoginLockdown(sender As Object, e As LoginLockdownEventArgs)

    Public Event LoginLockdownEvent As OnLoginLockdown
    Private _companyId As Integer

    Public Sub New(companyId As Integer)
        Me._companyId = companyId
    End Sub

    ''' <summary>
    ''' Failures whose reason is "LoginLockdownPolicyApplied" are not stored, so rejecting an
    ''' already locked account adds nothing to its count. With a maximum of 3: the first failure
    ''' raises nothing, the second raises a Warning with count 2, and the third saves a lock and
    ''' raises an Error.
    ''' </summary>
    Public Sub MarkFailedLoginAttempt(Account As String, AccountId As Integer, AccountType As String,
                                      FailureReason As String)
        If Policy.IsEnabled = False Then
            Return
        ElseIf (FailureReason = "LoginLockdownPolicyApplied") Then
            Return
        Else
            Dim islocal = IsLocalIP(GetClientIP())
            ' The empty branch falls through to recording, so a local client's failure is skipped
            ' only when the policy has SkipLocalAddresses set.
            If islocal = True AndAlso Policy.SkipLocalAddresses = False Then

            ElseIf islocal Then
                Return
            End If

            AccessControlOperations.InsertFailedLoginAttempt(
                New DataModels.FailedLoginAttempt() With {
            .Account = Account, .AttemptDateTimeUtc = Date.UtcNow, .FailureReason = FailureReason}, Nothing)
            ' The count includes the attempt inserted just above.
            Dim failedAttempts = AccessControlOperations.GetFailedLoginAttemptsInDuration(Account, Policy.WithinDuration)
            ' A single failure in the window raises no event at all.
            If failedAttempts.Count > 1 Then
                If failedAttempts.Count >= Policy.MaxAllowedAttempts Then
                    ' IsUnlocked False plus the lock time and client details form the record that
                    ' ValidateLoginLockdownPolicy later finds by account.
                    Dim LockedAccount As LoginLockedoutAccount = New LoginLockedoutAccount With {
                .CompanyId = Me.CompanyId, .Account = Account, .AccountId = AccountId, .AccountType = AccountType, .IsUnlocked = False, .LockedAtDateTimeUtc = Date.UtcNow, .ClientIP = GetClientIP(), .BrowserInfo = GetBrowserInfo()}
                    AccessControlOperations.SaveLoginLockedoutAccount(LockedAccount, Me.CompanyId, 0, Nothing)

                    RaiseEvent LoginLockdownEvent(Me, New LoginLockdownEventArgs(Policy, LoginLockdownLevels.Error, failedAttempts.Count))
                Else
                    RaiseEvent LoginLockdownEvent(Me, New LoginLockdownEventArgs(Policy, LoginLockdownLevels.Warning, failedAttempts.Count))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any stored value below 1 is replaced on read by the session's "CompanyId", so reads need a
    ''' current HTTP context with session state.
    ''' </summary>
    Public Property CompanyId As Integer
        Get
            If _companyId = 0 OrElse _companyId < 1 Then
                _companyId = CInt(System.Web.HttpContext.Current.Session("CompanyId"))
            End If
            Return _companyId
        End Get
        Set(value As Integer)
            _companyId = value
        End Set
    End Property

    Private Function GetCompanyPolicy() As LoginLockdownPolicy
        Dim thisPolicy As LoginLockdownPolicy = AccessControlOperations.GetLoginLockdownPolicy(CompanyId)
        System.Web.HttpContext.Current.Session("LoginLockdownPolicy") = thisPolicy
        Return thisPolicy
    End Function

    Public ReadOnly Property Policy As LoginLockdownPolicy
        Get
            Return GetCompanyPolicy()
        End Get
    End Property

    ''' <summary>
    ''' The result starts as not locked out and comes back that way when the policy is disabled, the
    ''' client is local and skipped, no lock exists, or the lock has just expired.
    ''' </summary>
    Public Function ValidateLoginLockdownPolicy(Account As String, AccountType As String,
                                                AccountId As Integer) As LoginLockdownValidationResult
        Dim ValidationResult As New LoginLockdownValidationResult
        ValidationResult.IsLockedout = False
        ValidationResult.Account = Account
        If Policy.IsEnabled Then
            If Policy.SkipLocalAddresses AndAlso IsLocalIP(GetClientIP()) Then
                Return ValidationResult
            Else
                Dim GetLockedOutAccount As LoginLockedoutAccount =
                        AccessControlOperations.GetLoginLockedoutAccounts(0, CompanyId, AccountId, Account, AccountType, 0, String.Empty).
                            FirstOrDefault()
                If GetLockedOutAccount IsNot Nothing AndAlso GetLockedOutAccount.LockId > 0 Then
                    ' A negative UnblockAfter keeps the lock forever; a positive one is minutes,
                    ' e.g. 30 with a lock 20 minutes old stays locked, while 40 minutes old
                    ' unlocks. Zero fails both tests, so the lock is lifted at the next
                    ' validation.
                    If Policy.UnblockAfter < 0 OrElse
                   (Policy.UnblockAfter > 0 _
                   AndAlso (Date.UtcNow - GetLockedOutAccount.LockedAtDateTimeUtc).TotalMinutes _
                   <= Policy.UnblockAfter) Then
                        ValidationResult.Account = GetLockedOutAccount.Account
                        ValidationResult.IsLockedout = True
                        ' Same reason string that MarkFailedLoginAttempt ignores, so passing it
                        ' back as a failure reason does not extend the lock.
                        ValidationResult.LockedoutReason = "LoginLockdownPolicyApplied"
                        ValidationResult.policy = Policy
                        ValidationResult.ValidationTimeUtc = Date.UtcNow
                        ValidationResult.LockedAtDateTimeUtc = GetLockedOutAccount.LockedAtDateTimeUtc
                    Else
                        'Unblock Account as per policy
                        AccessControlOperations.UnlockLoginLockedoutAccount(GetLockedOutAccount.LockId, CInt("0"),
                                                                            "UnblockAfterPolicyApplied")
                    End If
                Else
                    'No locked out account found
                End If

            End If
        End If
        Return ValidationResult
    End Function

End Class
