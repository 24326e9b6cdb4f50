Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports DBGeneral = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.DomainRegistrars

    ''' <summary>
    ''' The domain registrars a company registers domain names through (HB_tblDomainRegistrars), each
    ''' reached at its API address with JSON requests.
    ''' </summary>
    Public Class General

        ''' <summary>
        ''' True when SLD.TLD can be registered: no subscription of the panel holds it and the
        ''' registrar (RegistrarId, or the one the TLD is registered through when it is empty or "0")
        ''' answers that it is free. When the company has no such active registrar the check cannot be
        ''' made: an exception with the message "NI" is thrown. A registrar that refuses or cannot be
        ''' reached throws with its reason.
        ''' </summary>
        Public Shared Function CheckDomain(ByVal SLD As String, ByVal TLD As String, ByVal CompanyId As String, ByVal RegistrarId As String) As Boolean
            Dim name As String = (If(SLD, String.Empty).Trim() & "." & If(TLD, String.Empty).Trim().TrimStart("."c)).ToLowerInvariant()
            If String.IsNullOrWhiteSpace(SLD) OrElse String.IsNullOrWhiteSpace(TLD) Then Throw New ArgumentException("The domain name is incomplete.")

            Dim apiUrl As Object = DBGeneral.ExecuteScalar(Nothing,
                "SELECT r.ApiURL FROM HB_tblDomainRegistrars r WHERE r.IsActive = 1 AND r.CompanyId IN (@CompanyId, 1) AND r.RegistrarId = " &
                "CASE WHEN @RegistrarId > 0 THEN @RegistrarId ELSE (SELECT TOP 1 t.RegistrarId FROM HB_tblDomainTLDs t WHERE t.TLD = @TLD AND t.IsActive = 1) END",
                DBGeneral.Param("@CompanyId", DBGeneral.ToInt(CompanyId)), DBGeneral.Param("@RegistrarId", DBGeneral.ToInt(RegistrarId)),
                DBGeneral.Param("@TLD", TLD.Trim().TrimStart("."c)))
            If apiUrl Is Nothing OrElse apiUrl.ToString().Trim().Length = 0 Then Throw New Exception("NI")

            If DBGeneral.ExecuteScalar(Nothing,
                "SELECT TOP 1 Id FROM HB_tblSubscriptions WHERE PackageTypeId = 10 AND IsCancelled = 0 AND SubscriptionName = @Name",
                DBGeneral.Param("@Name", name)) IsNot Nothing Then Return False

            Dim answer As JObject = JObject.Parse(DBCore.JsonHttp.Post(apiUrl.ToString().Trim(), New JObject From {{"command", "check"}, {"domain", name}}))
            Dim available As JToken = answer("available")
            If available Is Nothing OrElse available.Type <> JTokenType.Boolean Then Throw New InvalidOperationException("The registrar gave no answer for " & name & ".")
            Return CBool(available)
        End Function

    End Class

End Namespace
