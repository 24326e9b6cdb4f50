Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Common

#Region "Address rules"

        ''' <summary>
        ''' What an address in a country (by its ISO 3166 two-letter code, e.g. "US") must carry, as the
        ''' Microsoft partner services check a tenant's address (HB_tblCountryAddressRules): Country_ISO_2,
        ''' IsStateRequired, StateCodes (the state codes allowed, comma separated; empty: any),
        ''' IsPostalCodeRequired, PostalCodeRegex (the pattern a postal code must match) and PostalCodeMask (the
        ''' same, shown to people, e.g. "9999 AA"). A listed country without rules requires neither. Throws
        ''' "No record found" for a code the country list does not hold.
        ''' </summary>
        Public Shared Function GetCountryStatePostalCodeRulesByCountryID(ByVal CountryCode As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "country " & CountryCode,
                "SELECT c.Country_ISO_2, ISNULL(r.IsStateRequired, 0) AS IsStateRequired, ISNULL(r.StateCodes, N'') AS StateCodes, " &
                "ISNULL(r.IsPostalCodeRequired, 0) AS IsPostalCodeRequired, ISNULL(r.PostalCodeRegex, N'') AS PostalCodeRegex, " &
                "ISNULL(r.PostalCodeMask, N'') AS PostalCodeMask FROM HB_tblCountries c " &
                "LEFT JOIN HB_tblCountryAddressRules r ON r.Country_ISO_2 = c.Country_ISO_2 WHERE UPPER(c.Country_ISO_2) = UPPER(@CountryCode)",
                General.Param("@CountryCode", If(CountryCode, String.Empty).Trim()))
        End Function

#End Region

    End Class

End Namespace
