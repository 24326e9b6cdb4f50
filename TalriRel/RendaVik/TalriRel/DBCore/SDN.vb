Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Software-defined networks (SDN) subscribed for virtual machines (HB_tblSDNSubscriptions).
    ''' </summary>
    Public Class SDN

        ''' <summary>
        ''' True when the company has an active SDN subscription: any of its own or its customers' when
        ''' CustomerId is 0, else one of that customer.
        ''' </summary>
        Public Shared Function VerifyIfSDNSubscriptionExist(ByVal CompanyId As Object, ByVal CustomerId As Object) As Boolean
            Dim count As Object = General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblSDNSubscriptions WHERE CompanyId = @CompanyId AND IsActive = 1 " &
                "AND (@CustomerId = 0 OR CustomerId = @CustomerId)",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
            Return General.ToInt(count) > 0
        End Function

    End Class

End Namespace
