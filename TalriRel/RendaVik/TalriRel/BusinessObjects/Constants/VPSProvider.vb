Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The virtualisation platform behind a VPS server, as stored in the server's provider id
    ''' (VPSProvisioning._ProviderId). Hyper-V guests get a guest shutdown and their network
    ''' settings from an attached floppy image; the other platforms are turned off hard and are
    ''' restarted by a shutdown and a start instead of a reset.
    ''' </summary>
    Public Enum VPSProvider
        HyperV = 1
        VMWare = 2
        CloudStack = 3
        DigitalOcean = 4
        AtmosphereOnline = 5
        Alternative = 6
    End Enum

End Namespace
