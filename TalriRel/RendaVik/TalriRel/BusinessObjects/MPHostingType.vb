Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The kinds of panel account a WHMCS service (or add-on) can stand for (HB_tblWHMCSToMPHostings.MPHostingTypeId).
    ''' </summary>
    Public Class MPHostingType

        ''' <summary>
        ''' Hosting type ids of panel accounts that are not a plain package type: SoldAddon, an add-on sold on a
        ''' subscription (its MPHostingId is the SoldAddOnId; the package type add-ons are billed under).
        ''' </summary>
        Public Enum HostingTypeId
            SoldAddon = DBCore.Billing.AddOnPackageTypeId
        End Enum

    End Class

End Namespace
