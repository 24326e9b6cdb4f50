Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The reference data of the catalogue: billing cycles (HB_tblBillingCycles), countries and their
    ''' states, locales, currencies, the languages a company offers and the payment groups by currency.
    ''' </summary>
    Partial Public Class SystemSettings

#Region "Billing cycles"

        Private Const BillingCycleColumns As String = "CycleId, CycleName, Trans_Id, Months, IsDomainCycle"

        ''' <summary>
        ''' The active billing cycles (CycleId, CycleName, Trans_Id, Months, IsDomainCycle), by CycleId.
        ''' </summary>
        Public Shared Function GetBillingCycles() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT " & BillingCycleColumns & " FROM HB_tblBillingCycles WHERE IsActive = 1 ORDER BY CycleId")
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with the active billing cycles, as GetBillingCycles reads
        ''' them, and returns the DataSet.
        ''' </summary>
        Public Shared Function GetBillingCycles(ByVal Ds As DataSet, ByVal TableName As String) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT " & BillingCycleColumns & " FROM HB_tblBillingCycles WHERE IsActive = 1 ORDER BY CycleId")
            Return Ds
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with the registration periods a domain name of a TLD can
        ''' be bought for: the active domain cycles (whole years) of at least MinimumTerm years. Returns
        ''' the DataSet.
        ''' </summary>
        Public Shared Function GetDomainSelectableCycles(ByVal Ds As DataSet, ByVal TableName As String, ByVal MinimumTerm As Integer) As DataSet
            If Ds Is Nothing Then Ds = New DataSet()
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT " & BillingCycleColumns & " FROM HB_tblBillingCycles WHERE IsActive = 1 AND IsDomainCycle = 1 AND Months >= @Months ORDER BY Months",
                General.Param("@Months", MinimumTerm * 12))
            Return Ds
        End Function

#End Region

#Region "Countries and states"

        ''' <summary>
        ''' The active countries (CountryId, CountryName, Country_ISO_2, Country_ISO_3), by name.
        ''' </summary>
        Public Shared Function GetCountries() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT CountryId, CountryName, Country_ISO_2, Country_ISO_3 FROM HB_tblCountries WHERE IsActive = 1 ORDER BY CountryName")
        End Function

        ''' <summary>
        ''' The country row (HB_tblCountries: CountryId, CountryName, Country_ISO_2, Country_ISO_3). Throws
        ''' "No record found" when there is no such country.
        ''' </summary>
        Public Shared Function GetCountry(ByVal CountryId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "country " & CStr(CountryId),
                "SELECT CountryId, CountryName, Country_ISO_2, Country_ISO_3 FROM HB_tblCountries WHERE CountryId = @CountryId",
                General.Param("@CountryId", General.ToInt(CountryId)))
        End Function

        ''' <summary>
        ''' The country of a two-letter ISO 3166 code such as "US" (compared without regard to case), as
        ''' GetCountry reads it. Throws "No record found" when there is none.
        ''' </summary>
        Public Shared Function GetCountryByISOCode(ByVal ISOCode As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "country " & ISOCode,
                "SELECT CountryId, CountryName, Country_ISO_2, Country_ISO_3 FROM HB_tblCountries WHERE UPPER(Country_ISO_2) = @ISOCode",
                General.Param("@ISOCode", If(ISOCode, String.Empty).Trim().ToUpperInvariant()))
        End Function

        ''' <summary>
        ''' The states of a country (StateId, CountryId, StateName, StateCode; the last two also as Name and Code), by name.
        ''' </summary>
        Public Shared Function GetStates(ByVal CountryId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT StateId, CountryId, StateName, StateCode, StateName AS Name, StateCode AS Code FROM HB_tblStates WHERE CountryId = @CountryId ORDER BY StateName",
                General.Param("@CountryId", General.ToInt(CountryId)))
        End Function

#End Region

