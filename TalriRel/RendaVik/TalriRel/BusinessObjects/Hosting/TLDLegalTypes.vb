Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A legal type of registrant a TLD asks for (HB_tblTLDLegalTypes, e.g. .ca: CCO, CCT…).
    ''' </summary>
    <Serializable()>
    Public Class TLDLegalTypes

        Public Property LegalTypeId As Integer

        ''' <summary>
        ''' The TLD that asks for it, e.g. "ca".
        ''' </summary>
        Public Property TLD As String = String.Empty

        Public Property LegalTypeCode As String = String.Empty

        Public Property LegalTypeName As String = String.Empty

        ''' <summary>
        ''' The legal types, by TLD and code.
        ''' </summary>
        Public Shared Function GetLegalTypes() As List(Of TLDLegalTypes)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT LegalTypeId, TLD, LegalTypeCode, LegalTypeName FROM HB_tblTLDLegalTypes ORDER BY TLD, LegalTypeCode")
                Return DBCore.General.ReadList(reader, Function(row) New TLDLegalTypes With {
                    .LegalTypeId = CInt(row("LegalTypeId")),
                    .TLD = DBCore.General.ToText(row("TLD")),
                    .LegalTypeCode = DBCore.General.ToText(row("LegalTypeCode")),
                    .LegalTypeName = DBCore.General.ToText(row("LegalTypeName"))})
            End Using
        End Function

    End Class

End Namespace
