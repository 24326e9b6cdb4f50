Namespace RendaVik.O365.DataModels.Entities.CSP

    ''' <summary>
    ''' A Power BI report view of a Microsoft CSP partner profile that the panel links to. As a filter,
    ''' 0 and empty values match any view.
    ''' </summary>
    <Serializable()>
    Public Class PowerBIView

        ''' <summary>The CSP partner profile the view reports on.</summary>
        Public Property CSPProfileId As Integer

        ''' <summary>The view's name.</summary>
        Public Property ViewName As String = String.Empty

        ''' <summary>The address of the view.</summary>
        Public Property ViewLink As String = String.Empty

    End Class

End Namespace
