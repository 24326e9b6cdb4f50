Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' What a Vue.js grid column shows. The grid component reads the name, so the members are
    ''' written as the component spells them.
    ''' </summary>
    Public Enum ColumnType
        ''' <summary>The row's value as text.</summary>
        text = 0
        ''' <summary>A check box that selects the row.</summary>
        checkbox = 1
    End Enum

End Namespace
