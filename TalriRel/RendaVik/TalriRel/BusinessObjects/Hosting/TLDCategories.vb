Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A group TLDs are shown in (HB_tblTLDCategories: generic, country codes…).
    ''' </summary>
    <Serializable()>
    Public Class TLDCategories

        Public Property CategoryId As Integer

        Public Property CategoryName As String = String.Empty

        ''' <summary>
        ''' The categories, by name.
        ''' </summary>
        Public Shared Function GetCategories() As List(Of TLDCategories)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT CategoryId, CategoryName FROM HB_tblTLDCategories ORDER BY CategoryName")
                Return DBCore.General.ReadList(reader, Function(row) New TLDCategories With {.CategoryId = CInt(row("CategoryId")), .CategoryName = DBCore.General.ToText(row("CategoryName"))})
            End Using
        End Function

    End Class

End Namespace
