Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' How a user chose to see the panel's menu (kept in the session and the "MachMenu" cookie).
    ''' </summary>
    Public Enum MenuTypes
        ''' <summary>The menu as a tree of expandable entries (the default).</summary>
        TreeMenu = 0
        ''' <summary>The menu as a collapsible side bar.</summary>
        SidebarMenu = 1
    End Enum

End Namespace
