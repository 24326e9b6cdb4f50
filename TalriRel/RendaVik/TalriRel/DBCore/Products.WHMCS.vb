Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The packages the billing system (WHMCS) sells by its own product ids (HB_tblPackages.WHMCS_ProdId).
    ''' </summary>
    Partial Public Class Products

#Region "WHMCS products"

        ''' <summary>
        ''' The company's active package (PackageId, PackageTypeId…, IsResellerPackage also as ResellerPackage) that WHMCS sells as the given product.
        ''' Throws an exception whose message contains "No records found" when there is none.
        ''' </summary>
        Public Shared Function GetPackageByWHMCS_ProdId(ByVal WHMCSProductId As Object, ByVal CompanyId As Object) As SqlDataReader
            Dim reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT TOP 1 *, IsResellerPackage AS ResellerPackage FROM HB_tblPackages WHERE WHMCS_ProdId = @WHMCSProductId AND WHMCS_ProdId > 0 AND CompanyId = @CompanyId AND IsActive = 1 ORDER BY PackageId",
                General.Param("@WHMCSProductId", General.ToInt(WHMCSProductId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
            If Not reader.HasRows Then
                reader.Close()
                Throw New DataException("No records found: company " & General.ToText(CompanyId) & " sells no package as WHMCS product " & General.ToText(WHMCSProductId) & ".")
            End If
            Return reader
        End Function

#End Region

    End Class

End Namespace
