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
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT PurposeId, PurposeCode, PurposeName FROM HB_tblTLDPurposes ORDER BY PurposeCode")
                Return DBCore.General.ReadList(reader, Function(row) New TLDPurpose With {
                    .PurposeId = CInt(row("PurposeId")),
                    .PurposeCode = DBCore.General.ToText(row("PurposeCode")),
                    .PurposeName = DBCore.General.ToText(row("PurposeName"))})
            End Using
        End Function

    End Class

End Namespace
