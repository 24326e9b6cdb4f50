Imports System.Configuration
Imports System.Reflection
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility

''' <summary>
''' The API's database (ApiFixture: the provider's API user) with the stand-ins of the hosts the catalogue
''' methods call (the domain registrar, the IP-to-country look-up, the CSP catalogue) and the panel's settings
''' pointed at them; and reseller 61 (product-based, selling web hosting but neither Exchange nor domain
''' names) with its API user "reseller-api" and its account with the provider, customer 610 (in Germany).
''' </summary>
Public Class CatalogueFixture
    Inherits ApiFixture
    Implements IDisposable

    Public Const ResellerLogin = "reseller-api"
    Private ReadOnly _standIns As New List(Of StandInProcess)

    Public Sub New()
        StartStandIn("DomainRegistrar", "DomainRegistrarURL")
        StartStandIn("IPToCountry", "IPToCountryURL")
        StartStandIn("CSPCatalogue", "CSPCatalogueURL")
        Execute("SET IDENTITY_INSERT HB_tblCompanies ON; INSERT INTO HB_tblCompanies (CompanyId, ParentCompanyId, CName, ResellerType) VALUES (61, 1, N'Reseller 61', 1); SET IDENTITY_INSERT HB_tblCompanies OFF")
        Execute("INSERT INTO HB_tblCompanySettings (CompanyId, ExchangeEnabled, WebHostingEnabled, DomainRegistrarsEnabled) VALUES (61, 0, 1, 0)")
        Execute("INSERT INTO HB_tblEmployees (CompanyId, RoleId, FirstName, LastName, PassportLogin, PassportPassword, IsAPIUser) VALUES (61, 0, N'Reseller', N'API', @p0, @p1, 1)",
                SystemSettings.EncryptLogin(ResellerLogin), Utility.Encrypt(Password))
        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, OwnerId, FirstName, LastName, CountryId) VALUES (610, 1, 61, N'Rita', N'Reseller', 9); SET IDENTITY_INSERT HB_tblCustomers OFF")
    End Sub

    ''' <summary>
    ''' Starts a stand-in of stubs/ and points the panel's appSetting at it.
    ''' </summary>
    Private Sub StartStandIn(name As String, setting As String)
        Dim standIn As New StandInProcess(name & " stand-in", StandInProcess.BuiltDll(name), "")
        _standIns.Add(standIn)
        PanelFixture.SetAppSetting(setting, $"http://127.0.0.1:{standIn.Port}/")
    End Sub

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        _standIns.ForEach(Sub(s) s.Dispose())
        MyBase.Dispose()
    End Sub
End Class
