Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class SystemSettings

#Region "Countries"

        ''' <summary>
        ''' A country (HB_tblCountries): CountryId, CountryName, Country_ISO_2, Country_ISO_3, IsActive. No row
        ''' for an unknown id.
        ''' </summary>
        Public Shared Function GetCountryById(ByVal CountryId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblCountries", "CountryId", CountryId)
        End Function

#End Region

    End Class

End Namespace
