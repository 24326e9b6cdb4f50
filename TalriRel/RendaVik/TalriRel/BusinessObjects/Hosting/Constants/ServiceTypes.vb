Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Constants

    ''' <summary>
    ''' The service (hosting) type of a plan or subscription. The values are the hosting type ids
    ''' stored in the HostingTypeId/PackageTypeId columns (the same numbers as
    ''' Utility.Constants.PackageTypes), and several names of one type share its id:
    ''' 1 Windows shared web hosting, 2 Linux hosting and non-hosting (misc) products,
    ''' 8 SSL certificates (once e-mail hosting), 10 domain names, 14 Dynamics CRM, 16 Exchange,
    ''' 17 SharePoint, 18 Skype for Business, 19 VPS, 21 Office 365 (CSP), 22 RDS.
    ''' </summary>
    Public Enum ServiceTypes
        WebHosting = 1
        SharedHosting = WebHosting
        WindowsHosting = WebHosting
        LinuxHosting = 2
        MiscProducts = LinuxHosting
        SSL = 8
        EMailHosting = SSL
        DomainHosting = 10
        DomainRegisteration = DomainHosting
        CRM = 14
        CRMExtension = CRM
        Exchange = 16
        SharedExchangeMailBox = Exchange
        Sharepoint = 17
        SharePointExtension = Sharepoint
        Skype4B = 18
        VPS = 19
        Virtualization = VPS
        Office365 = 21
        O365CSP = Office365
        RDSHosting = 22
    End Enum

End Namespace
