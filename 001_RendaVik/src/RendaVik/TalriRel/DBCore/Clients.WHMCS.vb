Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Clients

#Region "WHMCS"

        ''' <summary>
        ''' True when the customer is linked to a WHMCS client (its WHMCS_UserId is set), so that WHMCS,
        ''' not the panel, manages its password.
        ''' </summary>
        Public Shared Function HasWHMCSUserIdConfigured(ByVal CustomerId As Object) As Boolean
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT WHMCS_UserId FROM HB_tblCustomers WHERE CustomerId = @CustomerId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            Return General.ToInt(value) > 0
        End Function

#End Region

    End Class

End Namespace
