Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' Hosted Exchange on the panel's own Exchange servers ("standalone"): the server groups new
    ''' Exchange organisations are placed on.
    ''' </summary>
    Partial Public Class Standalone

        ''' <summary>
        ''' The active Exchange server groups (HB_tblExchangeServerGroups), by name: ServerGroupId,
        ''' ServerGroupName and ProviderId (the kind of Exchange deployment the group runs).
        ''' </summary>
        Public Shared Function GetAllExchangeServerGroups() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT ServerGroupId, ServerGroupName, ProviderId FROM HB_tblExchangeServerGroups " &
                "WHERE IsActive = @IsActive ORDER BY ServerGroupName, ServerGroupId",
                General.Param("@IsActive", True))
        End Function

    End Class

End Namespace
