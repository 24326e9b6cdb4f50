Namespace RendaVik.TalriRel.DataModels.Vue

    ''' <summary>
    ''' The column a Vue.js data grid sorts by and the direction, "asc" or "desc".
    ''' </summary>
    <Serializable()>
    Public Class GridSort

        Private _dir As String = "asc"

        ''' <summary>
        ''' The key of the column the grid sorts by.
        ''' </summary>
        Public Property Key As String

        ''' <summary>
        ''' The sort direction, "asc" or "desc". It may be set to the text (any case) or to a
        ''' System.Web.UI.WebControls.SortDirection value; it always reads back as the text.
        ''' Anything else throws.
        ''' </summary>
        Public Property Dir As Object
            Get
                Return _dir
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is System.Web.UI.WebControls.SortDirection Then
                    _dir = If(CType(value, System.Web.UI.WebControls.SortDirection) = System.Web.UI.WebControls.SortDirection.Descending, "desc", "asc")
                    Return
                End If
                Dim text As String = If(value Is Nothing, String.Empty, value.ToString().Trim().ToLowerInvariant())
                Select Case text
                    Case "asc", "ascending"
                        _dir = "asc"
                    Case "desc", "descending"
                        _dir = "desc"
                    Case Else
                        Throw New ArgumentException("A sort direction is ""asc"" or ""desc"", not """ & text & """.", NameOf(value))
                End Select
            End Set
        End Property

    End Class

End Namespace
