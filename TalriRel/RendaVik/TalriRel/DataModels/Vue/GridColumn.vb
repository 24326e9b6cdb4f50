Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' One column of a Vue.js data grid: the key of the row value it shows, its heading, what it
    ''' shows (text or a selection check box), its CSS classes and whether it is shown at all (a
    ''' hidden column still carries its value in every row).
    ''' </summary>
    <Serializable()>
    Public Class GridColumn

        ''' <summary>
        ''' The key of the row value the column shows (the JSON property name of the rows).
        ''' </summary>
        Public Property Key As String

        ''' <summary>
        ''' The column's heading.
        ''' </summary>
        Public Property Title As String = String.Empty

        ''' <summary>
        ''' What the column shows, written as its name ("text", "checkbox").
        ''' </summary>
        <JsonConverter(GetType(StringEnumConverter))>
        Public Property Type As ColumnType = ColumnType.text

        ''' <summary>
        ''' The CSS classes of the column's cells (e.g. "col-sm-2 hidden-xs").
        ''' </summary>
        Public Property CssClass As String = String.Empty

        ''' <summary>
        ''' False for a column that is not shown.
        ''' </summary>
        Public Property Viewable As Boolean = True

    End Class

End Namespace
