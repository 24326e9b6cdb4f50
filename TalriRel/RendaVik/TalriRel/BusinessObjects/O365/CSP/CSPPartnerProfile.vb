Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    ''' <summary>
    ''' A company's Microsoft CSP partner profile (HB_tblCSPPartnerProfiles): the partner's tenant and the
    ''' application the panel calls Microsoft's partner services as. The secret stays encrypted here.
    ''' </summary>
    <Serializable()>
    Public Class CSPPartnerProfile

        Public Property PartnerProfileId As Integer
        Public Property CompanyId As Integer
        Public Property ProfileName As String = String.Empty
        ''' <summary>The partner's Microsoft tenant (its id or domain).</summary>
        Public Property PartnerTenantId As String = String.Empty
        Public Property ApplicationId As String = String.Empty
        ''' <summary>The application's secret, as stored (Utility.Encrypt).</summary>
        Public Property EncryptedApplicationSecret As String = String.Empty

    End Class

End Namespace
