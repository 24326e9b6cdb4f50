Namespace RendaVik.TalriRel.DataModels

    ''' <summary>
    ''' A company's login lock-down policy (table HB_tblLoginLockdownPolicies): an account that fails
    ''' to sign in MaxAllowedAttempts times within WithinDuration minutes is locked, and a lock is
    ''' lifted UnblockAfter minutes after it was set. A company without a policy row has the policy
    ''' switched off.
    ''' </summary>
    <Serializable()>
    Public Class LoginLockdownPolicy

        Public Property CompanyId As Integer

        ''' <summary>
        ''' False: failed sign-ins are neither recorded nor lead to a lock.
        ''' </summary>
        Public Property IsEnabled As Boolean

        ''' <summary>
        ''' The failed sign-ins within <see cref="WithinDuration"/> that lock the account.
        ''' </summary>
        Public Property MaxAllowedAttempts As Integer = 5

        ''' <summary>
        ''' The window, in minutes, in which failed sign-ins are counted.
        ''' </summary>
        Public Property WithinDuration As Integer = 15

        ''' <summary>
        ''' Minutes after which a lock is lifted at the next sign-in; a negative value keeps a lock
        ''' until staff lift it, 0 lifts it at the next sign-in.
        ''' </summary>
        Public Property UnblockAfter As Integer = 30

        ''' <summary>
        ''' True: sign-ins from this machine or a private network are neither counted nor locked.
        ''' </summary>
        Public Property SkipLocalAddresses As Boolean

    End Class

    ''' <summary>
    ''' One failed sign-in (table HB_tblFailedLoginAttempts): the login tried, when (UTC) and why it
    ''' failed.
    ''' </summary>
    <Serializable()>
    Public Class FailedLoginAttempt

        Public Property Id As Integer

        ''' <summary>
        ''' The login name that was tried.
        ''' </summary>
        Public Property Account As String = String.Empty

        Public Property AttemptDateTimeUtc As Date

        ''' <summary>
        ''' Why the sign-in failed (e.g. a wrong password), free text.
        ''' </summary>
        Public Property FailureReason As String = String.Empty

    End Class

End Namespace
