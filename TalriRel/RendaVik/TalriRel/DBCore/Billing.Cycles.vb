Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Billing

#Region "Billing cycles"

        ''' <summary>
        ''' The name of a billing cycle (HB_tblBillingCycles.CycleName, e.g. "Monthly"). Throws "No record
        ''' found" when there is no such cycle.
        ''' </summary>
        Public Shared Function GetBillingCycleNameById(ByVal BillingCycleId As Object) As String
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT CycleName FROM HB_tblBillingCycles WHERE CycleId = @CycleId",
                General.Param("@CycleId", General.ToInt(BillingCycleId)))
            If value Is Nothing Then Throw New DataException("No record found: billing cycle " & CStr(BillingCycleId) & ".")
            Return value.ToString()
        End Function

#End Region

    End Class

End Namespace
