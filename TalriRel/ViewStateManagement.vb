Imports System.Web
Imports System.Web.UI

''' <summary>
''' Provides functionality to save and get the page view state object, instead of rendering in a hidden field. Instead it is stored in the database.
''' </summary>
Public Class ViewStateManagement

    ''' <summary>
    ''' Sets page view state object, instead of rendering in a hidden field. Instead it is stored in the database.
    ''' </summary>
    ''' <param name="page">The web page whose view state is to be set</param>
    ''' <param name="context">The current HttpContext</param>
    ''' <param name="viewState">The view state object to be set</param>
    ''' <param name="uniqueKey">The unique key against which the view state has to be stored</param>
    Public Shared Function SetViewState(ByVal page As Page, ByVal context As HttpContext, ByVal viewState As Object, Optional ByVal uniqueKey As String = Nothing) As Boolean
        ' Serialize view state to string
        Dim viewStateString As New System.Text.StringBuilder()
        ' LosFormatter produces the same string form ASP.NET uses for view state. Here that string
        ' is stored rather than rendered to the page.
        Using writer As New System.IO.StringWriter(viewStateString)
            Dim formatter As New LosFormatter()
            formatter.Serialize(writer, viewState)
        End Using

        ' Create unique key for this view state (using the unique key + a new GUID)
        Dim viewStateKey As String = String.Format("VIEWSTATE_{0}_{1}", uniqueKey, System.Guid.NewGuid().ToString("N"))

        ' Store in database
        Dim result As Boolean = RendaVik.TalriRel.DBCore.ViewStateDB.SetViewState(viewStateKey, viewStateString.ToString())

        ' Each call builds a new key from a new GUID, so every save stores a new row. On
        ' failure the hidden field is still registered but empty, so the next postback reads
        ' Nothing.
        If result Then
            ' Register the key as hidden field
            page.ClientScript.RegisterHiddenField("__VIEWSTATE_KEY", viewStateKey)
        Else
            page.ClientScript.RegisterHiddenField("__VIEWSTATE_KEY", "")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Gets the page view state object, instead of rendering in a hidden field. Instead it is stored in the database.
    ''' </summary>
    ''' <param name="context">The current HttpContext</param>
    ''' <returns>The view state object</returns>
    Public Shared Function GetViewState(ByVal context As HttpContext) As Object
        If context Is Nothing OrElse context.Request Is Nothing Then
            Return Nothing
        End If

        Dim viewStateKey As String = context.Request.Form("__VIEWSTATE_KEY")

        ' Only keys with the VIEWSTATE_ prefix reach the database. A missing field, any other
        ' value, or no stored row all give Nothing.
        If Not String.IsNullOrEmpty(viewStateKey) AndAlso viewStateKey.StartsWith("VIEWSTATE_") Then
            Dim serializedState As String = RendaVik.TalriRel.DBCore.ViewStateDB.GetViewState(viewStateKey)

            If Not String.IsNullOrEmpty(serializedState) Then
                ' Deserialize the view state
                Dim formatter As New LosFormatter()
                Return formatter.Deserialize(serializedState)
            End If

        End If

        Return Nothing
    End Function
End Class
