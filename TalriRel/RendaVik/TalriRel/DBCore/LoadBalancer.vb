Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' What the nodes of a web farm share through the database: temporary data (session values handed
    ''' from one node to another, shopping carts) and the registry changes each node must apply.
    ''' </summary>
    Partial Public Class LoadBalancer

#Region "Temporary data"

        ''' <summary>
        ''' The temporary data of a kind stored under a key, newest first (TempId, TempDataTypeId,
        ''' TempKey, Data, CreatedDate, UpdatedDate). The table is empty when there is none.
        ''' </summary>
        Public Shared Function GetTempData(ByVal DataType As Constants.TempDataType, ByVal Key As String) As DataTable
            Return General.FillTable(Nothing, "TempData",
                "SELECT TempId, TempDataTypeId, TempKey, Data, CreatedDate, UpdatedDate FROM HB_tblTempData " &
                "WHERE TempDataTypeId = @TempDataTypeId AND TempKey = @TempKey ORDER BY TempId DESC",
                General.Param("@TempDataTypeId", CInt(DataType)),
                General.Param("@TempKey", If(Key, String.Empty)))
        End Function

        ''' <summary>
        ''' Stores temporary data of a kind under a key and returns its TempId.
        ''' </summary>
        Public Shared Function InsertTempData(ByVal DataType As Constants.TempDataType, ByVal Key As String, ByVal Data As String) As Integer
            Return General.ExecuteInsert(Nothing,
                "INSERT INTO HB_tblTempData (TempDataTypeId, TempKey, Data, CreatedDate, UpdatedDate) " &
                "VALUES (@TempDataTypeId, @TempKey, @Data, GETDATE(), GETDATE())",
                General.Param("@TempDataTypeId", CInt(DataType)),
                General.Param("@TempKey", If(Key, String.Empty)),
                General.Param("@Data", If(Data, String.Empty)))
        End Function

        ''' <summary>
        ''' Replaces the data of a stored entry (by its TempId).
        ''' </summary>
        Public Shared Sub UpdateTempData(ByVal TempId As Object, ByVal Data As Object)
            General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblTempData SET Data = @Data, UpdatedDate = GETDATE() WHERE TempId = @TempId",
                General.Param("@Data", General.ToText(Data)),
                General.Param("@TempId", General.ToInt(TempId)))
        End Sub

        ''' <summary>
        ''' True when a shopping cart is stored under the key.
        ''' </summary>
        Public Shared Function DoesCartExists(ByVal CartKey As String) As Boolean
            If String.IsNullOrEmpty(CartKey) Then Return False
            Dim count As Object = General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblTempData WHERE TempDataTypeId = @TempDataTypeId AND TempKey = @TempKey",
                General.Param("@TempDataTypeId", CInt(Constants.TempDataType.ShoppingCart)),
                General.Param("@TempKey", CartKey))
            Return count IsNot Nothing AndAlso CInt(count) > 0
        End Function

#End Region

#Region "Registry"

        ''' <summary>
        ''' Records that this node set a registry value (e.g. "SOFTWARE\RendaVik\TalriRel\SessionTimeOut"),
        ''' so that the other nodes apply the same value.
        ''' </summary>
        Public Shared Sub InsertRegistryUpdates(ByVal RegistryKey As String, ByVal Value As String)
            General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblRegistryUpdates (RegistryKey, Value, SourceServer, CreatedDate) " &
                "VALUES (@RegistryKey, @Value, @SourceServer, GETDATE())",
                General.Param("@RegistryKey", If(RegistryKey, String.Empty)),
                General.Param("@Value", If(Value, String.Empty)),
                General.Param("@SourceServer", Environment.MachineName))
        End Sub

#End Region

    End Class

End Namespace
