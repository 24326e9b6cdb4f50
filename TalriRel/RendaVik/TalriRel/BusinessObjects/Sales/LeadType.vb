Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Sales

    ''' <summary>
    ''' A kind of sales lead (HB_tblLeadTypes). Web forms name the kind of lead they send by its name;
    ''' the kinds 26 (Enterprise) and 27 (Cloud PBX) are the offers a lead can be marked paid for.
    ''' </summary>
    <Serializable()>
    Public Class LeadType

        Public Property LeadTypeId As Integer

        Public Property LeadTypeName As String = String.Empty

        ''' <summary>
        ''' The active kinds of lead, by id.
        ''' </summary>
        Public Function GetAllLeadType() As List(Of LeadType)
            Dim types As New List(Of LeadType)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT LeadTypeId, LeadTypeName FROM HB_tblLeadTypes WHERE IsActive = 1 ORDER BY LeadTypeId")
                While reader.Read()
                    types.Add(New LeadType With {.LeadTypeId = CInt(reader("LeadTypeId")), .LeadTypeName = reader("LeadTypeName").ToString()})
                End While
            End Using
            Return types
        End Function

    End Class

End Namespace
