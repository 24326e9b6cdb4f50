''' <summary>
''' The page start-up sends visitors to when the panel can't run: it shows the error kept in the
''' session (or, after an unhandled error, in the application) and the session's error code.
''' </summary>
Public Class Auth_Error
    Inherits System.Web.UI.Page

    Protected lblMessage As Label
    Protected lblDetails As Label
    Protected lblCode As Label

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ex As Exception = TryCast(Session("Ex"), Exception)
        If ex Is Nothing Then ex = TryCast(Application("Ex"), Exception)
        If ex IsNot Nothing Then
            lblMessage.Text = HttpUtility.HtmlEncode(ex.Message)
            If ex.InnerException IsNot Nothing Then lblDetails.Text = HttpUtility.HtmlEncode(ex.InnerException.Message)
        End If
        lblCode.Text = HttpUtility.HtmlEncode(Convert.ToString(Session("ErrorCode")))
    End Sub
End Class
