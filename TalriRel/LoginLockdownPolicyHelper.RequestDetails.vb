''' <summary>
''' The request details the lock-down records with a failed sign-in: the client's address and its
''' browser, as the panel's Helper reads them from the current request.
''' </summary>
Partial Public Class LoginLockdownPolicyHelper

    Private Shared Function GetClientIP() As String
        Return Helper.GetClientIP()
    End Function

    Private Shared Function GetBrowserInfo() As String
        Return Helper.GetBrowserInfo()
    End Function

End Class
