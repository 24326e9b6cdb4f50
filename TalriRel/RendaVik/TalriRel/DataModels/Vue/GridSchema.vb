Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' The columns of a Vue.js data grid, in display order.
    ''' </summary>
    <Serializable()>
    Public Class GridSchema

        ''' <summary>
        ''' The grid's columns.
        ''' </summary>
        Public Property Columns As New List(Of GridColumn)

    End Class

End Namespace
