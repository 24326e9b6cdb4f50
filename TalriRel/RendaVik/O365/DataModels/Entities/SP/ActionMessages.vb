Namespace RendaVik.O365.DataModels.Entities.SP

    ''' <summary>
    ''' One message of a Microsoft 365 (SharePoint) action's outcome, as the pages list them
    ''' (Helper.GetMessage): the resource key of the text, whether it reports success (0) or a
    ''' failure (any other code), and the values that replace "%action-text1%" and "%action-text2%"
    ''' in the text.
    ''' </summary>
    <Serializable()>
    Public Class ActionMessages

        ''' <summary>
        ''' 0 when the message reports success; otherwise the failure's code.
        ''' </summary>
        Public Property MessageCode As Integer

        ''' <summary>
        ''' The resource key (Resources.Content) of the message's text.
        ''' </summary>
        Public Property MessageText As String

        ''' <summary>
        ''' The values of the text's placeholders, in order, or Nothing when it has none.
        ''' </summary>
        Public Property Parameters As List(Of String)

    End Class

End Namespace