#Region "Locales, languages, currencies"

        ''' <summary>
        ''' The active locales (LocaleId, Culture, Name, Separater, GroupSeparater, FormatString), by name.
        ''' </summary>
        Public Shared Function GetLocales() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT LocaleId, Culture, Name, Separater, GroupSeparater, FormatString FROM HB_tblLocales WHERE IsActive = 1 ORDER BY Name")
        End Function

        ''' <summary>
        ''' The languages the company offers (LanguageId, Code, Name): those of its HB_tblCompanyLanguages
        ''' rows that are active, or every active language when it has none. By name.
        ''' </summary>
        Public Shared Function GetCompanyLanguages(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT l.LanguageId, l.Code, l.Name FROM HB_tblLanguages l WHERE l.IsActive = 1 AND " &
                "(l.LanguageId IN (SELECT LanguageId FROM HB_tblCompanyLanguages WHERE CompanyId = @CompanyId) " &
                "OR NOT EXISTS (SELECT 1 FROM HB_tblCompanyLanguages WHERE CompanyId = @CompanyId)) ORDER BY l.Name",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The active ISO currencies (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol), by ISO code.
        ''' </summary>
        Public Shared Function GetCurrencies() As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol FROM HB_tblCurrencies WHERE IsActive = 1 ORDER BY ISOSymbol")
        End Function

        ''' <summary>
        ''' The currency row (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol). Throws "No record found"
        ''' when there is none.
        ''' </summary>
        Public Shared Function GetCurrencyByCurrencyId(ByVal CurrencyId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "currency " & CStr(CurrencyId),
                "SELECT CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol FROM HB_tblCurrencies WHERE CurrencyId = @CurrencyId",
                General.Param("@CurrencyId", General.ToInt(CurrencyId)))
        End Function

        ''' <summary>
        ''' The currency row (CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol) of an ISO 4217 code such as
        ''' "EUR" (compared without regard to case). Throws "No record found" when there is none.
        ''' </summary>
        Public Shared Function GetCurrencyByCurrencyCode(ByVal CurrencyCode As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "currency " & CurrencyCode,
                "SELECT CurrencyId, CurrencyName, CurrencySymbol, ISOSymbol FROM HB_tblCurrencies WHERE UPPER(ISOSymbol) = UPPER(@ISOSymbol)",
                General.Param("@ISOSymbol", If(CurrencyCode, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The language a CRM or SharePoint package offers under a name such as "English" (compared without
        ''' regard to case), on the package's platform (HB_tblPackageLocales): Id, PackageId, HostPlatform,
        ''' LocaleName and SPLocaleId, the locale id (LCID, e.g. 1033) the platform's servers know it by.
        ''' Throws "No record found" when the package does not offer it.
        ''' </summary>
        Public Shared Function GetPackageLocaleByLocaleName(ByVal PackageId As Object, ByVal Platform As BusinessObjects.ResellerHostPlatform, ByVal LocaleName As String) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "locale " & LocaleName & " of package " & CStr(PackageId),
                "SELECT Id, PackageId, HostPlatform, LocaleName, SPLocaleId FROM HB_tblPackageLocales " &
                "WHERE PackageId = @PackageId AND HostPlatform = @HostPlatform AND LOWER(LocaleName) = LOWER(@LocaleName)",
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@HostPlatform", CInt(Platform)),
                General.Param("@LocaleName", If(LocaleName, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The company's payment group of a currency, named by its sign or its ISO code ("$", "USD"): the
        ''' payment group row (PGID, PGName, CurrencySymbol, CurrencyCode, CurrencyID…), the company's
        ''' default group first when several bill in it. Throws "No record found" when none does.
        ''' </summary>
        Public Shared Function GetPaymentGroupByCurrencySymbol(ByVal CompanyId As Object, ByVal CurrencySymbol As String) As SqlDataReader
            Dim symbol As String = If(CurrencySymbol, String.Empty).Trim()
            Return General.ExecuteRequiredReader(Nothing, "payment group in " & symbol,
                "SELECT * FROM HB_tblPaymentGroups WHERE CompanyId = @CompanyId AND (CurrencySymbol = @Symbol OR UPPER(CurrencyCode) = @Code) " &
                "ORDER BY IsDefault DESC, PGID",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@Symbol", symbol),
                General.Param("@Code", symbol.ToUpperInvariant()))
        End Function

#End Region

    End Class

End Namespace
