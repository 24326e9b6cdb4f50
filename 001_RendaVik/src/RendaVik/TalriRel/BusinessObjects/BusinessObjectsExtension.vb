Imports System.Runtime.CompilerServices

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Helpers of the business layer the web tier calls on any object.
    ''' </summary>
    Public Module BusinessObjectsExtension

        ''' <summary>
        ''' True when the company is a commission-based reseller: a reseller (any company but the
        ''' provider, 1) that is not product-based (ResellerType 0), so it sells its parent's catalogue
        ''' at its markup and earns commission.
        ''' </summary>
        Public Function IsCommissionBasedReseller(ByVal CompanyId As Integer) As Boolean
            If CompanyId = 1 Then Return False
            Dim resellerType As Object = DBCore.General.ExecuteScalar(Nothing, "SELECT ResellerType FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                                                                      DBCore.General.Param("@CompanyId", CompanyId))
            Return resellerType IsNot Nothing AndAlso Not CBool(resellerType)
        End Function

        ''' <summary>
        ''' The text of an error for the user: its message followed by the messages of the errors that
        ''' caused it ("Request failed. Details: The remote name could not be resolved").
        ''' </summary>
        <Extension()>
        Public Function FormatException(ByVal Ex As Exception) As String
            If Ex Is Nothing Then Return String.Empty
            Dim text As New Text.StringBuilder(Ex.Message)
            Dim cause As Exception = Ex.InnerException
            While cause IsNot Nothing
                text.Append(" Details: ").Append(cause.Message)
                cause = cause.InnerException
            End While
            Return text.ToString()
        End Function

    End Module

End Namespace
