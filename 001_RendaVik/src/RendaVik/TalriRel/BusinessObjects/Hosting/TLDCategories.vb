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
            Dim categories As New List(Of TLDCategories)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT CategoryId, CategoryName FROM HB_tblTLDCategories ORDER BY CategoryName")
                While reader.Read()
                    categories.Add(New TLDCategories With {.CategoryId = CInt(reader("CategoryId")), .CategoryName = DBCore.General.ToText(reader("CategoryName"))})
                End While
            End Using
            Return categories
        End Function

    End Class

End Namespace
