Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Output

Namespace RendaVik.TalriRel.BusinessObjects

    Partial Public Class CountryInfo

#Region "Lists and look-ups"

        ''' <summary>
        ''' The name of the appSetting that holds the address of the IP-to-country look-up (an address is
        ''' looked up at IPToCountryURL + "json/{address}").
        ''' </summary>
        Public Const IPToCountryURLSetting As String = "IPToCountryURL"

        ''' <summary>
        ''' The active countries, by name.
        ''' </summary>
        Public Shared Function GetList() As List(Of CountryInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetCountries()
                Return DBCore.General.ReadList(reader, Function(row) New CountryInfo With {
                    .CountryId = CInt(row("CountryId")),
                    .CountryName = DBCore.General.ToText(row("CountryName")),
                    .CountryISOCode = DBCore.General.ToText(row("Country_ISO_2"))})
            End Using
        End Function

        ''' <summary>
        ''' The country of the panel's list with that id; with ActiveOnly only an active one. Nothing when
        ''' there is none.
        ''' </summary>
        Public Shared Function GetCountry(ByVal CountryId As Object, ByVal ActiveOnly As Boolean) As CountryInfo
            Return Filtered(Find(New CountryInfo With {.CountryId = DBCore.General.ToInt(CountryId)}), ActiveOnly)
        End Function

        ''' <summary>
        ''' The country of the panel's list with that name (compared as the database compares text); with
        ''' ActiveOnly only an active one. Nothing when there is none.
        ''' </summary>
        Public Shared Function GetCountryByName(ByVal CountryName As Object, ByVal ActiveOnly As Boolean) As CountryInfo
            Return Filtered(Find(New CountryInfo With {.CountryName = DBCore.General.ToText(CountryName)}), ActiveOnly)
        End Function

        Private Shared Function Filtered(ByVal Country As CountryInfo, ByVal ActiveOnly As Boolean) As CountryInfo
            If Country Is Nothing OrElse Not ActiveOnly Then Return Country
            Dim active As Object = DBCore.General.ExecuteScalar(Nothing, "SELECT IsActive FROM HB_tblCountries WHERE CountryId = @CountryId",
                                                                DBCore.General.Param("@CountryId", Country.CountryId))
            Return If(active IsNot Nothing AndAlso CBool(active), Country, Nothing)
        End Function

        ''' <summary>
        ''' The country of the panel's list an IP address (IPv4 or IPv6) is in, as the IP-to-country
        ''' look-up places it; Nothing when the look-up knows no country for it or the country is not in
        ''' the panel's list. Throws when the look-up cannot be asked or refuses the address.
        ''' </summary>
        Public Shared Function GetByIP(ByVal IPAddress As String) As CountryInfo
            Dim baseUrl As String = DBCore.General.RequiredAppSetting(IPToCountryURLSetting, "the IP-to-country look-up's address")
            Dim requestError As CSPRequestError = Nothing
            Dim answer As String = RestRequestHelper.ProcessRestRequest(baseUrl.TrimEnd("/"c) & "/json/" & Uri.EscapeDataString(If(IPAddress, String.Empty).Trim()),
                "GET", String.Empty, New Dictionary(Of String, String) From {{"Accept", "application/json"}}, requestError)
            If requestError IsNot Nothing Then
                If requestError.Code = "NotFound" Then Return Nothing
                Throw New InvalidOperationException("IP-to-country look-up of " & IPAddress & ": " & requestError.Description)
            End If
            Return Find(New CountryInfo With {.CountryISOCode = CStr(JObject.Parse(answer)("countryCode"))})
        End Function

#End Region

    End Class

    Partial Public Class StateInfo

        Public Property StateId As Integer

        ''' <summary>
        ''' The postal abbreviation, e.g. "NY".
        ''' </summary>
        Public Property StateCode As String = String.Empty

        Public Property CountryId As Integer

        ''' <summary>
        ''' The states of a country, by name. Empty for a country with none listed.
        ''' </summary>
        Public Shared Function GetList(ByVal CountryId As Integer) As List(Of StateInfo)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetStates(CountryId)
                Return DBCore.General.ReadList(reader, Function(row) New StateInfo With {
                    .StateId = CInt(row("StateId")),
                    .StateName = DBCore.General.ToText(row("StateName")),
                    .StateCode = DBCore.General.ToText(row("StateCode")),
                    .CountryId = CInt(row("CountryId"))})
            End Using
        End Function

    End Class

End Namespace
