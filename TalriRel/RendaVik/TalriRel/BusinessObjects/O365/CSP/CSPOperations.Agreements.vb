Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    Partial Public Class CSPOperations

#Region "Partner profiles and agreements"

        ''' <summary>
        ''' A CSP partner profile by its id. Throws "No record found" when there is none.
        ''' </summary>
        Public Shared Function GetCSPProfile(ByVal PartnerProfileId As Integer) As CSPPartnerProfile
            Using reader As SqlDataReader = DBCore.O365Hosting.GetCSPPartnerProfile(PartnerProfileId)
                If Not reader.Read() Then Throw New DataException("No record found: CSP partner profile " & PartnerProfileId & ".")
                Return New CSPPartnerProfile With {
                    .PartnerProfileId = CInt(reader("PartnerProfileId")),
                    .CompanyId = CInt(reader("CompanyId")),
                    .ProfileName = General.ToText(reader("ProfileName")),
                    .PartnerTenantId = General.ToText(reader("PartnerTenantId")),
                    .ApplicationId = General.ToText(reader("ApplicationId")),
                    .EncryptedApplicationSecret = General.ToText(reader("ApplicationSecret"))}
            End Using
        End Function

        ''' <summary>
        ''' The agreements the partner's customers accept in a market (CountryCode, ISO 3166 two letters), read
        ''' from Microsoft's partner services (CSPCatalogueURL + "v1/agreements") as the partner; the culture
        ''' (e.g. en-us) asks for their texts in that language. Throws with the service's reason when it refuses.
        ''' </summary>
        Public Shared Function GetMicrosoftAgreements(ByVal Profile As CSPPartnerProfile, ByVal Culture As String, ByVal CountryCode As String) As List(Of AgreementMetaData)
            If Profile Is Nothing Then Throw New ArgumentNullException(NameOf(Profile))
            Dim answer As JObject = CallCSPServices("GET", "v1/agreements?country=" & Uri.EscapeDataString(If(CountryCode, String.Empty).Trim()), String.Empty,
                New Dictionary(Of String, String) From {{"Accept", "application/json"}, {"Accept-Language", If(Culture, String.Empty)},
                                                        {"X-Partner-Tenant", Profile.PartnerTenantId}}, "CSP agreements")
            Dim agreements As New List(Of AgreementMetaData)
            For Each item As JObject In CType(answer("items"), JArray)
                agreements.Add(New AgreementMetaData With {
                    .TemplateId = CStr(item("templateId")),
                    .AgreementType = CType([Enum].Parse(GetType(AgreementType), CStr(item("agreementType")), True), AgreementType),
                    .AgreementLink = New Uri(CStr(item("agreementLink")))})
            Next
            Return agreements
        End Function

        ''' <summary>
        ''' The agreements of a market as GetMicrosoftAgreements reads them, for the partner profile's id.
        ''' </summary>
        Public Shared Function GetMicrosoftAgreements(ByVal PartnerProfileId As Integer, ByVal Culture As String, ByVal CountryCode As String) As List(Of AgreementMetaData)
            Return GetMicrosoftAgreements(GetCSPProfile(PartnerProfileId), Culture, CountryCode)
        End Function

#End Region

    End Class

End Namespace
