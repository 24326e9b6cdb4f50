Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Facts about a company the business objects decide prices and income by.
    ''' </summary>
    Public Class BusinessObjectsExtension

        ''' <summary>
        ''' True for a commission-based reseller: a reseller company (not the provider, company 1) whose
        ''' ResellerType is 0. Such a reseller sells at the provider's prices and earns the provider's
        ''' commission; a product-based reseller (ResellerType 1) sets its own markup.
        ''' </summary>
        Public Shared Function IsCommissionBasedReseller(ByVal CompanyId As Integer) As Boolean
            If CompanyId = 1 Then Return False
            Dim resellerType As Object = DBCore.General.ExecuteScalar(Nothing,
                "SELECT ResellerType FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                DBCore.General.Param("@CompanyId", CompanyId))
            If resellerType Is Nothing Then Throw New DataException("No record found: company " & CompanyId & ".")
            Return Not CBool(resellerType)
        End Function

    End Class

End Namespace
