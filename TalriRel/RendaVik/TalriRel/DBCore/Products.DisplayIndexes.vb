Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Products

#Region "Display order"

        ''' <summary>
        ''' Sets where a catalogue item is shown among its kind (HB_tblCatalogueDisplayIndexes): ItemType 1 a
        ''' package, 2 an add-on type; the lower DisplayIndex first. Runs on the caller's command.
        ''' </summary>
        Public Shared Sub UpdatePackageDisplayIndex(ByVal Cmd As SqlCommand, ByVal ItemId As Object, ByVal DisplayIndex As Object, ByVal ItemType As Integer)
            Dim parameters As SqlParameter() = {General.Param("@ItemType", ItemType), General.Param("@ItemId", General.ToInt(ItemId)),
                                                General.Param("@DisplayIndex", General.ToInt(DisplayIndex))}
            If General.ExecuteNonQuery(Cmd, "UPDATE HB_tblCatalogueDisplayIndexes SET DisplayIndex = @DisplayIndex WHERE ItemType = @ItemType AND ItemId = @ItemId", parameters) = 0 Then
                General.ExecuteNonQuery(Cmd, "INSERT INTO HB_tblCatalogueDisplayIndexes (ItemType, ItemId, DisplayIndex) VALUES (@ItemType, @ItemId, @DisplayIndex)",
                    General.Param("@ItemType", ItemType), General.Param("@ItemId", General.ToInt(ItemId)), General.Param("@DisplayIndex", General.ToInt(DisplayIndex)))
            End If
        End Sub

#End Region

    End Class

End Namespace
