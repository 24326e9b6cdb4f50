Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' The set-up of a Vue.js data grid of a panel page: whether the page sorts and pages the rows
    ''' itself (client mode) or asks the server for each page, the pager, the sort and the columns.
    ''' The web methods hand it to the page as camel-case JSON (Helper.ParseToCamelCaseJSON), so the
    ''' property names are the grid component's option names.
    ''' </summary>
    <Serializable()>
    Public Class Grid

        ''' <summary>
        ''' True: the page holds every row and sorts and pages them itself. False: the server returns
        ''' one page at a time.
        ''' </summary>
        Public Property ClientMode As Boolean

        ''' <summary>
        ''' The pager: whether the grid pages, its page size and the pager's texts.
        ''' </summary>
        Public Property Pager As GridPager

        ''' <summary>
        ''' The column and direction the grid sorts by first (the user's saved choice or the page's
        ''' default, see Helper.GetVueGridSortPreferences).
        ''' </summary>
        Public Property Sort As GridSort

        ''' <summary>
        ''' The grid's columns.
        ''' </summary>
        Public Property Schema As GridSchema

    End Class

End Namespace
