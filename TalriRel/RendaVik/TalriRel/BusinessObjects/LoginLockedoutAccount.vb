Imports RendaVik.TalriRel.DataModels

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' How serious a lock-down event is: a warning while failed sign-ins stay below the policy's
    ''' limit, an error when the account has just been locked.
    ''' </summary>
    Public Enum LoginLockdownLevels
        Warning = 1
        [Error] = 2
    End Enum

    ''' <summary>
    ''' A locked account (table HB_tblLoginLockedoutAccounts): which account of which company, when
    ''' (UTC) and from which client it was locked, and whether the lock has been lifted.
    ''' </summary>
    <Serializable()>
    Public Class LoginLockedoutAccount

        ''' <summary>
        ''' The lock's id; 0 for a lock not saved yet.
        ''' </summary>
        Public Property LockId As Integer

        Public Property CompanyId As Integer

        ''' <summary>
        ''' The login name of the locked account.
        ''' </summary>
        Public Property Account As String = String.Empty

        ''' <summary>
        ''' The employee, customer or contact id of the account.
        ''' </summary>
        Public Property AccountId As Integer

        ''' <summary>
        ''' The kind of account (the login type name).
        ''' </summary>
        Public Property AccountType As String = String.Empty

        ''' <summary>
        ''' True once the lock has been lifted.
        ''' </summary>
        Public Property IsUnlocked As Boolean

        Public Property LockedAtDateTimeUtc As Date

        ''' <summary>
        ''' The address of the client whose failed sign-in set the lock.
        ''' </summary>
        Public Property ClientIP As String = String.Empty

        ''' <summary>
        ''' The browser and operating system of that client.
        ''' </summary>
        Public Property BrowserInfo As String = String.Empty

    End Class

    ''' <summary>
    ''' The answer to "may this account sign in now?" under its company's lock-down policy: whether it
    ''' is locked, why, since when, and the policy that was applied.
    ''' </summary>
    Public Class LoginLockdownValidationResult

        Public Property Account As String = String.Empty

        Public Property IsLockedout As Boolean

        ''' <summary>
        ''' Why the account may not sign in ("LoginLockdownPolicyApplied"); empty when it may.
        ''' </summary>
        Public Property LockedoutReason As String = String.Empty

        ''' <summary>
        ''' The policy the lock was found under.
        ''' </summary>
        Public Property policy As LoginLockdownPolicy

        Public Property ValidationTimeUtc As Date

        Public Property LockedAtDateTimeUtc As Date

    End Class

End Namespace
