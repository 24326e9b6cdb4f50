Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Common

#Region "Exchange group jobs"

        ''' <summary>
        ''' The newest Exchange group job of an action type (e.g. 53, a PST export) on a mailbox, contact or
        ''' group (AccountId): every HB_tblExchangeGroupJobs column. Throws an exception whose message contains
        ''' "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetJobByAccountIdAndActionType(ByVal AccountId As Object, ByVal ActionType As Object) As SqlDataReader
            Dim reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblExchangeGroupJobs WHERE AccountId = @AccountId AND ActionType = @ActionType ORDER BY CreatedDate DESC, JobId",
                General.Param("@AccountId", General.ToInt(AccountId)), General.Param("@ActionType", General.ToInt(ActionType)))
            If Not reader.HasRows Then
                reader.Close()
                Throw New DataException("No records found: job " & ActionType.ToString() & " of account " & AccountId.ToString() & ".")
            End If
            Return reader
        End Function

#End Region

    End Class

End Namespace
