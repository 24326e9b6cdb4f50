Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A purpose a registrant states for a TLD that asks for one (HB_tblTLDPurposes, e.g. the .us nexus
    ''' purposes P1 to P5).
    ''' </summary>
    <Serializable()>
    Public Class TLDPurpose

        Public Property PurposeId As Integer

        Public Property PurposeCode As String = String.Empty

        Public Property PurposeName As String = String.Empty

        ''' <summary>
        ''' The purposes, by code.
        ''' </summary>
        Public Shared Function GetPurposes() As List(Of TLDPurpose)
            Dim purposes As New List(Of TLDPurpose)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT PurposeId, PurposeCode, PurposeName FROM HB_tblTLDPurposes ORDER BY PurposeCode")
                While reader.Read()
                    purposes.Add(New TLDPurpose With {
                        .PurposeId = CInt(reader("PurposeId")),
                        .PurposeCode = DBCore.General.ToText(reader("PurposeCode")),
                        .PurposeName = DBCore.General.ToText(reader("PurposeName"))})
                End While
            End Using
            Return purposes
        End Function

    End Class

End Namespace
