Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A hosting platform whose servers a package's services run on, where the platform has settings of
    ''' its own per package (e.g. the languages a package offers, HB_tblPackageLocales.HostPlatform). The
    ''' values are the platform's service (package) types.
    ''' </summary>
    Public Enum ResellerHostPlatform
        CRM = 14
        SharePoint = 17
    End Enum

End Namespace
