Imports System.Web

Partial Public Class Helper

#Region "Menu"

    ''' <summary>
    ''' The folder of the menu files (the TreeNode XML the menus load), under the application root.
    ''' </summary>
    Public Const MenuFolder As String = "~/App_Data/Menus/"

    ''' <summary>
    ''' The menu file of the customer panel (customers and their contacts).
    ''' </summary>
    Public Const ClientMenuFile As String = "Client.xml"

    ''' <summary>
    ''' The menu file of the staff panels (provider, resellers and sub-resellers).
    ''' </summary>
    Public Const StaffMenuFile As String = "Staff.xml"

    ''' <summary>
    ''' The navigation menu of the signed-in user as the side-bar markup the panel's pages show: the
    ''' customer menu for a customer or a customer's contact, else the staff menu, with the entries the
    ''' user's modules, licence, role and permissions allow, and the entry of the page referrer (the
    ''' page's address; empty: the request's) marked as selected.
    ''' </summary>
    Public Shared Function GetMenu(ByVal referrer As String) As String
        Dim isClientMenu As Boolean = IsLoggedInAsCustomer() OrElse IsLoggedInAsCustomerContact
        Dim menuFile As String = HttpContext.Current.Server.MapPath(MenuFolder & If(isClientMenu, ClientMenuFile, StaffMenuFile))
        Dim menu As New CollapsibleSidebarMenu(isClientMenu)
        Return menu.InitializeMenuHtml(menuFile, If(referrer, String.Empty).ToLower())
    End Function

#End Region

End Class
