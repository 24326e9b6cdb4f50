' Stand-in for the Obout HTML editor control (assembly obout_Editor), which no package registry here serves.
' Only what the panel uses: an editor whose Content is the HTML text the user edits. It renders as a text
' area, keeps its content in view state and takes the posted text back on a postback.

Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace OboutInc.Editor

    ''' <summary>
    ''' An HTML editor: Content is the edited HTML, as set by the page or as the user posted it back.
    ''' </summary>
    <ValidationProperty("Content")>
    Public Class Editor
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Textarea)
        End Sub

        ''' <summary>The edited HTML; an empty string until set or posted.</summary>
        Public Property Content As String
            Get
                Return If(CStr(ViewState("Content")), String.Empty)
            End Get
            Set(value As String)
                ViewState("Content") = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.Write(HttpUtility.HtmlEncode(Content))
        End Sub

        ''' <summary>Takes the text the browser posted for this editor; True when it changed.</summary>
        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = postCollection(postDataKey)
            If posted Is Nothing OrElse posted = Content Then Return False
            Content = posted
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

    End Class

End Namespace
