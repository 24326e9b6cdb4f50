Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Page view state kept in the database instead of a hidden field (ViewStateManagement).
    ''' </summary>
    Public Class ViewStateDB

        ''' <summary>
        ''' Stores the serialised view state under its key; True when a row was written.
        ''' </summary>
        Public Shared Function SetViewState(ByVal ViewStateKey As String, ByVal ViewStateData As String) As Boolean
            Return General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblViewState (ViewStateKey, ViewStateData, CreatedDate) VALUES (@ViewStateKey, @ViewStateData, GETDATE())",
                General.Param("@ViewStateKey", ViewStateKey),
                General.Param("@ViewStateData", ViewStateData)) > 0
        End Function

        ''' <summary>
        ''' The serialised view state stored under the key, or Nothing when there is none.
        ''' </summary>
        Public Shared Function GetViewState(ByVal ViewStateKey As String) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT ViewStateData FROM HB_tblViewState WHERE ViewStateKey = @ViewStateKey",
                General.Param("@ViewStateKey", ViewStateKey))
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            Return CStr(value)
        End Function

    End Class

End Namespace
