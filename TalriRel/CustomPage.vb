''' <summary>
''' The base page the panel's pages and helpers name: CommonPage, with view state open to code
''' outside the page (the audit-log control handler keeps the values of a page's controls in it).
''' </summary>
Public Class CustomPage
    Inherits CommonPage

    ''' <summary>
    ''' The value kept in the page's view state under the key, or Nothing.
    ''' </summary>
    Public Function GetViewState(ByVal Key As String) As Object
        Return ViewState(Key)
    End Function

    ''' <summary>
    ''' Keeps the value in the page's view state under the key.
    ''' </summary>
    Public Sub SetViewState(ByVal Key As String, ByVal Value As Object)
        ViewState(Key) = Value
    End Sub

End Class
