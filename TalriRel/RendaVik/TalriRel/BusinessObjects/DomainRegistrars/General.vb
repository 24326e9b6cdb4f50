Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Output

Namespace RendaVik.TalriRel.BusinessObjects.DomainRegistrars

    ''' <summary>
    ''' The domain registrars a company registers domain names at (HB_tblDomainRegistrars). A registrar
    ''' of type 1 answers availability checks through its API, at the appSetting DomainRegistrarURL; the
    ''' panel signs its requests with the company's API login at the registrar (HTTP basic
    ''' authentication). A registrar of type 0 only records orders and checks nothing.
    ''' </summary>
    Public Class General

        ''' <summary>
        ''' The name of the appSetting that holds the registrar API's address.
        ''' </summary>
        Public Const RegistrarURLSetting As String = "DomainRegistrarURL"

        ''' <summary>
        ''' The message of the exception thrown when no availability check can be made for the TLD (the
        ''' registrar checks nothing, or does not serve the TLD): "NI", not implemented.
        ''' </summary>
        Public Const NotImplementedMessage As String = "NI"

        ''' <summary>
        ''' True when SLD.TLD can be registered (or transferred in) at the registrar, False when it is
        ''' taken. The registrar is RegistrarId when given (a registrar of the company or of its parent
        ''' company), else the TLD's registrar, else the company's default one. Throws Exception("NI")
        ''' when no check can be made for the TLD, and an exception with the registrar's reason when the
        ''' check fails (an invalid name, the registrar cannot be reached…).
        ''' </summary>
        Public Shared Function CheckDomain(ByVal SLD As String, ByVal TLD As String, ByVal CompanyId As String, ByVal RegistrarId As String) As Boolean
            Dim extension As String = If(TLD, String.Empty).Trim().TrimStart("."c).ToLowerInvariant()
            Dim name As String = If(SLD, String.Empty).Trim().ToLowerInvariant()
            Dim registrar As DataRow = FindRegistrar(DBCore.General.ToInt(CompanyId), extension, DBCore.General.ToInt(RegistrarId))
            If CInt(registrar("RegistrarType")) <> 1 Then Throw New Exception(NotImplementedMessage)

            Dim baseUrl As String = DBCore.General.RequiredAppSetting(RegistrarURLSetting, "the domain registrar's address")
            Dim password As String = DBCore.General.ToText(registrar("APIPassword"))
            If password.Length > 0 Then password = Utility.Utility.Decrypt(password)
            Dim account As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(DBCore.General.ToText(registrar("APIUserName")) & ":" & password))

            Dim requestError As CSPRequestError = Nothing
            Dim answer As String = RestRequestHelper.ProcessRestRequest(
                baseUrl.TrimEnd("/"c) & "/check?sld=" & Uri.EscapeDataString(name) & "&tld=" & Uri.EscapeDataString(extension), "GET", String.Empty,
                New Dictionary(Of String, String) From {{"Accept", "application/json"}, {"Authorization", "Basic " & account}}, requestError)
            If requestError IsNot Nothing Then
                If requestError.Code = "TLDNotServed" Then Throw New Exception(NotImplementedMessage)
                Throw New Exception(requestError.Description)
            End If
            Return CBool(JObject.Parse(answer)("available"))
        End Function

        ''' <summary>
        ''' The registrar row to check the TLD at (see CheckDomain). Throws "No record found" when the
        ''' company has none.
        ''' </summary>
        Private Shared Function FindRegistrar(ByVal CompanyId As Integer, ByVal TLD As String, ByVal RegistrarId As Integer) As DataRow
            Dim registrars As DataTable = DBCore.General.FillTable(Nothing, "Registrars",
                "SELECT r.RegistrarId, r.RegistrarType, r.APIUserName, r.APIPassword, r.IsDefault, r.CompanyId, " &
                "(SELECT COUNT(*) FROM HB_tblDomainTLDs t WHERE t.RegistrarId = r.RegistrarId AND t.TLD = @TLD AND t.IsActive = 1) AS ServesTLD " &
                "FROM HB_tblDomainRegistrars r WHERE r.IsActive = 1 AND (r.CompanyId = @CompanyId OR r.CompanyId IN " &
                "(SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId)) " &
                "AND (@RegistrarId = 0 OR r.RegistrarId = @RegistrarId) " &
                "ORDER BY ServesTLD DESC, CASE WHEN r.CompanyId = @CompanyId THEN 0 ELSE 1 END, r.IsDefault DESC, r.RegistrarId",
                DBCore.General.Param("@TLD", TLD),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@RegistrarId", RegistrarId))
            If registrars.Rows.Count = 0 Then
                Throw New DataException("No record found: no domain registrar of company " & CompanyId & If(RegistrarId > 0, " with id " & RegistrarId, "") & ".")
            End If
            Return registrars.Rows(0)
        End Function

    End Class

End Namespace
