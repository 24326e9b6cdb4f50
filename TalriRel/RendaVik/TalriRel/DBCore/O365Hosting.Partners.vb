Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The CSP partner profiles Microsoft 365 plans are sold through (HB_tblCSPPartnerProfiles).
    ''' </summary>
    Partial Public Class O365Hosting

        ''' <summary>
        ''' A CSP partner profile: PartnerProfileId, CompanyId, ProfileName, PartnerTenantId, ApplicationId,
        ''' ApplicationSecret (encrypted), IsActive. No row when there is none.
        ''' </summary>
        Public Shared Function GetCSPPartnerProfile(ByVal PartnerProfileId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblCSPPartnerProfiles", "PartnerProfileId", PartnerProfileId)
        End Function

    End Class

End Namespace
