Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A country of the panel's list (HB_tblCountries), as customers and resellers carry it: the id,
    ''' the name and the two-letter ISO code. A caller may name a country by any of the three.
    ''' </summary>
    <Serializable()>
    Public Class CountryInfo

        Public Property CountryId As Integer

        Public Property CountryName As String = String.Empty

        ''' <summary>
        ''' The ISO 3166 two-letter code, e.g. "US".
        ''' </summary>
        Public Property CountryISOCode As String = String.Empty

        ''' <summary>
        ''' The country of the list this one names: by id when it has one, else by ISO code, else by
        ''' name. Nothing when none matches.
        ''' </summary>
        Friend Shared Function Find(ByVal Country As CountryInfo) As CountryInfo
            If Country Is Nothing Then Return Nothing
            Dim sql As String
            Dim key As Object
            If Country.CountryId > 0 Then
                sql = "SELECT CountryId, CountryName, Country_ISO_2 FROM HB_tblCountries WHERE CountryId = @Key"
                key = Country.CountryId
            ElseIf Not String.IsNullOrWhiteSpace(Country.CountryISOCode) Then
                sql = "SELECT CountryId, CountryName, Country_ISO_2 FROM HB_tblCountries WHERE Country_ISO_2 = @Key"
                key = Country.CountryISOCode.Trim()
            ElseIf Not String.IsNullOrWhiteSpace(Country.CountryName) Then
                sql = "SELECT CountryId, CountryName, Country_ISO_2 FROM HB_tblCountries WHERE CountryName = @Key"
                key = Country.CountryName.Trim()
            Else
                Return Nothing
            End If
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing, sql, DBCore.General.Param("@Key", key))
                If Not reader.Read() Then Return Nothing
                Return New CountryInfo With {.CountryId = CInt(reader("CountryId")), .CountryName = reader("CountryName").ToString(), .CountryISOCode = reader("Country_ISO_2").ToString()}
            End Using
        End Function

    End Class

    ''' <summary>
    ''' A state or region of an address, by name.
    ''' </summary>
    <Serializable()>
    Public Class StateInfo

        Public Property StateName As String = String.Empty

    End Class

End Namespace
