Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' The pager of a Vue.js data grid: whether the grid pages at all, the rows a page
    ''' (Helper.GetGridPageSize), the first row shown and the pager's texts in the user's language
    ''' ("Showing 1-10 of 52", "per page").
    ''' </summary>
    <Serializable()>
    Public Class GridPager

        ''' <summary>
        ''' True when the grid shows its rows a page at a time.
        ''' </summary>
        Public Property Allowed As Boolean

        ''' <summary>
        ''' The rows a page.
        ''' </summary>
        Public Property Size As Integer

        ''' <summary>
        ''' The index (from 0) of the first row of the page shown.
        ''' </summary>
        Public Property Offset As Integer

        ''' <summary>
        ''' The text before the range of rows shown ("Showing").
        ''' </summary>
        Public Property Showing As String

        ''' <summary>
        ''' The text between the range of rows shown and the number of rows ("of").
        ''' </summary>
        Public Property [Of] As String

        ''' <summary>
        ''' The label of the page-size picker ("per page").
        ''' </summary>
        Public Property PerPage As String

    End Class

End Namespace
