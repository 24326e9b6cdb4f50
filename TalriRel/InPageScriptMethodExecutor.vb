Imports System.Web
Imports RendaVik.TalriRel.Utility

''' <summary>
''' Runs the script methods the panel's own pages call for their in-page data (drop-downs, grids,
''' dashboard figures) on behalf of the signed-in user of the session: a request whose session has
''' nobody signed in is refused before the method runs, the answer is never cached, and a failure is
''' written to the log before it reaches the page.
''' </summary>
Public NotInheritable Class InPageScriptMethodExecutor

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The method's result for the signed-in user. Throws UnauthorizedAccessException (the page gets
    ''' the script service's error answer) when the session has nobody signed in.
    ''' </summary>
    Public Shared Function Execute(Of T)(ByVal Method As Func(Of T)) As T
        Dim context As HttpContext = HttpContext.Current
        If context Is Nothing OrElse context.Session Is Nothing OrElse String.IsNullOrEmpty(Convert.ToString(context.Session("EmployeeId"))) Then
            Throw New UnauthorizedAccessException(Resources.Content.AccessDenied)
        End If
        context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
        context.Response.Cache.SetNoStore()
        Try
            Return Method()
        Catch ex As Exception
            Utility.LogEvent(Nothing, Nothing, context.Session("EmployeeId"), "In-page script method " & context.Request.Path, ex)
            Throw
        End Try
    End Function

End Class
