Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The resources (HB_tblResources) that group a plan's services rather than measure them: how many
    ''' of the grouped service a plan comes with (Hosting.HostingPlan.GetPlanResource).
    ''' </summary>
    Public Enum ResourceGrouping
        ''' <summary>
        ''' A Microsoft 365 plan's server package: 1 links the tenant to a hosted organisation of the
        ''' panel's own servers (Exchange, SharePoint, Skype for Business), 0 not.
        ''' </summary>
        O365Server = 2100
    End Enum

End Namespace
