Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Xml
Imports System.Linq
Imports System.Collections.Generic
Imports RendaVik.O365.DataModels.Entities.CSP

''' <summary>
''' Base for the panel menus. It loads TreeNode elements from an XML file into MenuItem objects,
''' adds custom entries from the database, and hides entries by module, template and permission. It
''' then marks the entry for the current page and leaves the rendering to a derived class. One
''' instance is meant to build one menu for one request.
''' </summary>
Public MustInherit Class TalriRelMenu

    ''' <summary>
    ''' Set to True by the first selection, whether SetItemProperties matched by URL or
    ''' SelectCurrentPageMenuItem matched in its page table. While it is True, no other item is
    ''' selected by URL and the staff page table is skipped. Nothing in this class sets it back to
    ''' False, not even ClearSelection, so it lasts as long as the instance.
    ''' </summary>
    Private _hasItemSelected As Boolean

    ''' <summary>
    ''' Backing field for SelectedItem. It holds the last item marked by either selection route. On
    ''' the customer panel a table match can therefore overwrite an item chosen earlier by URL.
    ''' </summary>
    Private _selectedItem As MenuItem

    ''' <summary>
    ''' Read only by AddCustomItemsToMenuFromDatabase, which uses it to build the fallback icon path
    ''' under "/App_Themes/" for a database entry that has no usable image.
    ''' </summary>
    Private _currentUITheme As String

    ''' <summary>
    ''' False for staff panels, True for the customer panel. It must be set before BuildMenu,
    ''' because selection, hiding and the PST rule branch on it.
    ''' </summary>
    Protected _IsClientMenu As Boolean

    ''' <summary>
    ''' Element name that marks a menu entry. AddMenuItems and AddSubItems compare it with
    ''' OrdinalIgnoreCase, so "treenode" or "TREENODE" counts as well.
    ''' </summary>
    Protected _xmlItemTag As String

    ''' <summary>
    ''' Attribute whose raw value becomes ItemIdentifier. That value is the key that FindItem,
    ''' HideMenuItem and AddCustomItemsToMenuFromDatabase search for, so changing this name changes
    ''' every lookup key in the class.
    ''' </summary>
    Protected _xmlItemIdentifier As String

    Protected _xmlItemImageAttrib As String

    Protected _xmlItemTextAttrib As String

    ''' <summary>
    ''' Its value is copied verbatim into ItemSelectAction. Database entries always get "Select"
    ''' instead, whatever their row contains.
    ''' </summary>
    Protected _xmlItemSelectActionAttrib As String

    ''' <summary>
    ''' Its value goes through CType(…, Boolean) in SetItemProperties. Text that does not convert to
    ''' a Boolean throws there, and nothing in BuildMenu catches it.
    ''' </summary>
    Protected _xmlItemExpandStateAttrib As String

    ''' <summary>
    ''' Source of ItemUrl. The value is resolved to an absolute path when possible, and the result
    ''' is the string that SetItemProperties compares with the referrer to select by URL.
    ''' </summary>
    Protected _xmlItemValueAttrib As String

    Protected _xmlItemToolTipAttrib As String

    ''' <summary>
    ''' Its value is copied into ItemIconClass. Database entries take a class from a "cssClass"
    ''' column instead, but only when the result set has that column.
    ''' </summary>
    Protected _xmlItemIconAttrib As String

    ''' <summary>
    ''' Holds only the top-level items; children are reached through MenuItem. It is never cleared.
    ''' </summary>
    Protected _menuItems As New List(Of MenuItem)

    ''' <summary>
    ''' Holds the page used for highlighting. A non-empty referrer is stored exactly as passed, in
    ''' any case, while RawUrl is stored lowercased. The property getter lowercases both on every
    ''' read.
    ''' </summary>
    Protected _currentPageReferrer As String

    ''' <summary>
    ''' Returns the list object itself, not a copy. Items a caller adds or removes here are seen by
    ''' FindItem, HideMenuItem and the derived rendering methods.
    ''' </summary>
    Public ReadOnly Property MenuItems() As List(Of MenuItem)
        Get
            Return _menuItems
        End Get
    End Property


    ''' <summary>
    ''' The setter only stores the reference. It neither sets IsSelected on the item nor sets
    ''' _hasItemSelected, so assigning it from outside does not stop a later selection by URL.
    ''' </summary>
    Public Property SelectedItem() As MenuItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As MenuItem)
            _selectedItem = value
        End Set
    End Property

    ''' <summary>
    ''' Set to "silver" in the constructor. It has to be changed before BuildMenu runs to affect the
    ''' fallback icon paths of database entries.
    ''' </summary>
    Public Property CurrentUITheme() As String
        Get
            Return _currentUITheme
        End Get
        Set(ByVal value As String)
            _currentUITheme = value
        End Set
    End Property

    ''' <summary>
    ''' The getter lowercases on every read, and the setter stores the value as given. A Nothing
    ''' value makes the getter throw, so BuildMenu must set it before the first read.
    ''' </summary>
    Public Property CurrentPageReferrer() As String
        Get
            Return _currentPageReferrer.ToLower
        End Get
        Set(ByVal value As String)
            _currentPageReferrer = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor is Protected, so only derived classes can create a menu. A derived
    ''' constructor can replace any of these attribute names after MyBase.New and before BuildMenu,
    ''' and SetItemProperties then reads the new names, because its Select Case compares against the
    ''' fields and not against literals.
    ''' </summary>
    Protected Sub New()
        ' Defines item attributes as per xml schema
        _xmlItemTag = "TreeNode"
        ' The identifier and the display text come from the same attribute. Every identifier in
        ' this class is therefore the raw Text value, such as "pcc|reseller|list,M0004".
        _xmlItemIdentifier = "Text"
        _xmlItemImageAttrib = "ImageUrl"
        _xmlItemTextAttrib = "Text"
        _xmlItemSelectActionAttrib = "SelectAction"
        _xmlItemExpandStateAttrib = "Expanded"
        _xmlItemValueAttrib = "Value"
        _xmlItemToolTipAttrib = "ToolTip"

        ' The selection starts empty. The first match, either by URL while the XML is read or from
        ' the page table afterwards, fills both fields.
        Me._hasItemSelected = False
        Me._selectedItem = Nothing
        _xmlItemIconAttrib = "cssClass"
        ' Used in the fallback icon path for custom database entries.
        CurrentUITheme = "silver"
        ' Staff menu by default. The customer panel has to set it to True before BuildMenu, or it
        ' gets the staff page table and the staff hiding rules.
        _IsClientMenu = False
    End Sub

    ''' <summary>
    ''' Copies the known attributes of one TreeNode onto mi. Other attributes are ignored.
    ''' </summary>
    Private Sub SetItemProperties(ByRef mi As MenuItem, ByVal xNode As XmlNode)
        ' Attributes are processed one at a time in the order they appear in the XML. Each Case
        ' reads its attribute again by name instead of using xAttribute.Value, which gives the
        ' same text for that name.
        For Each xAttribute As XmlAttribute In xNode.Attributes
            Select Case xAttribute.Name
                Case Me._xmlItemExpandStateAttrib
                    ' The value must be "True" or "False". Anything else throws
                    ' InvalidCastException and aborts the build.
                    mi.IsExpanded = CType(xNode.Attributes(_xmlItemExpandStateAttrib).Value, Boolean)
                Case Me._xmlItemIdentifier
                    ' Select Case takes the first case that matches. With both names set to
                    ' "Text", this case also fills ItemText.
                    mi.ItemIdentifier = xNode.Attributes(_xmlItemIdentifier).Value
                    mi.ItemText = GetDisplayText(xNode.Attributes(_xmlItemIdentifier).Value)
                Case Me._xmlItemIconAttrib
                    ' The class names are stored exactly as written; nothing here checks them.
                    mi.ItemIconClass = xNode.Attributes(_xmlItemIconAttrib).Value
                Case Me._xmlItemSelectActionAttrib
                    ' Stored as raw text, without being checked against any list of allowed
                    ' actions.
                    mi.ItemSelectAction = xNode.Attributes(_xmlItemSelectActionAttrib).Value

                ' Reached only if a derived class gives _xmlItemTextAttrib a name different from
                ' the identifier's.
                Case Me._xmlItemTextAttrib
                    mi.ItemText = GetDisplayText(xNode.Attributes(_xmlItemTextAttrib).Value)
                Case Me._xmlItemValueAttrib
                    Try
                        ' "~/" paths are resolved against the application root. If the handler is
                        ' not a Page, or the path cannot be resolved, the raw value is kept.
                        Dim itemUrl As String = xNode.Attributes(_xmlItemValueAttrib).Value
                        If HttpContext.Current IsNot Nothing Then
                            Dim page = CType(HttpContext.Current.Handler, Page)
                            ' ResolveUrl turns an application-relative path into a rooted one. For
                            ' example, "~/billing/list.aspx" becomes "/app/billing/list.aspx" when
                            ' the site runs under "/app", and "/billing/list.aspx" at the site
                            ' root. That rooted form is what the selection test below compares
                            ' with the referrer.
                            mi.ItemUrl = page.ResolveUrl(itemUrl)
                        Else
                            ' Used when there is no current request, for example during a
                            ' background build. VirtualPathUtility.ToAbsolute accepts only rooted
                            ' or "~/" paths, so a plain relative value such as "list.aspx" throws
                            ' and falls into the Catch.
                            mi.ItemUrl = VirtualPathUtility.ToAbsolute(itemUrl)
                        End If
                    Catch
                        ' The fallback keeps the attribute text unchanged, including any leading
                        ' "~". The selection test below strips that "~" with TrimStart before it
                        ' compares.
                        mi.ItemUrl = xNode.Attributes(_xmlItemValueAttrib).Value
                    End Try
            End Select
        Next

        'By default...
        mi.IsCustomMenuItem = False
        mi.IsSelected = False

        ' This is the first of the two ways an item gets selected: by URL, in document order, at
        ' most once per build. A parent goes through here before its children, so a parent whose
        ' URL matches wins over a child that also matches.
        If mi.ItemUrl.Contains("/") AndAlso Not Me._hasItemSelected Then
            ' This is a substring match on lowercase text, with any leading "~" removed. An
            ' unresolved "~/clients/clientslist.aspx" becomes "/clients/clientslist.aspx", which
            ' matches the referrer "/clients/clientslist.aspx?rt=0". A resolved URL carries the
            ' application path, and so does RawUrl.
            If (Me.CurrentPageReferrer.ToLower.Contains(mi.ItemUrl.ToLower.TrimStart("~"))) Then
                mi.IsSelected = True
                Me._hasItemSelected = True
                Me.SelectedItem = mi
                ' For sub-items, ItemParent was set by AddSubItems before this method ran, so the
                ' item is already linked to its parent when Expand is called. Top-level items get
                ' no ItemParent from AddMenuItems.
                mi.Expand()
            End If
        End If

        ' Every item from XML starts visible. Hiding happens later through HideItem.
        mi.IsVisible = True
    End Sub

    ''' <summary>
    ''' Order matters here. The XML items must exist before the custom database items, because those
    ''' are attached to parents found with FindItem. Hiding runs after both, so it covers the custom
    ''' entries too. Selection runs after hiding, and permissions run last. _menuItems is never
    ''' cleared, so a second call on the same instance appends a second copy of every item.
    ''' _hasItemSelected also stays set from the first pass.
    ''' </summary>
    Protected Overridable Sub BuildMenu(menuFile As String, referrer As String)

        ' A non-empty referrer replaces the request URL as the page to highlight. RawUrl is used
        ' only when none is given.
        _currentPageReferrer = If(String.IsNullOrEmpty(referrer), HttpContext.Current.Request.RawUrl.ToLower, referrer)

        ' The document is loaded in full before anything is added to _menuItems, so a load failure
        ' leaves the list as it was.
        Dim xMenu As New XmlDocument()
        ' A missing file or malformed XML throws here and nothing is built.
        xMenu.Load(menuFile)
        ' Get root nodes and add child items to the _menuitems array
        For Each xNode As XmlNode In xMenu.ChildNodes
            ' The document's own children can include the XML declaration, processing instructions
            ' and comments. Only the root element is passed to AddMenuItems, which then walks down
            ' to the TreeNode elements.
            If xNode.NodeType = XmlNodeType.Element Then
                AddMenuItems(xNode)
            End If
        Next

        ' Runs after the XML load, so the parents of database entries can be found with FindItem.
        ' It runs before any hiding, so RemoveUnwantedMenuItems and AccessAllowed can also hide
        ' database entries by their NodeUniqueText identifiers.
        AddCustomItemsToMenuFromDatabase()

        'Remove Unwanted Items
        RemoveUnwantedMenuItems()

        'Mark the currently selected menuitem in the tree
        SelectCurrentPageMenuItem(referrer)

        ' Only EndUser and Admin logins get the per-employee permission pass. The first "|" field
        ' of the decrypted AuditAccount value must be the LoginType name. If the session value is
        ' missing or cannot be decrypted, the exception is swallowed and the permission hides are
        ' skipped.
        Try
            ' The session value is decrypted twice, once for each comparison, because Or evaluates
            ' both sides. A first field that is neither LoginType name skips AccessAllowed, and
            ' the menu then keeps only the filtering from RemoveUnwantedMenuItems.
            If (Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|"c)(0) = LoginType.EndUser.ToString _
            Or Utility.Decrypt(HttpContext.Current.Session("AuditAccount")).Split("|"c)(0) = LoginType.Admin.ToString) Then
                ' Runs after selection. An entry that it hides can still be SelectedItem, and the
                ' URLs it rewrites are changed after the match by URL has already been made.
                AccessAllowed()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds the menu and returns the control from the derived class.
    ''' </summary>
    Public Overridable Function InitializeMenu(menuFile As String, referrer As String) As Control

        ' BuildMenu computes the same value again from the same referrer, so both assignments
        ' store the same string for one request.
        _currentPageReferrer = If(String.IsNullOrEmpty(referrer), HttpContext.Current.Request.RawUrl.ToLower, referrer)

        ' BuildMenu fills _menuItems. GetMenuForWebUI in the derived class then turns that list
        ' into a control.
        BuildMenu(menuFile, referrer)

        'delegate construction of the menuComponent to the class derived from menu
        Return (GetMenuForWebUI())

    End Function

    ''' <summary>
    ''' Builds the menu and returns the markup from the derived class.
    ''' </summary>
    Public Overridable Function InitializeMenuHtml(menuFile As String, referrer As String) As String

        ' Same referrer handling as InitializeMenu; only the output form differs.
        _currentPageReferrer = If(String.IsNullOrEmpty(referrer), HttpContext.Current.Request.RawUrl.ToLower, referrer)

        ' The build is the same as for InitializeMenu. The derived class then returns markup from
        ' GetMenuHtml instead of a control.
        BuildMenu(menuFile, referrer)

        'delegate construction of the menuComponent to the class derived from menu
        Return (GetMenuHtml())

    End Function

    ''' <summary>
    ''' TreeNode elements, matched case-insensitively, become top-level items. Any other element is
    ''' only a container: its children are searched, so wrapper elements do not appear in the menu.
    ''' </summary>
    Protected Overridable Sub AddMenuItems(xNode As XmlNode)
        Dim mi As MenuItem
        ' Only the element name decides whether a node becomes an item. Attributes play no part in
        ' that test, and a TreeNode with no Text still becomes an item with no identifier.
        If xNode.NodeType = XmlNodeType.Element AndAlso xNode.Name.Equals(Me._xmlItemTag, StringComparison.OrdinalIgnoreCase) Then
            mi = New MenuItem()
            SetItemProperties(mi, xNode)
            ' HasChildNodes is also True when the only content is whitespace or text. AddSubItems
            ' skips those nodes, so such a TreeNode ends up with no sub-items.
            If (xNode.HasChildNodes AndAlso xNode.ChildNodes.Count > 0) Then
                AddSubItems(xNode, mi)
            End If
            ' The item is added after its subtree is complete, so _menuItems keeps the document
            ' order of the top-level TreeNodes.
            _menuItems.Add(mi)
        Else
            ' Text, comment and other non-element nodes also reach this branch. They have no child
            ' nodes, so the recursion stops at them.
            If xNode.HasChildNodes AndAlso xNode.ChildNodes.Count > 0 Then
                For Each cxn As XmlNode In xNode.ChildNodes
                    ' The recursion goes as deep as the wrapper elements are nested. A TreeNode at
                    ' any depth below plain wrappers becomes a top-level item here.
                    AddMenuItems(cxn)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only TreeNode children become sub-items. Other child elements are skipped without searching
    ''' inside them, unlike in AddMenuItems.
    ''' </summary>
    Protected Overridable Sub AddSubItems(xNode As XmlNode, mi As MenuItem)

        ' Children are visited in document order, which is also the order in which AddSubItem is
        ' called for them.
        For Each xChildNode As XmlNode In xNode.ChildNodes
            If xChildNode.NodeType = XmlNodeType.Element AndAlso xChildNode.Name.Equals(Me._xmlItemTag, StringComparison.OrdinalIgnoreCase) Then
                Dim subItem As MenuItem = New MenuItem()

                'Set parent item 
                subItem.ItemParent = mi
                ' ItemParent is already set by the time SetItemProperties may call Expand on a
                ' matching item.
                SetItemProperties(subItem, xChildNode)

                ' The grandchildren are built first. A selected grandchild therefore gets its
                ' Expand call before its own parent has been attached to the grandparent.
                If (xChildNode.HasChildNodes AndAlso xChildNode.ChildNodes.Count > 0) Then
                    AddSubItems(xChildNode, subItem)
                End If
                ' The child is attached after its own subtree has been built.
                mi.AddSubItem(subItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Text has the form "fallback,resourceKey". For "pcc|reseller|list,M0004", M0004 is looked up
    ''' in Resources.Content. If it is missing, empty or the lookup throws, "pcc|reseller|list" is
    ''' used. The last "|" segment is then kept, giving "list". Only the first two comma fields are
    ''' used.
    ''' </summary>
    Protected Overridable Function GetDisplayText(itemText As String) As String
        'Do a string lookup for the text/resource id
        Dim itemName As String = itemText
        ' Only text that contains a comma is treated as localisable. Text without one is shown as
        ' it is, apart from the "|" trimming below.
        If itemText.Contains(",") Then
            Try
                ' Split(",")(1) takes the second field, so "a,b,c" looks up "b" and ignores "c". A
                ' trailing comma, as in "pcc|list,", looks up the empty name.
                itemName = Resources.Content.ResourceManager.GetString(itemText.Split(","c)(1))
                If String.IsNullOrEmpty(itemName) Then
                    itemName = itemText.Split(","c)(0)
                End If
            Catch
                ' This catches failures inside the ResourceManager lookup. The fallback is the
                ' same first comma field used when the lookup returns nothing.
                itemName = itemText.Split(","c)(0)
            End Try
        Else
            ''set itemName to item.ItemText if the resource id is not present. This means that we do not want to localize this.
            itemName = itemText
        End If

        ' This also applies to resource strings that contain "|".
        If itemName.Contains("|") Then
            ' Keeps only the text after the last bar. "rcc|billing|documents|dt=1,GN0000683" with
            ' no resource entry becomes "dt=1", and text ending in "|" becomes an empty string.
            Dim strarray As String() = itemName.Split("|")
            itemName = strarray(strarray.Length - 1)
        End If
        Return itemName
    End Function

    ''' <summary>
    ''' Maps the current URL to an entry for pages that have no entry of their own. Only one table
    ''' runs: the staff table when _IsClientMenu is False, the customer table otherwise. Branches
    ''' only assign selItem, and marking happens once at the end, so a later assignment in the same
    ''' pass replaces an earlier one. Hidden entries can be chosen, because FindItem does not test
    ''' IsVisible.
    ''' </summary>
    Protected Overridable Sub SelectCurrentPageMenuItem(referrer As String)
        'This method marks the current menu item based on page name and query-string.
        Dim sqlDtr As SqlClient.SqlDataReader = Nothing
        ' Created only to ask about the login kind through IsLoggedInAsCustomer and
        ' IsLoggedInAsReseller in the subscription branches.
        Dim custPage As New CustomPage
        ' Stays Nothing when no branch matches. The marking block at the end then changes nothing,
        ' and any selection already made by URL stays as it is.
        Dim selItem As MenuItem = Nothing

        ' The getter returns lowercase text, so every test in this method compares against
        ' lowercase.
        Dim currentUrl As String = Me.CurrentPageReferrer

        If Not _IsClientMenu Then

            ' The URL-to-item table below only runs when SetItemProperties found no match by URL.
            ' It is for pages that have no menu entry of their own and should highlight a related
            ' entry.
            If Not Me._hasItemSelected Then
                ' In this ElseIf chain the first folder that matches wins. For example,
                ' "/packages/vps/addpackage.aspx" is handled by the "packages/" branch and never
                ' reaches "vps/". Moving a branch changes which entry gets highlighted.
                If currentUrl.Contains("sales/") Then
                    ' "/sales/leaddetail.aspx?id=7" highlights the leads entry. Other pages under
                    ' "sales/" fall through with no highlight.
                    If currentUrl.Contains("leaddetail.aspx") Then
                        selItem = Me.FindItem("sales|leads,strLeads")
                        'Highlight leadlist
                    End If
                ElseIf currentUrl.Contains("reseller/") Then
                    ' Only these two pages are mapped inside "reseller/". Every other reseller
                    ' page relies on selection by URL.
                    If currentUrl.Contains("importresellers.aspx") OrElse currentUrl.Contains("bulksubscribe.aspx") Then
                        selItem = Me.FindItem("pcc|reseller|list,M0004")
                    End If
                ElseIf currentUrl.Contains("clients/") Then
                    ' The reseller-flavoured variants ("rd=1", "rt=1") are tested before the plain
                    ' page names, which would also match them.
                    If currentUrl.Contains("clientdetail.aspx?rd=1") OrElse currentUrl.Contains("accesstemplates.aspx?rt=1") Then
                        ' For example, "/clients/clientdetail.aspx?rd=1&cid=9" selects the
                        ' reseller list here and never reaches the owner lookup below, even though
                        ' it carries a "cid=".
                        selItem = Me.FindItem("pcc|reseller|list,M0004")
                    ElseIf currentUrl.Contains("clientdetail.aspx") OrElse currentUrl.Contains("clientslist.aspx") OrElse currentUrl.Contains("importcustomers.aspx") OrElse currentUrl.Contains("accesstemplates.aspx?rt=0") Then
                        ' A provisional choice. The owner lookup below can replace it with the
                        ' reseller list for customers of a sub-reseller.
                        selItem = Me.FindItem("rcc|clients|clientslist,SM200001")
                        'highlight client list

                        Dim isSubsResellerCustomer As Boolean = False
                        ' The test is on the lowercased referrer, so "CID=" in the URL also
                        ' matches. Without "cid=" the client list choice stands.
                        If (CurrentPageReferrer.Contains("cid=")) Then
                            Try
                                ' Takes the text after the first "cid=" up to the next "&". For
                                ' example, "/clients/clientdetail.aspx?cid=42&tab=2" gives "42",
                                ' and a URL that ends in "cid=" gives an empty id.
                                Dim custId As String = CurrentPageReferrer.Split(New String() {"cid="}, StringSplitOptions.None)(1).Split("&")(0)
                                sqlDtr = Clients.GetCustomerByCustomerId(custId)
                                ' The result of Read is not checked. When there is no row, the
                                ' column read throws, and the empty Catch leaves
                                ' isSubsResellerCustomer False.
                                sqlDtr.Read()
                                ' Any OwnerId other than "0" counts as a customer owned by a
                                ' sub-reseller, so an OwnerId of "5" moves the highlight to the
                                ' reseller list.
                                If sqlDtr("OwnerId") <> "0" Then isSubsResellerCustomer = True
                            Catch

                            Finally
                                ' Closing in Finally covers both the normal path and a throw from
                                ' GetCustomerByCustomerId or the column read, so the reader is not
                                ' left open.
                                If sqlDtr IsNot Nothing AndAlso Not sqlDtr.IsClosed Then sqlDtr.Close()
                                sqlDtr = Nothing
                            End Try
                        End If

                        ' Overrides the client list choice made above only when the owner lookup
                        ' succeeded and found a non-zero OwnerId.
                        If isSubsResellerCustomer Then selItem = Me.FindItem("pcc|reseller|list,M0004")
                    ElseIf currentUrl.Contains("dh.aspx") OrElse currentUrl.Contains("rh.aspx") OrElse currentUrl.Contains("sh.aspx") OrElse currentUrl.Contains("sp.aspx") OrElse currentUrl.Contains("ssl.aspx") OrElse currentUrl.Contains("exh.aspx") OrElse currentUrl.Contains("ocs.aspx") _
                   OrElse currentUrl.Contains("vps.aspx") OrElse currentUrl.Contains("crm.aspx") OrElse currentUrl.Contains("ad.aspx") OrElse currentUrl.Contains("wfh.aspx") OrElse currentUrl.Contains("domain.aspx") OrElse currentUrl.Contains("o365sub.aspx") Then

                        ' Customers, and resellers viewing as a customer ("vrs=1"), get the
                        ' customer subscriptions entry. Everyone else gets the provider's
                        ' subscription list.
                        If custPage.IsLoggedInAsCustomer Then
                            ' The same three-way choice by login kind appears again below for the
                            ' rds, voice and hostedvoice manage pages.
                            selItem = Me.FindItem("client|subscriptions,M0091")
                        ElseIf custPage.IsLoggedInAsReseller And currentUrl.Contains("vrs=1") Then
                            ' And evaluates both sides, so IsLoggedInAsReseller is called even
                            ' when the URL has no "vrs=1". A reseller without "vrs=1" falls to the
                            ' provider's subscription list.
                            selItem = FindItem("client|subscriptions,M0091")
                        Else
                            ' Staff who are neither logged in as customer nor as a reseller
                            ' viewing as one get the provider-side subscription list.
                            selItem = FindItem("rcc|clients|subscriptions,M0005")
                        End If
                    End If
                ElseIf currentUrl.Contains("domain/") Then
                    If currentUrl.Contains("usagereports.aspx") Then
                        ' Inside "domain/" only the usage report page is mapped; all other domain
                        ' pages keep whatever selection by URL found.
                        selItem = FindItem("rcc|domain|usagereport,MD201")
                    End If
                ElseIf currentUrl.Contains("hostmatic/") Then
                    ' "dbo=3" in the query selects the database hosting entry. Every other page
                    ' under "hostmatic/" goes to the web hosting accounts entry, so this folder
                    ' always produces a highlight.
                    If currentUrl.Contains("dbo=3") Then
                        selItem = FindItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                    Else
                        selItem = FindItem("rcc|network|serviceDirector|shosting,DEV10041")
                    End If

                ElseIf currentUrl.Contains("rds/") Then
                    ' Manage pages under "rds/" follow the same login-kind rule as the
                    ' subscription pages above.
                    If currentUrl.Contains("manage.aspx") Then
                        If custPage.IsLoggedInAsCustomer Then
                            selItem = FindItem("client|subscriptions,M0091")
                        ElseIf custPage.IsLoggedInAsReseller And currentUrl.Contains("vrs=1") Then
                            selItem = FindItem("client|subscriptions,M0091")
                        Else
                            selItem = FindItem("rcc|clients|subscriptions,M0005")
                        End If
                    ElseIf currentUrl.Contains("rdsaccounts.aspx") Then
                        ' Accounts pages under "rds/" map to the rds accounts entry.
                        selItem = FindItem("rcc|rds|rdsaccounts,DEV10041")
                    ElseIf currentUrl.Contains("addpackage.aspx") OrElse currentUrl.Contains("editpackage.aspx") Then
                        ' "ml=1" picks the shared products entry, and without it the rds-specific
                        ' plan entry is used. For example, "editpackage.aspx?id=3&ml=1" gives
                        ' "rcc|packages|rdsplan,strProducts".
                        If currentUrl.Contains("ml=1") Then
                            selItem = FindItem("rcc|packages|rdsplan,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|rdsplan,RDSHosting")
                        End If
                    ElseIf currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroup.aspx") OrElse currentUrl.Contains("servers.aspx") OrElse currentUrl.Contains("addserver.aspx") OrElse currentUrl.Contains("editserver.aspx") Then
                        ' Server and server-group pages under "rds/" all map to the one server
                        ' groups entry.
                        selItem = FindItem("pcc|rds|servergroups,M0095")
                    ElseIf currentUrl.Contains("rdsaccounts.aspx") Then
                        selItem = FindItem("rcc|rds|rdsaccounts,DEV10041")
                    End If
                ElseIf currentUrl.Contains("/voice/") Then
                    ' This branch is only reached for URLs that contain "/voice/". The leading
                    ' slash keeps "/hostedvoice/" pages out, because "hostedvoice/" has no slash
                    ' right before "voice".
                    If currentUrl.Contains("manage.aspx") Then
                        If custPage.IsLoggedInAsCustomer Then
                            selItem = FindItem("client|subscriptions,M0091")
                        ElseIf custPage.IsLoggedInAsReseller And currentUrl.Contains("vrs=1") Then
                            selItem = FindItem("client|subscriptions,M0091")
                        Else
                            selItem = FindItem("rcc|clients|subscriptions,M0005")
                        End If
                    ElseIf currentUrl.Contains("accounts.aspx") Then
                        ' A substring test, so any file whose name ends in "accounts.aspx" under
                        ' "/voice/" selects this entry.
                        selItem = FindItem("rcc|voice|accounts,DEV10041")
                    ElseIf currentUrl.Contains("plan.aspx") Then
                        ' Any file whose name contains "plan.aspx", such as an add or edit plan
                        ' page, lands here. The "ml=1" flag then chooses between the shared
                        ' products entry and the voice plan entry.
                        If currentUrl.Contains("ml=1") Then
                            selItem = FindItem("rcc|packages|sipplan,strProducts")
                        Else
                            selItem = FindItem("rcc|voice|plan,GarvaVanCommunication")
                        End If
                    End If
                ElseIf currentUrl.Contains("hostedvoice/") Then

                    If currentUrl.Contains("manage.aspx") Then
                        If custPage.IsLoggedInAsCustomer Then
                            selItem = FindItem("client|subscriptions,M0091")
                        ElseIf custPage.IsLoggedInAsReseller And currentUrl.Contains("vrs=1") Then
                            selItem = FindItem("client|subscriptions,M0091")
                        Else
                            selItem = FindItem("rcc|clients|subscriptions,M0005")
                        End If
                    ElseIf currentUrl.Contains("accounts.aspx") Then
                        ' Accounts pages under "hostedvoice/" get their own entry, separate from
                        ' the voice accounts entry.
                        selItem = FindItem("rcc|hostedvoice|accounts,DEV10041")
                    ElseIf currentUrl.Contains("plan.aspx") Then
                        If currentUrl.Contains("ml=1") Then
                            ' Same "ml=1" rule as the other plan pages: shared products entry with
                            ' it, product-specific entry without it.
                            selItem = FindItem("rcc|packages|hostedvoiceplan,strProducts")
                        Else
                            selItem = FindItem("rcc|hostedvoice|plan,strHostedVoice")
                        End If
                    End If

                ElseIf currentUrl.Contains("billing/") Then
                    ' Each billing detail page maps to the documents entry with its own "dt="
                    ' value, 1 to 4 in the order tested here.
                    If currentUrl.Contains("invoicedetail.aspx") Then
                        selItem = Me.FindItem("rcc|billing|documents|dt=1,GN0000683")
                        'highlight invoices
                    ElseIf currentUrl.Contains("paymentdetail.aspx") Then
                        selItem = Me.FindItem("rcc|billing|documents|dt=2,GN0000684")
                        ' highlight invoices     
                    ElseIf currentUrl.Contains("vcreditadj.aspx") Then
                        selItem = Me.FindItem("rcc|billing|documents|dt=3,M0011")
                        'highlight invoices
                    ElseIf currentUrl.Contains("refunddetail.aspx") OrElse currentUrl.Contains("registerrefund.aspx") Then
                        selItem = Me.FindItem("rcc|billing|documents|dt=4,GN0000686")
                        'hightlight invoices
                    ElseIf currentUrl.Contains("statmentdetail.aspx") Then
                        ' Statement detail pages highlight the statements list.
                        selItem = Me.FindItem("rcc|billing|statements,M0014")
                        'highlight statement
                    ElseIf currentUrl.Contains("addcard.aspx") OrElse currentUrl.Contains("bankaccount.aspx") Then
                        ' Both the card page and the bank account page share the one
                        ' stored-payment entry.
                        selItem = Me.FindItem("rcc|billing|CreditCards,M0016")
                        'highlight add credit card
                    ElseIf currentUrl.Contains("registerpayment.aspx") Then
                        selItem = Me.FindItem("rcc|billing|registerpayment,M0018")
                        'highlight register payment
                    ElseIf currentUrl.Contains("sepa.aspx?ir=1") Then
                        ' currentUrl is lowercase, so a referrer carrying "IR=1" still matches
                        ' "ir=1" here. The identifiers passed to FindItem keep their capitals.
                        selItem = Me.FindItem("rcc|billing|SEPA|IR=1,SEPA")
                        'highlight sepa
                    ElseIf currentUrl.Contains("sepa.aspx?ir=0") Then
                        selItem = Me.FindItem("rcc|billing|SEPA|IR=0,SEPA")
                    ElseIf currentUrl.Contains("coupons.aspx") Then
                        ' Coupon pages get their own entry inside billing.
                        selItem = Me.FindItem("rcc|billing|Coupons,Coupons")
                    End If

                ElseIf currentUrl.Contains("helpdesk/") Then
                    ' Viewing a ticket and submitting one both highlight the ticket list.
                    If currentUrl.Contains("viewticketdetail.aspx") OrElse currentUrl.Contains("submitticket.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|viewtickets,GN0000366")
                    ElseIf currentUrl.Contains("addadminuser.aspx") OrElse currentUrl.Contains("editadminuser.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|adminUserListing,M0023")
                    ElseIf currentUrl.Contains("emailtemplates.aspx") OrElse currentUrl.Contains("addannouncement.aspx") OrElse currentUrl.Contains("adddepartment.aspx") OrElse currentUrl.Contains("editdept.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|departmentlisting,DGN1110468")
                    ElseIf currentUrl.Contains("addresponse.aspx") OrElse currentUrl.Contains("editresponse.aspx") Then
                        ' Response pages go to the department listing variant whose identifier
                        ' carries "parma=2", not to the plain department entry above.
                        selItem = Me.FindItem("rcc|helpdesk|departmentlisting|parma=2,SM400011")
                    ElseIf currentUrl.Contains("editstatuses.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|managestatuses,DGN1110472")
                    ElseIf currentUrl.Contains("addpopaccount.aspx") OrElse currentUrl.Contains("editpopaccount.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|popaccounts,IMAPAccounts")
                    ElseIf currentUrl.Contains("editticketrule.aspx") OrElse currentUrl.Contains("addnewrule.aspx") Then
                        selItem = Me.FindItem("rcc|helpdesk|ticketrules,IMAPRules")
                    End If

                ElseIf currentUrl.Contains("network/") Then
                    ' Rack add, edit and detail pages all map to the racks entry.
                    If currentUrl.Contains("addrack.aspx") OrElse currentUrl.Contains("editrack.aspx") OrElse currentUrl.Contains("rackdetail.aspx") Then
                        selItem = Me.FindItem("pcc|network|servicedirector|racks,M0037")
                    ElseIf currentUrl.Contains("addswitch.aspx") OrElse currentUrl.Contains("editswitch.aspx") OrElse currentUrl.Contains("switchdetail.aspx") Then
                        selItem = Me.FindItem("pcc|network|servicedirector|switches,M0038")
                    ElseIf currentUrl.Contains("dhdetail.aspx") Then
                        ' Only the dedicated hosting detail page is mapped; the listing relies on
                        ' selection by URL.
                        selItem = Me.FindItem("rcc|network|servicedirector|dhosting,GN00008046")
                    ElseIf currentUrl.Contains("shdetail.aspx") OrElse currentUrl.Contains("shosting.aspx") Then

                        ' The same "dbo=3" split as the "hostmatic/" branch: database hosting with
                        ' it, web hosting without it.
                        If currentUrl.Contains("dbo=3") Then
                            selItem = FindItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                        Else
                            selItem = FindItem("rcc|network|serviceDirector|shosting,DEV10041")
                        End If

                    ElseIf currentUrl.Contains("rhdetail.aspx") Then
                        selItem = Me.FindItem("pcc|network|serviceDirector|rhosting,M0043")
                    ElseIf currentUrl.Contains("dcdetail.aspx") OrElse currentUrl.Contains("editdatacenter.aspx") OrElse currentUrl.Contains("adddatacenter.aspx") Then
                        selItem = Me.FindItem("pcc|network|servicedirector|datacenter,M0036")
                    ElseIf currentUrl.Contains("domaindetail.aspx") Then
                        selItem = Me.FindItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                    ElseIf currentUrl.Contains("addippool.aspx") OrElse currentUrl.Contains("pooldetail.aspx") Then
                        ' Pool pages highlight the IP address entry.
                        selItem = Me.FindItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                    End If

                    ' These are separate If blocks, not ElseIf. A match in a later block overrides
                    ' the choice made by an earlier one.
                    If currentUrl.Contains("editserverinfo.aspx") OrElse currentUrl.Contains("addnewserver.aspx") Then
                        ' These tests run even when a page in the chain above already matched,
                        ' because this is a separate If.
                        selItem = FindItem("pcc|network|networkeye|servermanagement,M0051")
                    ElseIf currentUrl.Contains("addnewmonitor.aspx") OrElse currentUrl.Contains("addmonstep2.aspx") OrElse currentUrl.Contains("editmonitors.aspx") Then
                        selItem = FindItem("pcc|network|networkeye|listmonitors,M0052")
                    End If

                    If currentUrl.Contains("groupactions.aspx") OrElse currentUrl.Contains("groupactionssettings.aspx") Then
                        ' Group action pages under "network/" get the group actions log entry,
                        ' whatever the earlier blocks chose.
                        selItem = FindItem("rcc|network|servicedirector|groupactions,strGroupActionsLog")
                    End If

                ElseIf currentUrl.Contains("dc/") Then
                    ' Inside "dc/", each page group maps to a single entry, and unlisted pages
                    ' keep no table highlight.
                    If currentUrl.Contains("adddc.aspx") Then
                        selItem = Me.FindItem("pcc|dc|domaincontroller,String288")
                    ElseIf currentUrl.Contains("addou.aspx") OrElse currentUrl.Contains("manageorg.aspx") OrElse currentUrl.Contains("addeditlogonhours.aspx") Then
                        selItem = Me.FindItem("pcc|dc|listadorgs,MD203")
                    ElseIf currentUrl.Contains("listadusers.aspx") OrElse currentUrl.Contains("adusergroupactions.aspx") OrElse currentUrl.Contains("addaduser.aspx") OrElse currentUrl.Contains("editaduser.aspx") Then
                        selItem = Me.FindItem("pcc|dc|listadusers,GN0000636")
                    ElseIf currentUrl.Contains("listadsynctemplates.aspx") OrElse currentUrl.Contains("addeditadsynctemplate.aspx") Then
                        selItem = Me.FindItem("pcc|dc|ADSyncTemplates,strADSyncTemplates")
                    ElseIf currentUrl.Contains("adhome.aspx") Then
                        selItem = Me.FindItem("pcc|dc|ad,M0104")
                    End If

                ElseIf currentUrl.Contains("packages/") Then
                    ' Inside "packages/", a "vps/" URL is handled only here. A vps page other than
                    ' the add or edit package page, such as "/packages/vps/list.aspx", gets no
                    ' highlight from this table.
                    If currentUrl.Contains("vps/") Then
                        If currentUrl.Contains("addpackage.aspx") OrElse currentUrl.Contains("editpackage.aspx") Then
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|vps|productlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
                            End If
                        End If
                    ElseIf currentUrl.Contains("addtld.aspx") OrElse currentUrl.Contains("edittld.aspx") Then
                        ' TLD add and edit pages highlight the TLD listing.
                        selItem = Me.FindItem("rcc|packages|tldlisting,GN0000018")
                    ElseIf currentUrl.Contains("editpackage.aspx") OrElse currentUrl.Contains("productbasicinfo.aspx") Then
                        ' "ml=1" picks the shared "strProducts" entry instead of the
                        ' product-specific one. "dbo=3" picks the database variant. The same
                        ' pattern repeats throughout this branch.
                        If currentUrl.Contains("dbo=3") AndAlso currentUrl.Contains("ml=1") Then
                            ' Only "dbo=3" together with "ml=1" reaches the database products
                            ' entry. "dbo=3" alone falls through to the M0056 product listing
                            ' below.
                            selItem = FindItem("rcc|packages|dbproductlisting,strProducts")
                        Else
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|productlisting,strProducts")
                            Else
                                ' The default for edit and basic-info pages carrying neither flag.
                                selItem = FindItem("rcc|packages|productlisting,M0056")

                            End If
                        End If

                    ElseIf currentUrl.Contains("editexpackage.aspx") OrElse currentUrl.Contains("addexchangepackage.aspx") Then
                        If currentUrl.Contains("ml=1") Then
                            ' "ml=1" again separates the shared products entry from the
                            ' product-specific one.
                            selItem = FindItem("rcc|packages|exproductlisting,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|exproductlisting,String420")

                        End If

                    ElseIf currentUrl.Contains("addsppackage.aspx") OrElse currentUrl.Contains("editsppackage.aspx") Then

                        If currentUrl.Contains("ml=1") Then
                            ' The same two-way choice as above, for the SharePoint-package pages
                            ' under "packages/".
                            selItem = FindItem("rcc|packages|spproductListing,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|spproductListing,L0072")
                        End If

                    ElseIf currentUrl.Contains("addcrmpackage.aspx") OrElse currentUrl.Contains("editcrmpackage.aspx") Then
                        If currentUrl.Contains("ml=1") Then
                            ' The same two-way choice, for the CRM package pages.
                            selItem = FindItem("rcc|packages|crmproductListing,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|crmproductListing,String261")

                        End If


                    ElseIf currentUrl.Contains("addocspackage.aspx") OrElse currentUrl.Contains("editocspackage.aspx") Then
                        If currentUrl.Contains("ml=1") Then
                            ' The same two-way choice, for the OCS package pages.
                            selItem = FindItem("rcc|packages|ocsproductlisting,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|ocsproductlisting,M0901")
                        End If

                    ElseIf currentUrl.Contains("addnhpackage.aspx") OrElse currentUrl.Contains("editnhpackage.aspx") Then
                        ' This group has no "ml=1" variant, so these pages never select the shared
                        ' products entry.
                        selItem = FindItem("rcc|packages|nhproductListing,M0126")

                    ElseIf currentUrl.Contains("adpackage.aspx") Then

                        ' A substring test. Any file name ending in "adpackage.aspx" under
                        ' "packages/" that was not caught by an earlier test lands here.
                        If (currentUrl.Contains("ml=1")) Then
                            selItem = FindItem("rcc|packages|adplanlisting,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|adplanlisting,M0104")

                        End If
                    ElseIf currentUrl.Contains("workfolderpackage.aspx") Then
                        If (currentUrl.Contains("ml=1")) Then
                            ' Work folder plans follow the same "ml=1" rule.
                            selItem = FindItem("rcc|packages|workfolderplan,strProducts")
                        Else
                            selItem = FindItem("rcc|packages|workfolderplan,Workfolder")
                        End If

                    ElseIf currentUrl.Contains("addsslplan.aspx") OrElse currentUrl.Contains("editsslplan.aspx") Then
                        ' These are substring tests, so any other parameter ending in "p=1" or
                        ' "p=2" also matches here.
                        If currentUrl.Contains("p=1") Then
                            ' "p=1" selects the first certificate listing. A URL with "p=12" also
                            ' contains "p=1" and lands here, and one with "p=3" or no "p"
                            ' parameter gets no highlight.
                            selItem = FindItem("rcc|packages|digicertlisting,DigiCertSSL")
                        ElseIf currentUrl.Contains("p=2") Then
                            selItem = FindItem("rcc|packages|certlisting,SectigoSSL")
                        End If

                    ElseIf currentUrl.Contains("adddigicertssl.aspx") OrElse currentUrl.Contains("editdigicertssl.aspx") Then
                        ' These pages always map to the first certificate listing, whatever the
                        ' query string says.
                        selItem = FindItem("rcc|packages|digicertlisting,DigiCertSSL")
                    ElseIf currentUrl.Contains("/addon.aspx") OrElse currentUrl.Contains("/editaddon.aspx") Then

                        ' The add-on pages take the product family from a flag in the query
                        ' string. The first flag that matches decides the entry.
                        If currentUrl.Contains("sh=1") Then
                            ' The first flag in the chain decides. For example,
                            ' "/packages/addon.aspx?sh=1&ml=1" selects the shared products
                            ' listing, and adding "dbo=3" switches it to the database products
                            ' listing.
                            If currentUrl.Contains("dbo=3") AndAlso currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|dbproductlisting,strProducts")
                            Else
                                If currentUrl.Contains("ml=1") Then
                                    selItem = FindItem("rcc|packages|productlisting,strProducts")
                                Else
                                    selItem = FindItem("rcc|packages|productlisting,M0056")
                                End If
                            End If
                        ElseIf currentUrl.Contains("ex=1") Then
                            ' "ex=1" is a substring test and would also match a parameter such as
                            ' "index=1", if that one appears before the other flags are tested.
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|exproductlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|exproductlisting,String420")
                            End If

                        ElseIf currentUrl.Contains("sp=1") Then
                            If currentUrl.Contains("ml=1") Then
                                ' SharePoint-flagged add-ons follow the same "ml=1" rule.
                                selItem = FindItem("rcc|packages|spproductListing,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|spproductListing,L0072")
                            End If

                        ElseIf currentUrl.Contains("crm=1") Then
                            If currentUrl.Contains("ml=1") Then
                                ' CRM-flagged add-ons follow the same "ml=1" rule.
                                selItem = FindItem("rcc|packages|crmproductListing,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|crmproductListing,String261")
                            End If

                        ElseIf currentUrl.Contains("ocs=1") Then
                            If currentUrl.Contains("ml=1") Then
                                ' OCS-flagged add-ons follow the same "ml=1" rule.
                                selItem = FindItem("rcc|packages|ocsproductlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|ocsproductlisting,M0901")
                            End If

                        ElseIf currentUrl.Contains("vps=1") Then
                            If currentUrl.Contains("ml=1") Then
                                ' VPS-flagged add-ons use the listing under "packages|vps", not
                                ' the general product listing.
                                selItem = FindItem("rcc|packages|vps|productlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")

                            End If

                        ElseIf currentUrl.Contains("o365=1") Then
                            If currentUrl.Contains("ml=1") Then
                                ' "o365=1" add-ons map to the cspplanlisting entries under
                                ' "rcc|o365", not to an entry under "rcc|packages".
                                selItem = FindItem("rcc|o365|cspplanlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|o365|cspplanlisting,O365Menu")
                            End If

                        ElseIf currentUrl.Contains("ad=1") Then
                            If (currentUrl.Contains("ml=1")) Then
                                ' "ad=1" is tested last. An add-on URL carrying both "sh=1" and
                                ' "ad=1" therefore selects the hosting listing.
                                selItem = FindItem("rcc|packages|adplanlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|adplanlisting,M0104")
                            End If

                        End If

                    ElseIf currentUrl.Contains("addbillingonlyaddon.aspx") OrElse currentUrl.Contains("editbillingonlyaddon.aspx") Then

                        ' This is the same rule as for edit packages. It gives a default highlight
                        ' that the ptype tests below can replace.
                        If currentUrl.Contains("dbo=3") AndAlso currentUrl.Contains("ml=1") Then
                            selItem = FindItem("rcc|packages|dbproductlisting,strProducts")
                        Else
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|productlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|productlisting,M0056")

                            End If
                        End If

                        ' These ptype tests run after the block above and override its choice
                        ' whenever a ptype matches. The two-digit types must be tested before
                        ' "ptype=2" and "ptype=3", because Contains is a substring test. For
                        ' example, "ptype=24" also contains "ptype=2".
                        If (currentUrl.Contains("ptype=24")) Then
                            ' For example, "addbillingonlyaddon.aspx?ptype=24" selects the voice
                            ' plan entry, and adding "ml=1" selects the shared products voice plan
                            ' instead.
                            If (currentUrl.Contains("ml=1")) Then
                                selItem = FindItem("rcc|packages|sipplan,strProducts")
                            Else
                                selItem = FindItem("rcc|voice|plan,GarvaVanCommunication")
                            End If
                        ElseIf (currentUrl.Contains("ptype=25")) Then
                            If (currentUrl.Contains("ml=1")) Then
                                ' "ptype=25" selects the hosted voice plan entries.
                                selItem = FindItem("rcc|packages|hostedvoiceplan,strProducts")
                            Else
                                selItem = FindItem("rcc|hostedvoice|plan,strHostedVoice")
                            End If

                        ElseIf (currentUrl.Contains("ptype=21")) Then
                            If (currentUrl.Contains("ml=1")) Then
                                ' "ptype=21" selects the cspplanlisting entries.
                                selItem = FindItem("rcc|o365|cspplanlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|o365|cspplanlisting,O365Menu")

                            End If
                        ElseIf currentUrl.Contains("ptype=2") Then
                            ' Matches every value beginning with 2 that was not tested above. For
                            ' example, "ptype=22" or "ptype=26&ml=1" selects the nhproductListing
                            ' entries.
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|nhproductListing,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|nhproductListing,M0126")
                            End If

                        ElseIf currentUrl.Contains("ptype=16") Then
                            ' "ptype=16" is tested after "ptype=2". That order does no harm,
                            ' because "ptype=16" does not contain "ptype=2".
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|exproductlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|exproductlisting,String420")
                            End If

                        ElseIf currentUrl.Contains("ptype=17") Then
                            If currentUrl.Contains("ml=1") Then
                                ' "ptype=17" selects the spproductListing entries.
                                selItem = FindItem("rcc|packages|spproductListing,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|spproductListing,L0072")
                            End If

                        ElseIf currentUrl.Contains("ptype=14") Then
                            If currentUrl.Contains("ml=1") Then
                                ' "ptype=14" selects the crmproductListing entries.
                                selItem = FindItem("rcc|packages|crmproductListing,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|crmproductListing,String261")

                            End If

                        ElseIf currentUrl.Contains("ptype=18") Then
                            If currentUrl.Contains("ml=1") Then
                                ' "ptype=18" selects the ocsproductlisting entries.
                                selItem = FindItem("rcc|packages|ocsproductlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|ocsproductlisting,M0901")
                            End If

                        ElseIf currentUrl.Contains("ptype=19") Then
                            If currentUrl.Contains("ml=1") Then
                                ' "ptype=19" selects the vps product listing entries.
                                selItem = FindItem("rcc|packages|vps|productlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
                            End If

                        ElseIf currentUrl.Contains("ptype=3") Then
                            ' "ptype=3" also matches "ptype=30" and any other value beginning with
                            ' 3.
                            If currentUrl.Contains("ml=1") Then
                                selItem = FindItem("rcc|packages|adplanlisting,strProducts")
                            Else
                                selItem = FindItem("rcc|packages|adplanlisting,M0104")
                            End If

                        End If

                    End If

                ElseIf currentUrl.Contains("exchange/") Then

                    If currentUrl.Contains("addexchangeservergroup.aspx") OrElse currentUrl.Contains("editexchangeservergroup.aspx") OrElse _
                    currentUrl.Contains("addexchangeserver.aspx") OrElse currentUrl.Contains("editexchangeserver.aspx") Then
                        ' Server and server-group pages under "exchange/" share one entry.
                        selItem = FindItem("pcc|exchange|exchangeservergroups,M0095")
                    ElseIf currentUrl.Contains("exaccountdetail.aspx") Then
                        selItem = FindItem("rcc|exchange|exaccounts,DEV10041")
                    ElseIf currentUrl.Contains("exhome.aspx") Then
                        ' A "report=" query string sends Exchange home to the usage report entry
                        ' rather than the hosting entry.
                        If currentUrl.Contains("exhome.aspx?report=") Then
                            ' For example, "/exchange/exhome.aspx?report=1" selects the usage
                            ' report, while "/exchange/exhome.aspx?id=5" selects the hosting
                            ' entry.
                            selItem = FindItem("rcc|exchange|exchangeUsagereport,MD201")
                        Else
                            selItem = FindItem("client|exchange|hosting,GN0002000")
                        End If
                    ElseIf currentUrl.Contains("mailboxtemplates.aspx") OrElse currentUrl.Contains("addeditmailboxtemplate.aspx") Then
                        ' The template list and the add or edit template page both select the
                        ' mailbox126 entry.
                        selItem = FindItem("rcc|exchange|mailbox126,Ex101")
                    End If
                ElseIf currentUrl.Contains("workfolders/") Then
                    If currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroup.aspx") OrElse _
                   currentUrl.Contains("addserver.aspx") OrElse currentUrl.Contains("editserver.aspx") Then
                        ' The work folder server pages share the server groups entry under
                        ' "pcc|workfolders".
                        selItem = FindItem("pcc|workfolders|servergroups,M0095")
                    ElseIf currentUrl.Contains("accounts.aspx") Then
                        selItem = FindItem("rcc|workfolders|accounts,DEV10041")
                    ElseIf currentUrl.Contains("usagereport.aspx") Then
                        ' The usage report under "workfolders/" maps to its own entry.
                        selItem = FindItem("rcc|workfolders|usagereport,MD201")
                    End If

                ElseIf currentUrl.Contains("voice/") Then
                    If currentUrl.Contains("accounts.aspx") Then
                        selItem = FindItem("rcc|voice|accounts,DEV10041")
                    End If
                ElseIf currentUrl.Contains("hostedvoice/") Then
                    If currentUrl.Contains("accounts.aspx") Then
                        selItem = FindItem("rcc|hostedvoice|accounts,DEV10041")
                    End If

                ElseIf currentUrl.Contains("o365/") Then

                    If currentUrl.Contains("tenants.aspx") OrElse _
                                currentUrl.Contains("tenantdetail.aspx") Then
                        ' The tenant list and tenant detail pages share the tenants entry.
                        selItem = FindItem("rcc|o365|Tenants,DEV10041")

                    ElseIf currentUrl.Contains("cspplan.aspx") Then

                        If currentUrl.Contains("ml=1") Then
                            ' The "cspplan.aspx" page follows the same "ml=1" rule as the other
                            ' plan pages.
                            selItem = FindItem("rcc|o365|cspplanlisting,strProducts")
                        Else
                            selItem = FindItem("rcc|o365|cspplanlisting,O365Menu")
                        End If
                    ElseIf currentUrl.Contains("o365sub.aspx") Then
                        ' Inside "o365/", "o365sub.aspx" goes to the provider's subscription list,
                        ' unlike the customer-side tests in this class.
                        selItem = FindItem("rcc|clients|subscriptions,M0005")
                    ElseIf currentUrl.Contains("PowerBIView.aspx") Then
                        selItem = FindItem("office|365,O365Menu")
                    End If

                ElseIf currentUrl.Contains("system/") Then
                    If (currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroup.aspx")) OrElse _
                    (currentUrl.Contains("addserver.aspx") OrElse currentUrl.Contains("editserver.aspx")) Then
                        ' Inside "system/", "dbo=3" separates the database server groups from the
                        ' general server groups, just as it does for hosting accounts.
                        If currentUrl.Contains("dbo=3") Then
                            selItem = FindItem("pcc|system|dbservergroups,M0095")
                        Else
                            selItem = FindItem("pcc|system|servergroups,M0095")
                        End If
                    ElseIf currentUrl.Contains("servers.aspx?t=1") Then
                        ' Only the exact text "servers.aspx?t=1" matches. A URL such as
                        ' "servers.aspx?x=2&t=1" does not.
                        selItem = FindItem("pcc|system|remoteservers,L00242")
                    ElseIf currentUrl.Contains("threadsmanager.aspx") Then
                        ' The threads manager page gets its own entry.
                        selItem = FindItem("pcc|system|threadsmanager,ThreadsManager")
                    End If

                    ' This is a second, independent If block. A match here overrides a
                    ' server-group choice made just above.
                    If currentUrl.Contains("addtaxzone.aspx") Then
                        ' The add tax zone page highlights the tax zones entry.
                        selItem = FindItem("rcc|system|taxzones,M0064")
                        'Highlight tax zones
                    ElseIf currentUrl.Contains("addpaymentgroup.aspx") OrElse currentUrl.Contains("editpaymentgroup.aspx") Then
                        ' Payment group add and edit pages share one entry.
                        selItem = FindItem("rcc|system|paymentgroups,GN0000196")
                    ElseIf currentUrl.Contains("filterdetail.aspx") OrElse currentUrl.Contains("editrule.aspx") Then
                        selItem = FindItem("rcc|system|antifraudfilters,M0067")
                    ElseIf currentUrl.Contains("editenom.aspx") OrElse currentUrl.Contains("editstargate.aspx") Then
                        ' Both registrar edit pages share the registrars entry.
                        selItem = FindItem("pcc|system|domanregistrars,M0073")
                        'highlight the domain registrar page
                    ElseIf currentUrl.Contains("editpaymentgateway.aspx") Then
                        selItem = FindItem("rcc|system|paymentGateways,M0074")
                        'highlight the payment gateways
                    ElseIf currentUrl.Contains("creditlimits.aspx") Then
                        selItem = FindItem("rcc|system|creditlimits,CreditLimits")
                        'hightlight credit limits
                    ElseIf currentUrl.Contains("exchange.aspx") Then
                        ' A substring test, so any "system/" file name ending in "exchange.aspx"
                        ' selects the exchange provider entry.
                        selItem = FindItem("pcc|system|exchangeprovider,GN00011101")
                        'highlight the exchange provider
                    ElseIf currentUrl.Contains("addorderform.aspx") Then
                        selItem = FindItem("rcc|system|orderformlist,M0077")
                        'highlight the order form list
                    ElseIf currentUrl.Contains("addstaffmember.aspx") Then
                        selItem = FindItem("rcc|system|staff,M0079")
                        'highlight staff page
                    ElseIf currentUrl.Contains("addrole.aspx") Then
                        selItem = FindItem("rcc|system|roles,M0080")
                        'highlight roles page
                    ElseIf currentUrl.Contains("ccblacklist.aspx") OrElse currentUrl.Contains("countrybl.aspx") OrElse _
                   currentUrl.Contains("ipbl.aspx") OrElse _
                   currentUrl.Contains("emailbl.aspx") OrElse currentUrl.Contains("domainbl.aspx") OrElse _
                   currentUrl.Contains("phonecountry.aspx") OrElse currentUrl.Contains("zipcheck.aspx") Then
                        ' All of these blacklist and check pages highlight the anti-fraud plug-ins
                        ' entry.
                        selItem = FindItem("rcc|system|afplugins,SM039")
                        'Highlight plug-in page
                    ElseIf currentUrl.Contains("reports.aspx") Or currentUrl.Contains("quotaoverusedreport.aspx") Then
                        ' Or evaluates both tests. "reports.aspx" also matches "usagereports.aspx"
                        ' under "system/".
                        selItem = FindItem("rcc|system|reports,FAM00139")
                    End If
                ElseIf currentUrl.Contains("sharepoint/") Then
                    If currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroup.aspx") OrElse _
                    currentUrl.Contains("editserver.aspx") OrElse currentUrl.Contains("addserver.aspx") Then
                        ' SharePoint server pages share the server groups entry under
                        ' "pcc|sharepoint".
                        selItem = FindItem("pcc|sharepoint|servergroups,M0095")
                    ElseIf currentUrl.Contains("spaccountdetail.aspx") Then
                        selItem = FindItem("rcc|sharepoint|spaccounts,DEV10041")
                    End If
                ElseIf currentUrl.Contains("crm/") Then
                    If currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroups.aspx") OrElse _
                    currentUrl.Contains("addserver.aspx") OrElse currentUrl.Contains("editserver.aspx") Then
                        ' CRM server pages share the server groups entry under "pcc|crm".
                        selItem = FindItem("pcc|crm|servergroups,M0095")
                    ElseIf currentUrl.Contains("crmaccountdetail.aspx") Then
                        selItem = FindItem("rcc|crm|crmaccounts,DEV10041")
                    End If
                ElseIf currentUrl.Contains("vps/") Then
                    If currentUrl.Contains("addservergroup.aspx") OrElse currentUrl.Contains("editservergroup.aspx") OrElse _
                        currentUrl.Contains("addserver.aspx") OrElse currentUrl.Contains("editserver.aspx") OrElse currentUrl.Contains("addvirtualnetwork.aspx") _
                        OrElse currentUrl.Contains("addeditdnspool.aspx") OrElse currentUrl.Contains("manageservermappings.aspx") OrElse currentUrl.Contains("addeditsubnetpool.aspx") Then
                        ' Every SDN-style setup page listed here, together with the server pages,
                        ' maps to the VPS server groups entry.
                        selItem = FindItem("pcc|vps|servergroups,M0095")
                    ElseIf currentUrl.Contains("vpsaccountdetail.aspx") Then
                        selItem = FindItem("rcc|vps|vpsaccounts,strVirtualMachines")
                    ElseIf currentUrl.Contains("vmhome.aspx") Then
                        ' "vmhome.aspx" under "vps/" selects the customer-side hosting entry, even
                        ' on the staff panel.
                        selItem = FindItem("client|vps|hosting,DB0001")
                    ElseIf currentUrl.Contains("addeditsdnserver.aspx") OrElse currentUrl.Contains("interfaces.aspx") OrElse currentUrl.Contains("addeditpublicip.aspx") OrElse currentUrl.Contains("addeditalias.aspx") OrElse currentUrl.Contains("firewallrule.aspx") _
                        OrElse currentUrl.Contains("addvnet.aspx") OrElse currentUrl.Contains("editdns.aspx") OrElse currentUrl.Contains("managenat.aspx") Then
                        ' The remaining SDN configuration pages map to the SDN entry.
                        selItem = FindItem("pcc|vps|SDN,strSDN")
                    End If
                ElseIf currentUrl.Contains("mimecast/") Then
                    If currentUrl.Contains("apisettings.aspx") Then
                        ' The API settings page under "mimecast/" gets its own entry.
                        selItem = FindItem("rcc|mimecast|apisettings,USM0012")
                    ElseIf currentUrl.Contains("mimecastaccounts.aspx") Then
                        selItem = FindItem("rcc|mimecast|accounts,DEV10041")
                    End If

                ElseIf currentUrl.Contains("ocs/") Then
                    If currentUrl.Contains("addocsservergroup.aspx") OrElse currentUrl.Contains("editocsservergroup.aspx") OrElse _
               currentUrl.Contains("addocsserver.aspx") OrElse currentUrl.Contains("editocsserver.aspx") Then
                        ' OCS server pages share the ocsservergroups entry.
                        selItem = FindItem("pcc|ocs|ocsservergroups,M0095")
                    ElseIf currentUrl.Contains("ocsaccountdetail.aspx") Then
                        selItem = FindItem("rcc|ocs|ocsaccounts,DEV10041")
                    ElseIf currentUrl.Contains("addphonegroup.aspx") OrElse currentUrl.Contains("editphonegroup.aspx") Then
                        ' The phone group pages highlight the ocssetup entry.
                        selItem = FindItem("pcc|ocs|ocssetup,Lync049")
                    End If
                Else

                    ' Pages under "client/" match nothing in this chain and keep no highlight.
                    If currentUrl.Contains("client/") Then
                    ElseIf currentUrl.Contains("submitticket.aspx") Then
                        ' Only URLs that matched none of the folders above reach these tests, for
                        ' example pages at the application root.
                        selItem = FindItem("client|submitticket,M0093")
                    ElseIf currentUrl.Contains("managedomain.aspx") Then
                        ' Domain management at the root selects the staff domain accounts entry.
                        selItem = FindItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                    ElseIf currentUrl.Contains("domain.aspx") Then
                        selItem = FindItem("Client|Subscriptions,M0091")
                    ElseIf currentUrl.Contains("shosting.aspx") Then
                        selItem = FindItem("Client|Subscriptions,M0091")
                    ElseIf currentUrl.Contains("shdetail.aspx") Then
                        ' The root-level hosting detail page maps to the staff web hosting entry.
                        selItem = FindItem("rcc|network|servicedirector|shosting,DEV10041")
                    ElseIf currentUrl.Contains("exaccountdetail.aspx") Then
                        selItem = FindItem("client|exaccounts,DEV10041")
                    ElseIf currentUrl.Contains("exhome.aspx") Then
                        'Highlight the exchange hosting
                        If currentUrl.Contains("exhome.aspx?report=") Then
                            selItem = FindItem("rcc|exchange|exchangeUsagereport,MD201")
                        Else
                            ' This is the same report split as in the "exchange/" branch.
                            selItem = FindItem("client|exchange|hosting,GN0002000")
                        End If
                    ElseIf currentUrl.Contains("spaccountdetail.aspx") Then
                        selItem = FindItem("client|spaccounts,DEV10041")
                    ElseIf currentUrl.Contains("crmaccountdetail.aspx") Then
                        selItem = FindItem("client|crmaccounts,DEV10041")
                    ElseIf currentUrl.Contains("ocsaccountdetail.aspx") Then
                        selItem = FindItem("client|ocsaccounts,DEV10041")
                    ElseIf currentUrl.Contains("dhosting.aspx") Then
                        ' The remaining root-level pages map to client-side entries, each by its
                        ' file name.
                        selItem = FindItem("client|dhosting,GN00008046")
                    ElseIf currentUrl.Contains("vmhome.aspx") Then
                        selItem = FindItem("client|vps|hosting,DB0001")
                    ElseIf currentUrl.Contains("vpsaccountdetail.aspx") Then
                        selItem = FindItem("client|vpsaccounts,VPS003")
                    ElseIf currentUrl.Contains("tenantdetail.aspx") Then
                        ' A root-level tenant detail page maps to the same tenants entry as under
                        ' "o365/".
                        selItem = FindItem("rcc|o365|Tenants,DEV10041")
                    ElseIf currentUrl.Contains("o365sub.aspx") Then
                        selItem = FindItem("Client|Subscriptions,M0091")
                    End If

                End If
            End If
        Else
            '' Select appropriate Client menu item
            If currentUrl.Contains("dashboard.aspx") Then
                ' The customer-panel table does not check _hasItemSelected. A match here therefore
                ' replaces SelectedItem even after a match by URL, and the item matched earlier
                ' keeps IsSelected.
                selItem = Me.FindItem("client|dashboard,SM000000")
            ElseIf currentUrl.Contains("contact.aspx") Then
                ' Customer pages are matched by file name alone, without a folder test, so the
                ' order of this chain decides every overlap.
                selItem = FindItem("client|contact,M0085")
            ElseIf currentUrl.Contains("changepass.aspx") Then
                ' This entry can already be hidden for WHMCS-linked customers; it can still be
                ' selected, because FindItem does not check visibility.
                selItem = FindItem("client|changepass,M0087")
            ElseIf currentUrl.Contains("billinghistory.aspx") Then
                selItem = FindItem("client|billinghistory,M0089")
            ElseIf currentUrl.Contains("balance.aspx") Then
                selItem = FindItem("client|balance,M0090")
            ElseIf currentUrl.Contains("payprofiles.aspx") Then
                selItem = FindItem("client|payprofiles,GN00001540")
            ElseIf currentUrl.Contains("sepa.aspx?ir=1") Then
                ' As on the staff side, the lowercase URL matches "ir=1" while the identifier
                ' keeps "IR=1".
                selItem = Me.FindItem("rcc|billing|SEPA|IR=1,SEPA")
                'highlight sepa
            ElseIf currentUrl.Contains("sepa.aspx?ir=0") Then
                selItem = Me.FindItem("rcc|billing|SEPA|IR=0,SEPA")
            ElseIf currentUrl.Contains("subscriptions.aspx?i=1") Then
                ' The "?i=1" and "?i=2" variants must come before the plain "subscriptions.aspx"
                ' test, which matches them as well.
                selItem = FindItem("client|subscriptions|I=1,GN00001505")
            ElseIf currentUrl.Contains("subscriptions.aspx?i=2") Then
                ' Both numbered subscription views have entries of their own.
                selItem = FindItem("client|subscriptions|I=2,M0098")
            ElseIf currentUrl.Contains("subscriptions.aspx") Then
                ' Plain subscription pages, and any other "?i=" value, go to the main
                ' subscriptions entry.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("dh.aspx") Then
                ' "dh.aspx" does not match "dhosting.aspx", because different characters follow
                ' "dh". The order of these two tests therefore does not matter.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("dhosting.aspx") Then
                selItem = FindItem("client|dhosting,GN00008046")
            ElseIf currentUrl.Contains("domainaccounts.aspx") Then
                ' "domainaccounts.aspx" does not contain "domain.aspx", so this test and the plain
                ' domain test below do not overlap.
                selItem = FindItem("rcc|network|servicedirector|domainaccounts,DEV10041")
            ElseIf currentUrl.Contains("domain/usagereports.aspx") Then
                ' This must come before the later "reports.aspx" test, which also matches
                ' "usagereports.aspx".
                selItem = FindItem("rcc|domain|usagereport,MD201")
            ElseIf currentUrl.Contains("managedomain.aspx") Then
                ' "managedomain.aspx" contains "domain.aspx". This test has to stay above the
                ' plain "domain.aspx" test, or manage pages would select the subscription entry.
                selItem = FindItem("rcc|network|servicedirector|domainaccounts,DEV10041")
            ElseIf currentUrl.Contains("domain.aspx") Then
                selItem = FindItem("client|subscription,M0091")
            ElseIf currentUrl.Contains("listadorgs.aspx") OrElse currentUrl.Contains("manageorg.aspx") OrElse currentUrl.Contains("addeditlogonhours.aspx") Then
                ' AD organisation pages select the same entry as on the staff side.
                selItem = FindItem("pcc|dc|listadorgs,MD203")
            ElseIf currentUrl.Contains("listadusers.aspx") OrElse currentUrl.Contains("adusergroupactions.aspx") Then
                selItem = Me.FindItem("pcc|dc|listadusers,GN0000636")
            ElseIf currentUrl.Contains("adsyncusagereport.aspx") Then
                selItem = FindItem("pcc|dc|adsyncusagereport,USM0183")
            ElseIf currentUrl.Contains("adhostingusagereport.aspx") Then
                selItem = FindItem("pcc|dc|adhostingusagereport,MD201")
            ElseIf currentUrl.Contains("listadsynctemplates.aspx") OrElse currentUrl.Contains("addeditadsynctemplate.aspx") Then
                selItem = Me.FindItem("pcc|dc|ADSyncTemplates,strADSyncTemplates")
            ElseIf currentUrl.Contains("shosting.aspx") Then
                ' The customer panel uses the staff identifiers for hosting accounts. The entry
                ' has to exist in the customer menu file for FindItem to find it.
                selItem = FindItem("rcc|network|servicedirector|shosting,DEV10041")
            ElseIf currentUrl.Contains("dbhosting.aspx") Then
                selItem = FindItem("rcc|network|servicedirector|dbhosting,DEV10041")
            ElseIf currentUrl.Contains("hostmatic/usagereport.aspx") Then
                ' The usage report test must precede the general "hostmatic/" test, which would
                ' otherwise catch it.
                selItem = FindItem("client|hostmatic|usagereport,MD201")
            ElseIf currentUrl.Contains("hostmatic/") Then
                If currentUrl.Contains("dbo=3") Then
                    ' The same "dbo=3" split as on the staff panel.
                    selItem = FindItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                Else
                    selItem = FindItem("rcc|network|servicedirector|shosting,DEV10041")
                End If

            ElseIf currentUrl.Contains("shdetail.aspx") Then
                ' The hosting detail page maps to the web hosting accounts entry.
                selItem = FindItem("rcc|network|servicedirector|shosting,DEV10041")
            ElseIf currentUrl.Contains("sh.aspx") Then
                selItem = FindItem("client|subscription,M0091")
            ElseIf currentUrl.Contains("rhosting.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("rh.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("exh.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("ad.aspx") Then
                ' A substring test. Any file whose name ends in "ad.aspx", such as "upload.aspx",
                ' lands here unless an earlier test caught it.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("wfh.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("rds/manage.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("voice/manage.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("hostedvoice/manage.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("exaccounts.aspx") Then
                ' The list and detail pages both select the exaccounts entry.
                selItem = FindItem("client|exaccounts,DEV10041")
            ElseIf currentUrl.Contains("exaccountdetail.aspx") Then
                selItem = FindItem("client|exaccounts,DEV10041")
            ElseIf currentUrl.Contains("exhome.aspx") Then
                'Highlight the exchange hosting
                If currentUrl.Contains("exhome.aspx?report=") Then
                    ' The same report split as on the staff side.
                    selItem = FindItem("rcc|exchange|exchangeUsagereport,MD201")
                Else
                    selItem = FindItem("client|exchange|hosting,GN0002000")
                End If
            ElseIf currentUrl.Contains("vps.aspx") Then
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("addeditalias.aspx") OrElse currentUrl.Contains("firewallrule.aspx") OrElse currentUrl.Contains("addvnet.aspx") OrElse currentUrl.Contains("editdns.aspx") OrElse currentUrl.Contains("managenat.aspx") Then

                ' SDN configuration pages select the SDN entry on the customer panel too.
                selItem = FindItem("pcc|vps|SDN,strSDN")

            ElseIf currentUrl.Contains("vmhome.aspx") Then
                selItem = FindItem("client|vps|hosting,DB0001")
            ElseIf currentUrl.Contains("vpsaccounts.aspx") Then
                ' The list and detail pages both select the vpsaccounts entry.
                selItem = FindItem("client|vpsaccounts,VPS003")
            ElseIf currentUrl.Contains("vpsaccountdetail.aspx") Then
                selItem = FindItem("client|vpsaccounts,VPS003")
            ElseIf currentUrl.Contains("reports.aspx") Or currentUrl.Contains("quotaoverusedreport.aspx") Then
                ' Or evaluates both tests. "reports.aspx" also matches other "usagereports.aspx"
                ' pages that were not caught earlier, for example "/dc/usagereports.aspx".
                selItem = FindItem("rcc|system|reports,FAM00139")
            ElseIf currentUrl.Contains("auditlog.aspx") Then
                ' Audit log pages select the staff audit log identifier.
                selItem = FindItem("rcc|system|auditlog,Dev5000")
            ElseIf currentUrl.Contains("spaccounts.aspx") Then
                selItem = FindItem("client|spaccounts,DEV10041")
            ElseIf currentUrl.Contains("spaccountdetail.aspx") Then
                selItem = FindItem("client|spaccounts,DEV10041")
            ElseIf currentUrl.Contains("sp.aspx") Then
                ' Reached only after both spaccounts tests. A file whose name ends in "sp.aspx",
                ' such as "csp.aspx", also lands here.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("spusagereport.aspx") Then
                selItem = FindItem("client|spUsagereport,MD201")
            ElseIf currentUrl.Contains("crmaccounts.aspx") Then
                selItem = FindItem("client|crmaccounts,DEV10041")
            ElseIf currentUrl.Contains("crmaccountdetail.aspx") Then
                selItem = FindItem("client|crmaccounts,DEV10041")
            ElseIf currentUrl.Contains("crm.aspx") Then
                ' "crm.aspx" does not occur inside "crmaccounts.aspx" or "crmusagereport.aspx", so
                ' this order does no harm.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("crmusagereport.aspx") Then
                selItem = FindItem("client|crmUsagereport,MD201")
            ElseIf currentUrl.Contains("ocsaccounts.aspx") Then
                selItem = FindItem("client|ocsaccounts,DEV10041")
            ElseIf currentUrl.Contains("ocsaccountdetail.aspx") Then
                selItem = FindItem("client|ocsaccounts,DEV10041")
            ElseIf currentUrl.Contains("ocs.aspx") Then
                ' The same pattern for OCS: accounts first, then the plain page, then the reports.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("lyncusagereport.aspx") Then
                selItem = FindItem("client|lyncUsagereport,MD201")
            ElseIf currentUrl.Contains("calldatareport.aspx") Then
                selItem = FindItem("client|calldatareport,Lync295")
            ElseIf currentUrl.Contains("conferencecallreport.aspx") Then
                selItem = FindItem("client|conferencecallreport,Lync296")
            ElseIf currentUrl.Contains("ssl.aspx") Then
                ' A substring test. Any file name ending in "ssl.aspx" selects the subscriptions
                ' entry.
                selItem = FindItem("client|subscriptions,M0091")
            ElseIf currentUrl.Contains("clienttickets.aspx") Then
                selItem = FindItem("client|clienttickets,M0092")
            ElseIf currentUrl.Contains("submitticket.aspx") Then
                selItem = Me.FindItem("client|submitticket,M0093")
            ElseIf currentUrl.Contains("o365sub.aspx") Then
                ' Subscription detail pages for this product line also select the main
                ' subscriptions entry.
                selItem = FindItem("client|subscriptions,M0091")
            End If
        End If

        ' If FindItem finds nothing, for example because the entry is not in this menu file, the
        ' page is left with no highlighted entry.
        If Not selItem Is Nothing Then
            selItem.IsSelected = True
            selItem.Expand()
            ' On the staff panel this block runs only when no URL match was made, so at most one
            ' item ends up flagged. On the customer panel both routes can flag an item.
            Me._hasItemSelected = True
            Me.SelectedItem = selItem
        End If
    End Sub

    ''' <summary>
    ''' Identifiers are the raw Text attribute, such as "rcc|clients|clientslist,SM200001", not the
    ''' display text. The top-level items are searched in order and the first hit wins. Returns
    ''' Nothing when nothing matches.
    ''' </summary>
    Public Overridable Function FindItem(itemIdentifier As String) As MenuItem
        Dim item As MenuItem = Nothing
        ' Each top-level item's GetItem is asked in list order. Duplicate identifiers, such as the
        ' same Text under two parents or the copies from a second build, resolve to the first one.
        ' FindItem itself does not look at IsVisible.
        For Each m In Me._menuItems
            item = m.GetItem(itemIdentifier)
            If item IsNot Nothing Then
                Exit For
            End If
        Next
        Return (item)
    End Function

    ''' <summary>
    ''' Only resets the items. _hasItemSelected and SelectedItem keep their values.
    ''' </summary>
    Public Overridable Sub ClearSelection()
        For Each mi In Me._menuItems
            ' Each top-level item clears its own subtree through MenuItem.ClearSelection.
            mi.ClearSelection()
        Next
    End Sub

    ''' <summary>
    ''' Hides entries for the current session. This class never makes an item visible again after
    ''' HideItem; only a fresh build does that. So the order of the hides does not matter, and
    ''' repeating a hide has no further effect. Company "1" is treated as the provider throughout.
    ''' </summary>
    Protected Overridable Sub RemoveUnwantedMenuItems()

        ' Session values are converted implicitly. A missing CompanyId leaves companyId Nothing,
        ' which VB compares as an empty string, so every companyId <> "1" test below is True and
        ' the non-provider rules apply.
        Dim companyId As String = HttpContext.Current.Session("CompanyId")
        ' A ResellerType of "0" marks a parent reseller for the rest of this method. Any other
        ' value, or none, leaves it False.
        Dim isParentReseller As Boolean = IIf(HttpContext.Current.Session("ResellerType") = "0", True, False)
        ' Compared with String.Empty further down. VB treats Nothing and "" as equal there, so a
        ' missing session value skips the employee role checks.
        Dim employeeID As String = HttpContext.Current.Session("EmployeeID")
        ' Fetched once. Every template test in both branches reads this same instance.
        Dim defTemplate As AccessTemplates = Helper.CustomerAccessTemplates
        ' Reused for both helpdesk settings reads in this method.
        Dim sqlDtr As SqlClient.SqlDataReader = Nothing


        ' UserAccTemplate is the settings row of company "1", the provider. CusomerAccTemplate is
        ' the row of the logged-in company. Several reseller rules read the provider's row.
        Dim UserAccTemplate As System.Data.DataRow = SystemSettings.GetCompanySettingsRow("1")
        ' Row for the logged-in company. When companyId is "1", this row and UserAccTemplate
        ' describe the same company.
        Dim CusomerAccTemplate As System.Data.DataRow = SystemSettings.GetCompanySettingsRow(companyId)

        ' Defaults used when the provider row cannot be read: domain verification off and the
        ' reseller mailing flag on.
        Dim isDomainVerifyEnabled As Boolean = False

        Dim MailChimpAllowedForReseller As Boolean = True
        ' If the first column is missing, the exception also skips the second read.
        ' MailChimpAllowedForReseller then stays True.
        Try
            ' Convert.ToBoolean also throws on DBNull, so a null column keeps both defaults, just
            ' as a missing column does.
            isDomainVerifyEnabled = Convert.ToBoolean(UserAccTemplate("DomainVerificationEnabled"))
            MailChimpAllowedForReseller = Convert.ToBoolean(UserAccTemplate("MailChimpAllowedForReseller"))
        Catch ex As Exception

        End Try

        ' Filled only in the staff branch. The customer branch uses moduleInfoCust from
        ' GetModuleInfoForEndCustomer instead.
        Dim modInfo As ModuleInfo

        ' Staff panels (provider, reseller, sub-reseller) take this branch. The customer panel
        ' takes the Else branch.
        If (Not _IsClientMenu) Then

            ' Module flags for the logged-in company. Every module test in this branch reads this
            ' one object.
            modInfo = Helper.GetModuleInfo(companyId)
            ' A missing session value compares as False, so absent flags count as not expired and
            ' not blocked.
            Dim isExpired As Boolean = IIf(HttpContext.Current.Session("Exp") = True, True, False)
            ' Used only in the blocked-or-expired test further down this branch.
            Dim isBlocked As Boolean = IIf(HttpContext.Current.Session("Blocked") = True, True, False)
            'Applying changes to pseudo provider "1"
            If companyId = "1" AndAlso Not Helper.IsSubReseller Then

                ' This block has no Try. A missing column or DBNull in any of these reads aborts
                ' BuildMenu.
                If (CusomerAccTemplate("HideCreditCardsUI") = True) Then
                    HideMenuItem("rcc|billing|CreditCards,M0016")
                End If

                ' Converted implicitly from the row value, so this column has to hold a
                ' Boolean-compatible value.
                Dim isCommisionReseller As Boolean = CusomerAccTemplate("CommisionBasedReseller")
                Dim isSubscriptionBaseReseller As Boolean = CusomerAccTemplate("SubscriptionBasedReseller")

                ' The signup requests entry is hidden here when requests are off, and again below
                ' when the company is not commission based, so it stays only with both on.
                If CusomerAccTemplate("ResellerSignupRequest") = False Then
                    HideMenuItem("pcc|reseller|resellersignuprequests,USM0202")
                End If

                ' Without the commission model, all three commission-related reseller entries go.
                If Not isCommisionReseller Then
                    HideMenuItem("pcc|reseller|resellersignuprequests,USM0202")
                    HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                    HideMenuItem("pcc|reseller|newcommissiontransaction,USM0110")
                End If

                ' Hidden unconditionally for the provider session.
                HideMenuItem("My|Provdier,M0124")

                Try
                    ' The load balancer entry is hidden both when no server roles exist and when
                    ' the query fails.
                    If LoadBalancer.GetAllServerRole().Rows.Count = 0 Then
                        HideMenuItem("pcc|system|loadbalancesetup,USM0068")
                    End If
                Catch
                    HideMenuItem("pcc|system|loadbalancesetup,USM0068")
                End Try

                ' The import entry for that module follows its module flag.
                If Not modInfo.IsWHMCSEnabled Then
                    HideMenuItem("pcc|import|whmcs,USM0126")
                End If

                ' Without the directory module, both its import entry and its plan listing go.
                If Not modInfo.IsActiveDirectoryEnabled Then
                    HideMenuItem("pcc|import|organization,DGN1110357")
                    HideMenuItem("rcc|packages|adplanlisting,M0104")
                End If

                ' All three work folder entries follow the module flag.
                If (Not modInfo.IsWorkFolderEnabled) Then
                    HideMenuItem("workfolder|hosting,Workfolder")
                    HideMenuItem("rcc|packages|workfolderplan,Workfolder")
                    HideMenuItem("pcc|workfolders|providers,Workfolder")
                End If
                'for rds


                If Not modInfo.IsRDSEnabled Then
                    ' All three rds entries follow the module flag.
                    HideMenuItem("rds|hosting,RDSHosting")
                    HideMenuItem("rcc|packages|rdsplan,RDSHosting")
                    HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")

                End If

                If Not modInfo.IsSIPHostingEnabled Then
                    ' Both voice entries follow the SIP hosting flag.
                    HideMenuItem("voice|hosting,GarvaVanCommunication")
                    HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
                End If


                If Not modInfo.IsHostedVoiceEnabled Then
                    ' Both hosted voice entries follow their module flag.
                    HideMenuItem("hostedvoice|hosting,strHostedVoice")
                    HideMenuItem("rcc|hostedvoice|plan,strHostedVoice")
                End If

                'Hiding offers and price in main menu only from admin system level
                HideMenuItem("rcc|o365|OffersPrice,CSPOffersPrice")

                'Hide CRM, Sharepoint and Lync Spla ReportLink
                If Not (Helper.IsLoggedInAsSuperAdminRole) Then

                    ' The three license report links stay only for the super-admin role.
                    HideMenuItem("pcc|crm|crmsplareport,MD200")
                    HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
                    HideMenuItem("pcc|ocs|lyncsplareport,MD200")
                End If

            Else

                ' This Else covers every other staff session: a sub-reseller, or any company other
                ' than "1". These entries are hidden unconditionally there.
                HideMenuItem("pcc|import|organization,DGN1110357")
                HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
                HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
                HideMenuItem("pcc|system|logsexplorer,LogsExplorer")
                HideMenuItem("rcc|network|servicedirector|workflows,Lync102")
                'Hide sub reseller panel
                If isParentReseller = False Then
                    ' The commission detail entry survives only if all three checks pass: parent
                    ' reseller, a commission-based provider template and billing enabled. Any
                    ' single failure hides it.
                    HideMenuItem("Commission|Detail,USM0104")
                End If
                'Show commission on Reseller panel if CommisionBasedReseller attribute is allowed in provider template
                Dim isCommisionReseller As Boolean = UserAccTemplate("CommisionBasedReseller")
                Dim isSubscriptionBaseReseller As Boolean = UserAccTemplate("SubscriptionBasedReseller")
                ' Read from the provider's row, not the reseller's own, so the provider setting
                ' decides for every reseller.
                If Not isCommisionReseller Then
                    HideMenuItem("Commission|Detail,USM0104")
                End If
                'Hide Commission Reports for a new CSP Module
                If Not modInfo.IsBillingEnabled Then
                    HideMenuItem("Commission|Detail,USM0104")
                End If
                ' Both are hidden unconditionally for non-provider staff.
                HideMenuItem("client|rhosting,M0043")
                HideMenuItem("rcc|exchange|spamfilters,Exch0005")

                Try
                    ' The helpdesk settings of company "1" are read here, not those of the
                    ' logged-in company.
                    sqlDtr = HelpDesk.SP_EM_TicGet_HB_tblTicketGeneralSettings("1")
                    sqlDtr.Read()

                    ' The provider's HideClient flag hides the whole helpdesk entry for resellers.
                    If (sqlDtr("HideClient") = True) Then
                        HideMenuItem("HelpDesk,SM400000")
                    End If
                    sqlDtr.Close()

                    ' Also the provider's row. When billing is off at the provider, resellers lose
                    ' the billing information entry.
                    If UserAccTemplate("BillingOn") = False Then
                        HideMenuItem("billing|information,DGN1110507")
                    End If
                Catch ex As Exception

                    ' Here errors are rethrown, not swallowed. A failure reading the helpdesk
                    ' settings or the BillingOn column makes BuildMenu fail.
                    Throw

                End Try

                ' Both entries go for every non-provider staff session.
                HideMenuItem("pcc|system|loadbalancesetup,USM0068")
                HideMenuItem("rcc|exchange|mailboxmigration,MailboxMigration")

            End If
            ' Hidden for every staff session, provider included.
            HideMenuItem("pcc|network|serviceDirector|rhosting,M0043")

            If Not modInfo.IsSalesEnabled Then
                ' The sales entry follows its module flag for every staff session.
                HideMenuItem("sales,strSales")
            End If
            ' Any exception in this block skips every later hide in it, including the sub-reseller
            ' and parent-reseller hides below.
            Try
                ' CBool on the provider's column. A DBNull lands in the Catch below and skips the
                ' rest of this block.
                If (Not CBool(UserAccTemplate("VPSBillingDataImportExport"))) Then
                    HideMenuItem("rcc|vps|vpsbillinginfoimportexport,VPSBillingInfoImportExport")
                End If

                ' Read from the logged-in company's row this time, unlike the reads in the
                ' reseller branch above.
                Dim isCommisionReseller As Boolean = CusomerAccTemplate("CommisionBasedReseller")
                Dim isSubscriptionBaseReseller As Boolean = CusomerAccTemplate("SubscriptionBasedReseller")

                If (CusomerAccTemplate("HideCreditCardsUI") = True) Then
                    HideMenuItem("rcc|billing|CreditCards,M0016")
                End If

                ' The reseller list needs at least one of the two reseller models. With both False
                ' it is hidden, and "pcc|reseller|list" is also hidden further down for every
                ' non-provider.
                If isCommisionReseller = False And isSubscriptionBaseReseller = False Then
                    HideMenuItem("pcc|reseller|list,M0004")
                End If

                If Not isCommisionReseller Then
                    HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                    HideMenuItem("pcc|reseller|newcommissiontransaction,USM0110")
                End If

                ' Without billing, all three commission and signup entries go, whatever the
                ' reseller model.
                If (Not modInfo.IsBillingEnabled) Then
                    HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                    HideMenuItem("pcc|reseller|newcommissiontransaction,USM0110")
                    HideMenuItem("pcc|reseller|resellersignuprequests,USM0202")
                End If

                ' True for a sub-reseller, or for any company other than "1".
                If Helper.IsSubReseller OrElse companyId <> "1" Then

                    If Helper.IsSubReseller Then
                        ' Sub-resellers lose the audit log and credit limits entries here, and
                        ' again in the block after this Try.
                        HideMenuItem("rcc|system|auditlog,Dev5000")
                        HideMenuItem("rcc|system|creditlimits,CreditLimits")
                    End If

                    ' These four system entries go for every non-provider staff session.
                    HideMenuItem("pcc|system|remoteservers,L00242")
                    HideMenuItem("pcc|system|Servers,ControlPanelServers")
                    HideMenuItem("pcc|system|HealthReport,HealthReport")
                    HideMenuItem("pcc|system|threadsmanager,ThreadsManager")

                    ' Parent resellers lose the payment, registrar, anti-fraud and similar
                    ' configuration entries listed here.
                    If isParentReseller Then
                        HideMenuItem("rcc|billing|SEPA|IR=0,SEPA")
                        HideMenuItem("rcc|billing|SEPA|IR=1,SEPA")
                        HideMenuItem("pcc|system|domanregistrars,M0073")
                        HideMenuItem("pcc|system|sslvm,M0076")
                        HideMenuItem("rcc|system|paymentGateways,M0074")
                        HideMenuItem("rcc|system|creditlimits,CreditLimits")
                        HideMenuItem("rcc|system|paymentgroups,GN0000196")
                        HideMenuItem("rcc|system|afplugins,SM039")
                        HideMenuItem("rcc|system|antifraudfilters,M0067")
                        HideMenuItem("rcc|clients|parkingpage,M0123")
                        HideMenuItem("rcc|system|taxreport,M0103")
                        HideMenuItem("rcc|billing|CreditCards,M0016")
                        HideMenuItem("rcc|billing|registerpayment,M0018")
                        HideMenuItem("rcc|billing|creditadj,SM100019")
                        HideMenuItem("rcc|exchange|mailboxtemplates,Ex101")
                        HideMenuItem("rcc|exchange|mailbox126,Ex101")
                        HideMenuItem("modules|plug-ins,M0071")
                        HideMenuItem("rcc|billing|payments,M0015")
                    End If
                End If
            Catch ex As Exception

            End Try

            ' With VPS off, the provider and import entries go. With VPS on, only the SDN entry
            ' depends on its own flag.
            If Not modInfo.IsVPSEnabled Then
                HideMenuItem("pcc|vps|vpsprovider,DB0001")
                HideMenuItem("pcc|import|vps,M0902")
            Else
                If Not modInfo.IsSDNEnabled Then
                    HideMenuItem("pcc|vps|SDN,strSDN")
                End If

            End If
            ' Both OCS provider and import entries follow the module flag.
            If Not modInfo.IsLyncEnabled Then
                HideMenuItem("pcc|system|ocsprovider,DEV10011")
                HideMenuItem("pcc|import|Skype4B,M0901")
            End If

            ''For the system admin role
            If employeeID <> String.Empty Then

                Dim dtr As SqlClient.SqlDataReader = Nothing
                ' Only IsBuiltin from the first row is read. The reader is closed before the
                ' default employee query reuses the variable.
                dtr = SystemSettings.GetEmployeeRoles(employeeID)
                dtr.Read()
                Dim isBuiltIn As Boolean = dtr("IsBuiltin")
                dtr.Close()

                ' Looks up the default employee of the logged-in company. Its EmployeeID is
                ' compared with the session value below.
                dtr = SystemSettings.GetDefaultEmployee(companyId)
                dtr.Read()

                ' IP lockdown and payment gateways stay visible only for the company's default
                ' employee. That employee's role must also not be built-in, and the company must
                ' not be a parent reseller.
                If employeeID <> dtr("EmployeeID") OrElse isBuiltIn = True OrElse isParentReseller Then
                    ' IP lockdown and payment gateways stay only when every condition passes. For
                    ' example, the default employee of company "7" whose role is not built-in, in
                    ' a company that is not a parent reseller, keeps both entries.
                    HideMenuItem("rcc|system|iplockdown,IPLD004")
                    HideMenuItem("rcc|system|paymentGateways,M0074")

                End If
                dtr.Close()
            End If

            ' The same condition as the earlier reseller block, evaluated again outside the Try,
            ' so these hides run even if that block threw.
            If Helper.IsSubReseller OrElse companyId <> "1" Then

                If Helper.IsSubReseller Then
                    HideMenuItem("rcc|system|auditlog,Dev5000")
                    HideMenuItem("rcc|system|creditlimits,CreditLimits")
                End If


                ' The provider row's flag decides for every non-provider.
                If Not MailChimpAllowedForReseller Then
                    HideMenuItem("rcc|MailChimp,MailChimp")
                End If

                ' From here on, infrastructure, provider and import entries go for every
                ' non-provider staff session, regardless of modules.
                HideMenuItem("pcc|exchange|exchdatabases,USM0053")
                HideMenuItem("pcc|exchange|publicfoldermailbox,PublicFolderMailbox")

                HideMenuItem("pcc|reseller|list,M0004")
                HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                HideMenuItem("pcc|reseller|newcommissiontransaction,USM0110")
                HideMenuItem("pcc|vps|servergroups,M0095")
                HideMenuItem("pcc|vps|setup,M0123")
                HideMenuItem("pcc|ocs|ocsservergroups,M0095")
                HideMenuItem("rcc|clients|parkingpage,M0123")
                HideMenuItem("pcc|crm|servergroups,M0095")
                HideMenuItem("pcc|wireless|servergroups,M0095")
                HideMenuItem("pcc|sharepoint|servergroups,M0095")
                HideMenuItem("pcc|exchange|exchangeservergroups,M0095")
                HideMenuItem("pcc|rds|servergroups,M009")
                HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
                HideMenuItem("pcc|workfolders|servergroups,M0095")
                HideMenuItem("pcc|workfolders|providers,Workfolder")
                HideMenuItem("rcc|hostmatic|dnstemplate,M0122")
                HideMenuItem("rcc|network|domainregistration|nameservers,GN000172")
                HideMenuItem("pcc|system|servergroups,M0095")
                HideMenuItem("pcc|system|dbservergroups,M0095")
                HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                HideMenuItem("pcc|dc|domaincontroller,String288")
                HideMenuItem("data|centers,M0036")
                HideMenuItem("pcc|system|hostingcp,M0072")
                HideMenuItem("pcc|system|exchangeprovider,GN00011101")
                HideMenuItem("pcc|wireless|wirelessServices,SM062")
                HideMenuItem("pcc|system|hmcprovider,M0120")
                HideMenuItem("pcc|sharepoint|sharepointservices,M0112")
                HideMenuItem("pcc|system|ocsprovider,DEV10011")
                HideMenuItem("pcc|system|databaseserver,SPT002274")
                HideMenuItem("pcc|system|mailserver,GN0001116")
                HideMenuItem("pcc|system|ftpserver,GN0001118")
                HideMenuItem("pcc|system|webserver,M0116")
                HideMenuItem("pcc|system|dnsserver,M0117")
                HideMenuItem("pcc|system|statsserver,M0118")
                HideMenuItem("pcc|system|sslvm,M0076")
                HideMenuItem("pcc|vps|vpsprovider,DB0001")
                HideMenuItem("pcc|crm|crmprovider,M0130")
                HideMenuItem("pcc|workfolders|providers,Workfolder")

                'Hide CRM, Sharepoint and Lync Spla ReportLink
                HideMenuItem("pcc|crm|crmsplareport,MD200")
                HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
                HideMenuItem("pcc|ocs|lyncsplareport,MD200")

                ' Only parent resellers lose the license entry.
                If isParentReseller Then
                    HideMenuItem("pcc|license|license,SM044")
                End If

                ' Without API access, or for a parent reseller, the whole business tools entry is
                ' hidden. Otherwise only the individual import entries are.
                If Not isParentReseller AndAlso modInfo.IsWHMCSEnabled AndAlso defTemplate.EnableResellerAPIAccess Then
                    ' With API access on, the tools entry stays and only these import children are
                    ' hidden. Otherwise the whole tools entry goes in the Else branch.
                    HideMenuItem("pcc|import|exchange,String420")
                    HideMenuItem("pcc|import|Microsoft CSP")
                    HideMenuItem("pcc|import|sharepoint,L0072")
                    HideMenuItem("pcc|import|crm,String261")
                    HideMenuItem("pcc|import|Skype4B,M0901")
                    HideMenuItem("pcc|import|vps,M0902")
                    HideMenuItem("pcc|import|CPDataImport,ThirdPartyImport")
                    HideMenuItem("pcc|import|PleskImport,Plesk")
                Else
                    'Hide Import menu using API as DEFAULT value for business tools
                    HideMenuItem("business|tools,M0900")
                End If

                ' These configuration entries go for all non-provider staff, whichever import
                ' branch ran above.
                HideMenuItem("pcc|import|HostmaticImport,HostmaticImport")
                HideMenuItem("network|eye,DGN1110512")
                HideMenuItem("rcc|system|themesettings,M0143")
                HideMenuItem("layout|settings,M0142")
                HideMenuItem("rcc|system|configuremodules,M0141")
                HideMenuItem("rcc|system|resellersettings,SMI736")
                HideMenuItem("pcc|logging|logging,strLogging")
                HideMenuItem("pcc|system|SMS Settings,strSMSSettings")

                ' Without web hosting, the hosting account entries and the hosting import entry
                ' also go.
                If Not modInfo.IsWebHostingEnabled Then
                    HideMenuItem("client|shosting,DEV10041")
                    HideMenuItem("rcc|network|servicedirector|shosting,DEV10041")
                    HideMenuItem("rcc|network|servicedirector|dbhosting,DEV10041")
                    HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                    HideMenuItem("pcc|import|HostmaticImport,HostmaticImport")
                End If

                ' The DNS manager entry follows its module flag.
                If Not modInfo.IsDNSProviderEnabled Then
                    HideMenuItem("dns|manager,M0121")
                End If

                ' Dedicated hosting off hides only the client-side entry here; the staff entry
                ' goes further down.
                If Not modInfo.IsDedicatedHostingEnabled Then
                    HideMenuItem("client|dhosting,GN00008046")
                End If

                ' Already hidden above for non-providers; this repeat has no further effect.
                If Not modInfo.IsDataCenterEnabled Then
                    HideMenuItem("data|centers,M0036")
                End If

                ' The client account entries for each module follow their flags below.
                If Not modInfo.IsExchangeEnabled Then
                    HideMenuItem("client|exaccounts,DEV10041")
                End If

                If Not modInfo.IsSharePointEnabled Then
                    HideMenuItem("client|spaccounts,DEV10041")
                End If

                If Not modInfo.IsCRMEnabled Then
                    HideMenuItem("client|crmaccounts,DEV10041")
                End If

                If Not modInfo.IsLyncEnabled Then
                    HideMenuItem("client|ocsaccounts,DEV10041")
                End If

                ' With VPS off, the accounts, usage report and SDN entries go. With VPS on, SDN
                ' depends on its own flag.
                If Not modInfo.IsVPSEnabled Then
                    HideMenuItem("client|vpsaccounts,VPS003")
                    HideMenuItem("rcc|vps|vpsusagereport,MD201")

                    HideMenuItem("pcc|vps|SDN,strSDN")
                Else
                    If Not modInfo.IsSDNEnabled Then
                        HideMenuItem("pcc|vps|SDN,strSDN")
                    End If
                End If

                ' These go for every non-provider staff session, whatever the module flags.
                HideMenuItem("Service|director|Accounts,DGN1110511")
                HideMenuItem("pcc|voice|providers,M0071")
                HideMenuItem("pcc|hostedvoice|servers,strServers")

            Else
                ' For the provider, only this one entry is hidden in this block.
                HideMenuItem("pcc|system|hmcprovider,M0120")
            End If

            Try
                ' The condition is wrapped in Try, so an error here skips only these four hides.
                If companyId <> "1" And Not modInfo.IsWebHostingEnabled Then

                    HideMenuItem("web|hosting|servers,GN000126")
                    HideMenuItem("db|hosting|servers,GN0000012")
                    HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                    HideMenuItem("pcc|import|PleskImport,Plesk")
                End If
            Catch
            End Try

            ' Demo mode hides these module entries even when the module is enabled. The same
            ' applies to the blocks that follow.
            If Not modInfo.IsVPSEnabled OrElse Utility.OnlineDemoMode() Then
                ' Both hosting entries, the product listing and SDN go when VPS is off or when the
                ' site runs in demo mode.
                HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                HideMenuItem("vps|hosting,DB0001")
                HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
                HideMenuItem("pcc|vps|SDN,strSDN")
            Else

                If Not modInfo.IsVPSEnabled Then
                    HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                    HideMenuItem("vps|hosting,DB0001")
                    HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
                    HideMenuItem("pcc|vps|SDN,strSDN")
                Else
                    ' SDN is reached here only with VPS on and no demo mode, so the SDN flag alone
                    ' decides it.
                    If Not modInfo.IsSDNEnabled Then
                        HideMenuItem("pcc|vps|SDN,strSDN")
                    End If

                End If

            End If

            If Not modInfo.IsLyncEnabled OrElse Utility.OnlineDemoMode() Then
                ' Off or demo mode hides the OCS hosting, plan and import entries.
                HideMenuItem("ocs|hosting,String427")
                HideMenuItem("rcc|packages|ocsproductlisting,M0901")
                HideMenuItem("pcc|import|Skype4B,M0901")
            Else
                If Not modInfo.IsLyncEnabled Then
                    HideMenuItem("ocs|hosting,String427")
                    HideMenuItem("pcc|import|Skype4B,M0901")
                    HideMenuItem("rcc|packages|ocsproductlisting,M0901")
                End If
            End If

            If Not modInfo.IsCRMEnabled OrElse Utility.OnlineDemoMode() Then
                ' Off or demo mode hides the CRM hosting and plan entries.
                HideMenuItem("crm|hosting,M0129")
                HideMenuItem("rcc|packages|crmproductListing,String261")
            Else
                If Not modInfo.IsCRMEnabled Then
                    HideMenuItem("crm|hosting,M0129")
                    HideMenuItem("rcc|packages|crmproductListing,String261")
                End If
            End If

            If Not modInfo.IsWirelessEnabled OrElse Utility.OnlineDemoMode() Then
                ' Off or demo mode hides both wireless entries.
                HideMenuItem("wireless|services,M0100")
                HideMenuItem("pcc|wireless|wirelessServices,SM062")
            Else
                If Not modInfo.IsWirelessEnabled Then
                    HideMenuItem("pcc|wireless|wirelessServices,SM062")
                    HideMenuItem("wireless|services,M0100")
                End If

            End If

            If Not modInfo.IsSharePointEnabled OrElse Utility.OnlineDemoMode() Then
                ' Off or demo mode hides the SharePoint hosting and plan entries.
                HideMenuItem("sharepoint|hosting,String145")
                HideMenuItem("rcc|packages|spproductListing,L0072")

            Else

                If Not modInfo.IsSharePointEnabled Then
                    HideMenuItem("sharepoint|hosting,String145")
                    HideMenuItem("rcc|packages|spproductListing,L0072")
                Else
                    ' SharePoint does not appear in the trial version control panel
                    If Not Utility.GetHEEInstallationMode() Then
                        ' Only company "1" loses the server groups entry, and only when
                        ' GetHEEInstallationMode returns False.
                        If (companyId = "1") Then HideMenuItem("pcc|sharepoint|servergroups,M0095")
                    End If

                End If

            End If

            If Not modInfo.IsExchangeEnabled OrElse Utility.OnlineDemoMode() Then
                ' Off or demo mode hides the Exchange hosting, import and plan entries.
                HideMenuItem("exchange|hosting,GN0002000")
                HideMenuItem("pcc|import|exchange,String420")
                HideMenuItem("rcc|packages|exproductlisting,String420")
            Else
                If Not modInfo.IsExchangeEnabled Then
                    HideMenuItem("pcc|import|exchange,String420")
                    HideMenuItem("exchange|hosting,GN0002000")
                    HideMenuItem("rcc|packages|exproductlisting,String420")
                Else
                    ' Exchange does not appear in the trial version control panel
                    If Not Utility.GetHEEInstallationMode() Then
                        ' The same GetHEEInstallationMode rule as for SharePoint, applied to the
                        ' Exchange server groups.
                        If (companyId = "1") Then HideMenuItem("pcc|exchange|exchangeservergroups,M0095")

                    End If
                End If
            End If

            If Not modInfo.IsOffice365Enabled Then
                ' All the Office 365 entries, including import and group actions, follow this one
                ' flag.
                HideMenuItem("office|365,O365Menu")
                HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
                HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
                HideMenuItem("rcc|o365|cspplanlisting,strProducts")
                HideMenuItem("pcc|system|AccountSKUConfig,strAccountSKUConfig")
                HideMenuItem("rcc|o365|o365groupactions,String7772")
                HideMenuItem("rcc|o365|O365groupactions,strCSPGroupJobs")
                HideMenuItem("pcc|import|Microsoft CSP")
            End If

            ' Hidden for every staff session.
            HideMenuItem("payment|requests,GN00001398")


            If Helper.IsSubReseller OrElse companyId <> "1" Then
                ' Company "1", when not a sub-reseller, is the only staff session that keeps the
                ' data centers entry from this test.
                HideMenuItem("data|centers,M0036")
            End If

            If Not modInfo.IsWebHostingEnabled Then
                ' With web hosting off, every hosting server, provider and import entry listed
                ' here goes.
                HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
                HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                HideMenuItem("rcc|clients|parkingpage,M0123")
                HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                HideMenuItem("pcc|system|hostingcp,M0072")
                HideMenuItem("pcc|system|databaseserver,SPT002274")
                HideMenuItem("pcc|system|mailserver,GN0001116")
                HideMenuItem("pcc|system|ftpserver,GN0001118")
                HideMenuItem("pcc|system|webserver,M0116")
                HideMenuItem("pcc|system|dnsserver,M0117")
                HideMenuItem("pcc|system|statsserver,M0118")
                HideMenuItem("web|hosting|servers,GN000126")
                HideMenuItem("db|hosting|servers,GN0000012")
                HideMenuItem("pcc|import|PleskImport,Plesk")
                If Not modInfo.IsDNSProviderEnabled Then
                    HideMenuItem("web|hosting|servers,GN000126")
                    HideMenuItem("db|hosting|servers,GN0000012")
                End If
                ' The product listing goes here only when web hosting, dedicated hosting and SSL
                ' are all off.
                If Not modInfo.IsDedicatedHostingEnabled Then
                    If Not modInfo.IsSSLEnabled Then
                        HideMenuItem("rcc|packages|productlisting,M0056")
                    End If
                End If
            End If

            If Not modInfo.IsBillingEnabled Then
                ' Without billing, the commission list and the order forms go.
                HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                HideMenuItem("rcc|system|orderformlist,M0077")
            End If

            If SystemSettings.IsEgyptCybeZaPlatform Then
                ' On this platform check, order forms and service subscription go whatever the
                ' module flags say.
                HideMenuItem("rcc|system|orderformlist,M0077")
                HideMenuItem("rcc|clients|servicesubscription,M0006")
            End If

            If modInfo.IsBillingEnabled AndAlso TaxCalculators.Avalara_Avatax.IsCompanyAvalaraEnabled(Nothing, companyId) Then
                ' When billing is on and the tax calculator check for this company returns True,
                ' the coupons entry is hidden.
                HideMenuItem("rcc|billing|Coupons,Coupons")
            End If

            If Not modInfo.IsDedicatedHostingEnabled Then
                ' Dedicated hosting off hides both the staff hosting entry and the data centers
                ' entry.
                HideMenuItem("rcc|network|servicedirector|dhosting,GN00008046")
                HideMenuItem("data|centers,M0036")
            End If

            If Not modInfo.IsDataCenterEnabled Then
                HideMenuItem("data|centers,M0036")
            End If

            If Not modInfo.IsMiscHostingEnabled Then
                ' The nhproductListing entry follows the misc hosting flag.
                HideMenuItem("rcc|packages|nhproductListing,M0126")
            End If

            If Not modInfo.IsDNSProviderEnabled Then
                ' Both DNS entries follow the DNS provider flag.
                HideMenuItem("dns|manager,M0121")
                HideMenuItem("pcc|system|dnsserver,M0117")
            End If

            If Not modInfo.IsExchangeEnabled Then
                ' Both Exchange provider entries follow the module flag.
                HideMenuItem("pcc|system|exchangeprovider,GN00011101")
                HideMenuItem("pcc|system|hmcprovider,M0120")
            End If

            If Not modInfo.IsWirelessEnabled Then
                ' This identifier ends in M0100, unlike the SM062 wireless identifier hidden
                ' elsewhere, so it is a different lookup key.
                HideMenuItem("pcc|wireless|wirelessServices,M0100")
            End If

            If Not modInfo.IsSharePointEnabled Then
                ' The SharePoint services and import entries follow the module flag.
                HideMenuItem("pcc|sharepoint|sharepointservices,M0112")
                HideMenuItem("pcc|import|sharepoint,L0072")
            End If

            If Not modInfo.IsCRMEnabled Then
                ' The CRM provider and import entries follow the module flag.
                HideMenuItem("pcc|crm|crmprovider,M0130")
                HideMenuItem("pcc|import|crm,String261")
            End If

            If Not modInfo.IsDomainRegistrationEnabled Then
                ' Every registration, TLD and domain account entry goes without the registration
                ' module.
                HideMenuItem("pcc|system|domanregistrars,M0073")
                HideMenuItem("rcc|packages|tldlisting,GN0000018")
                HideMenuItem("domain|names,String345")
                HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                HideMenuItem("rcc|domain|usagereport,MD201")
                HideMenuItem("rcc|packages|tldlisting,GN0000018")
            End If

            If Not modInfo.IsSSLEnabled Then
                ' All three certificate entries follow the SSL flag.
                HideMenuItem("pcc|system|sslvm,M0076")
                HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
                HideMenuItem("rcc|packages|certlisting,SectigoSSL")
            End If

            If Not modInfo.IsNetworkEyeEnabled Then
                ' The NetworkEye entry follows its flag.
                HideMenuItem("network|eye,DGN1110512")
            End If

            If Not modInfo.IsBillingEnabled Then
                ' Without billing, the configuration, manager, gateway, credit, order form and
                ' pricing entries go.
                HideMenuItem("billing|configuration,M0062")
                HideMenuItem("billing|manager,DGN1110507")
                HideMenuItem("rcc|system|paymentGateways,M0074")
                HideMenuItem("rcc|system|creditlimits,CreditLimits")
                HideMenuItem("rcc|system|orderformlist,M0077")
                HideMenuItem("rcc|billing|documents|dt=10,GN0000683")
                HideMenuItem("rcc|o365|PriceReport,strPriceReport")
                HideMenuItem("rcc|o365|OffersPrice,CSPOffersPrice")
            End If
            ' IsHelpDeskEnabled only decides "Help|Desk,SM400000". Both branches treat
            ' "HelpDesk,SM400000" the same way. The provider never sees it, and a reseller sees it
            ' only when company "1" has HelpDeskEnabled set to True.
            If Not modInfo.IsHelpDeskEnabled Then

                ' The module flag decides only this "Help|Desk" identifier. The "HelpDesk" entry
                ' below is treated the same way in both branches.
                HideMenuItem("Help|Desk,SM400000")

                ' A True value here means the entry gets hidden. It turns False only for a
                ' reseller whose provider row has HelpDeskEnabled set.
                Dim companyHelpDeskEnabled = True
                If companyId <> "1" Then
                    If UserAccTemplate("HelpDeskEnabled") = True Then
                        companyHelpDeskEnabled = False
                    End If
                End If
                If companyHelpDeskEnabled Then
                    HideMenuItem("HelpDesk,SM400000")
                End If
            Else
                Dim companyHelpDeskEnabled = True
                If companyId <> "1" Then
                    If UserAccTemplate("HelpDeskEnabled") = True Then
                        companyHelpDeskEnabled = False
                    End If
                End If
                If companyHelpDeskEnabled Then
                    HideMenuItem("HelpDesk,SM400000")
                End If
            End If

            If companyId = "1" Then
                ' For the provider, the tools entry follows the migration module flag.
                If Not modInfo.IsMigrationDirectorEnabled Then
                    HideMenuItem("business|tools,M0900")
                End If
            End If

            If Not modInfo.IsActiveDirectoryEnabled Then
                ' Both AD entries follow the module flag.
                HideMenuItem("active|directory,M0104")
                HideMenuItem("rcc|packages|adplanlisting,M0104")
            End If

            If (Not modInfo.IsWorkFolderEnabled) Then
                ' This repeats the provider-only hides for all staff sessions.
                HideMenuItem("workfolder|hosting,Workfolder")
                HideMenuItem("rcc|packages|workfolderplan,Workfolder")
                HideMenuItem("pcc|workfolders|providers,Workfolder")
            End If

            If Not modInfo.IsRDSEnabled Then
                ' The rds entries follow the module flag for every staff session.
                HideMenuItem("rds|hosting,RDSHosting")
                HideMenuItem("rcc|packages|rdsplan,RDSHosting")
                HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
            End If

            If Not modInfo.IsSIPHostingEnabled Then
                ' Three voice identifiers, including the packages plan variant, follow the SIP
                ' flag.
                HideMenuItem("voice|hosting,GarvaVanCommunication")
                HideMenuItem("rcc|voice|plan,GarvaVanCommunication")

                HideMenuItem("rcc|packages|plan,GarvaVanCommunication")
            End If


            If Not modInfo.IsHostedVoiceEnabled Then
                ' The plan identifier here is written "strhostedvoice" in lowercase; whether it
                ' matches the item depends on GetItem's comparison.
                HideMenuItem("hostedvoice|hosting,strHostedVoice")
                HideMenuItem("rcc|hostedvoice|plan,strhostedvoice")
                HideMenuItem("rcc|packages|hostedvoiceplan,strHostedVoice")
            End If

            If (isBlocked OrElse isExpired) Then

                ' A blocked or expired account keeps only the settings entry and the license entry
                ' among their siblings.
                Dim settingsMenuItem As MenuItem = FindItem("system|configuration,DGN1110514")
                ' Entries with no ItemParent, meaning top-level entries, are skipped, so their
                ' siblings stay visible.
                If settingsMenuItem IsNot Nothing AndAlso settingsMenuItem.ItemParent IsNot Nothing Then
                    ' Every sibling except the settings entry itself is hidden.
                    For Each item In settingsMenuItem.ItemParent.ChildItems
                        If Not item.Equals(settingsMenuItem) Then
                            item.HideItem()
                        End If
                    Next
                End If

                Try
                    ' Inside Try, so a failure here also skips the positional hide below.
                    Dim licenseItem As MenuItem = FindItem("pcc|license|license,SM044")
                    If licenseItem IsNot Nothing AndAlso licenseItem.ItemParent IsNot Nothing Then
                        For Each litem In licenseItem.ItemParent.ChildItems
                            If Not litem.Equals(licenseItem) Then
                                litem.HideItem()
                            End If
                        Next
                    End If
                    ' Hides an item by its position in the menu file: the second child of the
                    ' first child of the first child of the first top-level item. Reordering the
                    ' XML changes what gets hidden. An index out of range is swallowed.
                    _menuItems.Item(0).ChildItems.Item(0).ChildItems.Item(0).ChildItems.Item(1).HideItem()
                Catch
                End Try

            Else
                ' Only for this core product do the helpdesk entry and possibly the service
                ' director entry go.
                If Utility.CoreProduct = Product.VPSManager Then
                    HideMenuItem("Help|Desk,SM400000")

                    ' Picks the child by its position in the menu file, with no guard. Index out
                    ' of range throws and aborts the build.
                    If _menuItems.Item(0).ChildItems.Item(3).ChildItems.Item(0).ItemUrl.ToLower.Contains("servermanagement.aspx") Then
                        ' The entry is hidden when the child at that position links to the server
                        ' management page.
                        HideMenuItem("service|director,DGN1110511")
                    End If
                End If

            End If

            ' The products listing goes when hosting and SSL are both off but dedicated hosting is
            ' on, which the earlier web-hosting block did not cover.
            If Not modInfo.IsWebHostingEnabled AndAlso Not modInfo.IsSSLEnabled AndAlso modInfo.IsDedicatedHostingEnabled Then
                HideMenuItem("rcc|packages|productlisting,M0056")
            End If

            ' Everyone except the provider is filtered by the customer access template. Any
            ' exception inside skips the template checks that remain.
            If Not Helper.IsLoggedInAsProvider Then
                Try
                    If defTemplate IsNot Nothing Then
                        ' The audit log follows the customer template's ShowAuditLogs flag.
                        If defTemplate.ShowAuditLogs = False Then
                            HideMenuItem("rcc|system|auditlog,Dev5000")
                        End If

                        ' The recovery and recycle bin entries follow their template flags.
                        If Not defTemplate.RecoveryManagementAllowed Then
                            HideMenuItem("pcc|vas|recovery,Recovery")
                        End If

                        If Not defTemplate.ManageRecycleBin Then
                            HideMenuItem("rcc|vas|recyclebin,RecycleBin")
                        End If

                        ' The general section entry follows AllowGeneralSection.
                        If Not defTemplate.AllowGeneralSection Then
                            HideMenuItem("general,GN00001466")
                        End If

                        ' Profile editing is reached through the company settings entry, which
                        ' follows this flag.
                        If Not defTemplate.ClientCanEditProfile Then
                            HideMenuItem("rcc|system|companysettings,M0061")
                        End If

                        ' Without domain management, the domain accounts and the usage report go.
                        If Not defTemplate.DomainNameManageAllowed Then
                            HideMenuItem("client|domainAccounts,String345")
                            HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                            HideMenuItem("rcc|domain|usagereport,MD201")
                        End If

                        ' ShowHelpdeskToCustomer controls the client helpdesk entry.
                        If Not defTemplate.ShowHelpdeskToCustomer Then
                            HideMenuItem("client|help|Desk,SM400000")
                        End If

                        ' Domain verification needs the provider flag and at least one of the two
                        ' template permissions.
                        If Not isDomainVerifyEnabled OrElse Not (defTemplate.ManageVerifiedDomain OrElse defTemplate.ManagePendingVerificationDomain) Then
                            HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")
                        End If

                        ' The domain names entry goes only when both registration and template
                        ' domain management are off.
                        If Not modInfo.IsDomainRegistrationEnabled AndAlso Not defTemplate.DomainNameManageAllowed Then
                            HideMenuItem("domain|names,String345")
                        End If

                        'Active Directory

                        If Not defTemplate.ADManage Then
                            ' Without AD management, both AD entries go. With it, only the reports
                            ' depend on ShowADReports.
                            HideMenuItem("active|directory,M0104")
                            HideMenuItem("rcc|packages|adplanlisting,M0104")
                        Else
                            If Not defTemplate.ShowADReports Then
                                HideMenuItem("pcc|dc|adsyncusagereport,USM0183")
                                HideMenuItem("pcc|dc|adhostingusagereport,MD201")
                            End If
                        End If

                        ' Exchange
                        If Not defTemplate.ExchManagement Then
                            ' Without Exchange management, all six Exchange-related entries go.
                            HideMenuItem("exchange|hosting,GN0002000")
                            HideMenuItem("rcc|packages|exproductlisting,M0057")
                            HideMenuItem("pcc|import|exchange,String420")
                            HideMenuItem("pcc|system|exchangeprovider,GN00011101")
                            HideMenuItem("pcc|system|hmcprovider,M0120")
                            HideMenuItem("rcc|exchange|exchangeUsagereport,MD201")

                        Else ' If Exchange Enabled
                            If Not defTemplate.AllowAuditing AndAlso Not defTemplate.ExchangeRBACManageAllowed AndAlso Not defTemplate.ShowExchReports AndAlso Not defTemplate.MailFlowMoniteringAllowed Then
                                ' The entry is looked up only when none of the four Exchange
                                ' sub-features is allowed.
                                Dim exchangeItem As MenuItem = FindItem("exchange|hosting,GN0002000")
                                ' The entry stays in the menu, but it no longer navigates when
                                ' none of its Exchange sub-features is allowed.
                                exchangeItem.ItemUrl = "javascript:void(0)"
                            End If

                            ' The usage report goes when reports are off, or when they are on but
                            ' none of the three report views is allowed.
                            If Not defTemplate.ShowExchReports Then
                                HideMenuItem("rcc|exchange|exchangeUsagereport,MD201")
                            ElseIf Not defTemplate.ExchangeAllowUsageReportsView AndAlso Not defTemplate.ExchangeAllowSubscriptionsReportView AndAlso Not defTemplate.ExchangeAllowOtherReportsView Then
                                HideMenuItem("rcc|exchange|exchangeUsagereport,MD201")
                            End If

                            ' Mailbox devices follow their own template flag.
                            If Not defTemplate.ManageExchMailboxDevices Then
                                HideMenuItem("rcc|exchange|mailboxdevices,MailboxDevices")
                            End If

                        End If

                        ' Without CRM management, the hosting, plan, import and provider entries
                        ' go. With it, only the reports depend on ShowCRMReports.
                        If Not defTemplate.AllowCRMManagement Then
                            HideMenuItem("crm|hosting,M0129")
                            HideMenuItem("rcc|packages|crmproductListing,strProducts")
                            HideMenuItem("pcc|import|crm,String261")
                            HideMenuItem("pcc|crm|crmprovider,M0130")
                        Else
                            If Not defTemplate.ShowCRMReports Then
                                HideMenuItem("pcc|crm|crmsplareport,MD200")
                                HideMenuItem("rcc|crm|crmusagereport,MD201")
                            End If
                        End If

                        'Microsoft SharePoint

                        If Not defTemplate.AllowSPManagement Then
                            ' SharePoint follows the same pattern as CRM.
                            HideMenuItem("sharepoint|hosting,String145")
                            HideMenuItem("rcc|packages|spproductListing,strProducts")
                            HideMenuItem("pcc|import|sharepoint,L0072")
                            HideMenuItem("pcc|sharepoint|sharepointservices,M0112")
                        Else
                            If Not defTemplate.ShowSharePointReports Then
                                HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
                                HideMenuItem("rcc|sharepoint|spusagereport,MD201")
                            End If
                        End If

                        ' Without VPS management, seven entries go. With it, reports and SDN are
                        ' checked one at a time.
                        If Not defTemplate.AllowVPSManagement Then
                            HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                            HideMenuItem("vps|hosting,DB0001")
                            HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
                            HideMenuItem("pcc|import|vps,M0902")
                            HideMenuItem("pcc|vps|vpsprovider,DB0001")
                            HideMenuItem("rcc|vps|vpsusagereport,MD201")
                            HideMenuItem("pcc|vps|sdn,strSDN")
                        Else
                            If Not defTemplate.ShowVPSReports Then
                                HideMenuItem("rcc|vps|vpsusagereport,MD201")
                            Else
                                ' With reports shown, the usage report still needs at least one of
                                ' its two report views.
                                If Not defTemplate.AllowVirtualMachinesUsageReportView AndAlso Not defTemplate.AllowVirtualMachinesUpTimeReport Then
                                    HideMenuItem("rcc|vps|vpsusagereport,MD201")
                                End If
                            End If
                            ' SDN needs the template flag and an existing SDN subscription for the
                            ' company.
                            If Not defTemplate.SDNManagementAllowed Then
                                HideMenuItem("pcc|vps|sdn,strSDN")
                            Else
                                ' SDN is checked at company level here, with 0 as the customer
                                ' argument. The customer menu passes the session CustomerId
                                ' instead.
                                If Not SDN.VerifyIfSDNSubscriptionExist(companyId, 0) Then
                                    ' This hide runs when VerifyIfSDNSubscriptionExist returns
                                    ' False for the company.
                                    HideMenuItem("pcc|vps|sdn,strSDN")
                                End If
                            End If
                        End If

                        'Microsoft RDS
                        If Not defTemplate.RDSManageAllowed Then
                            ' The rds entries follow RDSManageAllowed.
                            HideMenuItem("rds|hosting,RDSHosting")
                            HideMenuItem("rcc|packages|rdsplan,RDSHosting")
                            HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
                        End If

                        If Not defTemplate.WorkfolderHostingManageAllowed Then
                            ' Work folders follow the template, with the usage report tied to
                            ' ShowWFReports.
                            HideMenuItem("workfolder|hosting,Workfolder")
                            HideMenuItem("rcc|packages|workfolderplan,Workfolder")
                            HideMenuItem("pcc|workfolders|providers,Workfolder")
                        Else
                            If Not defTemplate.ShowWFReports Then
                                HideMenuItem("rcc|workfolders|usagereport,MD201")
                            End If
                        End If

                        'GarvaVanCommunication
                        If Not defTemplate.SIPManageAllowed Then
                            ' The SIP entries follow SIPManageAllowed. AllowVoiceManagement below
                            ' can hide the same entries.
                            HideMenuItem("voice|hosting,GarvaVanCommunication")
                            HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
                        End If

                        'O365 Hiding Groupactions for EndClient button.
                        If Not defTemplate.AllowO365Management Then
                            ' Without O365 management, six entries go. With it, group jobs and
                            ' reports are checked separately.
                            HideMenuItem("rcc|o365|o365groupactions,strCSPGroupJobs")
                            HideMenuItem("rcc|o365|o365groupactions,String7772")
                            HideMenuItem("office|365,O365Menu")
                            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
                            HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
                            HideMenuItem("pcc|import|Microsoft CSP")
                        Else
                            If Not defTemplate.AllowToManageO365GroupJobs Then
                                HideMenuItem("rcc|o365|o365groupactions,strCSPGroupJobs")
                                HideMenuItem("rcc|o365|o365groupactions,String7772")
                            End If
                            If Not defTemplate.ShowCSPReports Then
                                HideMenuItem("rcc|o365|o365usagereport,MD201")
                                HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
                                HideMenuItem("rcc|o365|LicenseUsageReport,LicenseUsageReport")
                                HideMenuItem("rcc|o365|PriceReport,strPriceReport")
                            End If
                        End If
                        ' The hosting usage reports follow ShowWebHostingReports, and the web
                        ' hosting block below tests the same flag again.
                        If Not defTemplate.ShowWebHostingReports Then
                            HideMenuItem("rcc|hostmatic|usagereport,MD201")
                            HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
                        End If

                        ' Service subscription follows ClientCanBuyServicesinCCC.
                        If Not defTemplate.ClientCanBuyServicesinCCC Then
                            HideMenuItem("rcc|clients|servicesubscription,M0006")
                        End If

                        'Microsoft Lync
                        If Not defTemplate.AllowLyncManage Then
                            ' Without Lync management, four entries go. With it, each report
                            ' follows its own flag.
                            HideMenuItem("ocs|hosting,String427")
                            HideMenuItem("rcc|packages|ocsproductlisting,M0901")
                            HideMenuItem("pcc|import|Skype4B,M0901")
                            HideMenuItem("pcc|system|ocsprovider,DEV10011")
                        Else
                            If Not defTemplate.LyncShowCallReport Then
                                HideMenuItem("rcc|ocs|calldatareport,Lync295")
                            End If
                            If Not defTemplate.LyncShowConfCallReport Then
                                HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
                            End If

                            ' ShowSkype4BReports off hides all four reports, even those the two
                            ' flags above left visible.
                            If Not defTemplate.ShowSkype4BReports Then
                                HideMenuItem("rcc|ocs|calldatareport,Lync295")
                                HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
                                HideMenuItem("rcc|ocs|lyncusagereport,MD201")
                                HideMenuItem("pcc|ocs|lyncsplareport,MD200")
                            End If
                        End If

                        'Voice
                        If Not defTemplate.AllowVoiceManagement Then
                            ' Voice off hides the hosting and plan entries. With voice on, each
                            ' sub-page follows its own flag.
                            HideMenuItem("voice|hosting,GarvaVanCommunication")
                            HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
                        Else
                            If Not defTemplate.ShowTrunks Then
                                HideMenuItem("rcc|voice|subscribers,Subscribers")
                            End If
                            If Not defTemplate.ShowPhoneNumber Then
                                HideMenuItem("rcc|voice|phonenumbers,PhoneNumbers")
                            End If
                            If Not defTemplate.ShowCallRecords Then
                                HideMenuItem("rcc|voice|callrecords,strCallRecords")
                            End If
                            If Not defTemplate.ShowVoiceReports Then
                                HideMenuItem("rcc|voice|report,strReport")
                            End If

                        End If

                        'Exchange DL manager
                        If Not defTemplate.ExchDLManagement Then
                            ' The DL manager follows ExchDLManagement.
                            HideMenuItem("rcc|exchange|distributionlistmanager,DistributionListManager")
                        End If

                        'Hide Misc Hosting Accounts
                        If Not defTemplate.AllowManageMiscProds Then
                            ' The misc and dedicated product entries follow their template flags.
                            HideMenuItem("rcc|packages|nhproductListing,M0126")
                        End If

                        'Hide Dedicated / Colo Products
                        If Not defTemplate.AllowManageDedicatedProds Then
                            HideMenuItem("rcc|network|servicedirector|dhosting,GN00008046")
                        End If

                        'Hide Domain Related Products
                        If Not defTemplate.AllowManageDomainNameProds Then
                            ' Without domain product management, five domain entries go, including
                            ' verification and the TLD listing.
                            HideMenuItem("client|domainAccounts,String345")
                            HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                            HideMenuItem("rcc|domain|usagereport,MD201")
                            HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")
                            HideMenuItem("rcc|packages|tldlisting,GN0000018")
                        End If

                        'Hide Web hosting Related Products
                        If Not defTemplate.AllowWebHostingManage AndAlso Not defTemplate.DigiCertSSLManageAllowed AndAlso Not defTemplate.AllowManageDedicatedProds Then

                            ' The products listing needs at least one of web hosting, certificate
                            ' or dedicated management to be allowed.
                            HideMenuItem("rcc|packages|productlisting,M0056")

                        End If

                        'Hide SSL Related Products
                        If Not defTemplate.DigiCertSSLManageAllowed Then
                            ' All three certificate entries follow DigiCertSSLManageAllowed.
                            HideMenuItem("rcc|digicert|accounts,SSLAccounts")
                            HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
                            HideMenuItem("rcc|packages|certlisting,SectigoSSL")
                        End If

                        If Not defTemplate.AllowWebHostingManage Then
                            ' Without web hosting management, every hosting server and account
                            ' entry listed here goes.
                            HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
                            HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                            HideMenuItem("rcc|clients|parkingpage,M0123")
                            HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
                            HideMenuItem("pcc|system|hostingcp,M0072")
                            HideMenuItem("pcc|system|databaseserver,SPT002274")
                            HideMenuItem("pcc|system|mailserver,GN0001116")
                            HideMenuItem("pcc|system|ftpserver,GN0001118")
                            HideMenuItem("pcc|system|webserver,M0116")
                            HideMenuItem("pcc|system|dnsserver,M0117")
                            HideMenuItem("pcc|system|statsserver,M0118")
                            HideMenuItem("web|hosting|servers,GN000126")
                            HideMenuItem("db|hosting|servers,GN0000012")
                            HideMenuItem("pcc|import|PleskImport,Plesk")
                            If Not modInfo.IsDNSProviderEnabled Then
                                HideMenuItem("web|hosting|servers,GN000126")
                                HideMenuItem("db|hosting|servers,GN0000012")
                            End If
                            If Not modInfo.IsDedicatedHostingEnabled Then
                                If Not modInfo.IsSSLEnabled Then
                                    HideMenuItem("rcc|packages|productlisting,M0056")
                                End If
                            End If

                        Else
                            ' With web hosting allowed, the two account entries still need
                            ' WebAccountsManageAllowed.
                            If Not defTemplate.WebAccountsManageAllowed Then

                                HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
                                HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                            End If
                            If Not defTemplate.ShowWebHostingReports Then
                                HideMenuItem("rcc|hostmatic|usagereport,MD201")
                                HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
                            End If
                        End If
                    End If

                Catch
                End Try
                ' These two go for every non-provider staff session, outside the Try, so they run
                ' even when a template check threw.
                HideMenuItem("pcc|system|cspdistributors,CSPDistributors")
                HideMenuItem("rcc|helpdesk|KB Settings,KBSettings")

            End If

            ' Advanced billing replaces the classic billing entries. The "dt=10" documents entry
            ' is shown only with advanced billing and the company's ShowInvoicesWithoutPayment
            ' flag.
            If modInfo.IsAdvancedBillingEnabled Then
                ' Advanced billing hides the classic commission and billing entries for every
                ' staff session.
                HideMenuItem("pcc|reseller|resellercommissionlist,USM0101")
                HideMenuItem("pcc|reseller|newcommissiontransaction,USM0110")
                HideMenuItem("billing|manager,DGN1110507")
                HideMenuItem("Commission|Detail,USM0104")
                HideMenuItem("billing|information,DGN1110507")
                ' The documents "dt=10" entry needs advanced billing and the logged-in company's
                ' ShowInvoicesWithoutPayment flag.
                If (Not Convert.ToBoolean(CusomerAccTemplate("ShowInvoicesWithoutPayment"))) Then
                    HideMenuItem("rcc|billing|documents|dt=10,GN0000683")
                End If
            Else
                ' Without advanced billing, the "dt=10" entry is always hidden.
                HideMenuItem("rcc|billing|documents|dt=10,GN0000683")
            End If

            If Not modInfo.IsCaldavikCustomPagesEnabled Then
                ' The two custom billing pages follow their module flag.
                HideMenuItem("rcc|billing|OrdersQueue,AB0001")
                HideMenuItem("rcc|billing|BillingSummary,AB0002")
            End If

            If Not modInfo.IsSSLEnabled Then

                ' Repeats the SSL hides for the case where the earlier checks were skipped by an
                ' exception.
                HideMenuItem("rcc|digicert|accounts,SSLAccounts")
                HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
                HideMenuItem("rcc|packages|certlisting,SectigoSSL")
            End If
            If Helper.IsSubReseller Then
                ' Sub-resellers lose the helpdesk department and general settings entries.
                HideMenuItem("rcc|helpdesk|departmentlisting,DGN1110468")
                HideMenuItem("rcc|helpdesk|Generalsettings,M0027")
            End If
            If ModuleInfo.AreAllModulesDisabled() Then
                ' With every module off, the plug-in, subscription and service director entries
                ' go.
                HideMenuItem("modules|plug-ins,M0071")
                HideMenuItem("rcc|clients|servicesubscription,M0006")
                HideMenuItem("rcc|clients|subscriptions,M0005")
                HideMenuItem("service|director,DGN1110511")
                HideMenuItem("service|director,DGN1110511")
            End If
            ' A read-only role loses the entries that change subscriptions or payments.
            If HttpContext.Current.Session("ReadOnlyRole") = True Then
                ' A read-only role loses the three entries that change subscriptions or payments.
                HideMenuItem("rcc|clients|subscriptions,M0005")
                HideMenuItem("rcc|billing|creditadj,SM100019")
                HideMenuItem("rcc|billing|registerpayment,M0018")
            End If
        Else
            ' ############ Customer Login CCC Start ################
            Dim cId As String = HttpContext.Current.Session("CustomerId")
            ' A value other than "0" marks a contact of the customer, who does not see the contact
            ' and mailing-list entries.
            Dim isContact As String = HttpContext.Current.Session("IsContactOfCustomer")
            'Hiding Providers Modules to Sub-Reseller for Customers
            Dim moduleInfoCust As ModuleInfo = Helper.GetModuleInfoForEndCustomer(companyId, cId)
            Dim isExpExpired As Boolean = IIf(HttpContext.Current.Session("ExExp") IsNot Nothing AndAlso HttpContext.Current.Session("ExExp") = True, True, False)
            Dim isExpired As Boolean = IIf(HttpContext.Current.Session("Exp") = True, True, False)
            Dim isBlocked As Boolean = IIf(HttpContext.Current.Session("Blocked") = True, True, False)
            ' The customer branch reads the module flags for the end customer, not for the
            ' company.
            If Not moduleInfoCust.IsOffice365Enabled Then
                HideMenuItem("office|365,O365Menu")
            End If
            Dim IsEmailEnabled As Boolean = False
            Dim rowSettings As SqlClient.SqlDataReader = Nothing
            ' Settings of the logged-in company. Only MailChimpEnabled is read, and the reader is
            ' closed right after.
            rowSettings = MailChimp.GetMailChimpSetting(companyId)
            rowSettings.Read()
            IsEmailEnabled = rowSettings("MailChimpEnabled")
            rowSettings.Close()
            ' Without the setting on, the mailing lists entry goes.
            If Not IsEmailEnabled Then
                HideMenuItem("rcc|clients|MailingLists,MailingLists")
            End If
            ' The change password entry goes when the module is on and the customer has a WHMCS
            ' user id configured.
            If moduleInfoCust.IsWHMCSEnabled AndAlso Clients.HasWHMCSUserIdConfigured(cId) Then
                HideMenuItem("client|changepass,M0087")
            End If

            If Not moduleInfoCust.IsVPSEnabled OrElse Utility.OnlineDemoMode() Then
                ' VPS off or demo mode hides the hosting, usage report and SDN entries.
                HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                HideMenuItem("vps|hosting,DB0001")

                HideMenuItem("rcc|vps|vpsusagereport,MD201")

                HideMenuItem("pcc|vps|sdn,strSDN")
            Else
                ' Session("MdlInfo") is read by position. In this method 5 is VPS, 4 is Lync, 3 is
                ' CRM, 2 is SharePoint and 0 is Exchange. A "0" there hides the module's entry
                ' even when the module is enabled.
                If HttpContext.Current.Session("MdlInfo")(5) = "0" Then
                    ' Position 5 of MdlInfo being "0" hides the VPS entries even with the module
                    ' enabled.
                    HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                    HideMenuItem("vps|hosting,DB0001")
                    HideMenuItem("rcc|vps|vpsusagereport,MD201")

                    HideMenuItem("pcc|vps|SDN,strSDN")

                Else
                    ' With VPS available, SDN follows its module flag.
                    If Not moduleInfoCust.IsSDNEnabled Then
                        HideMenuItem("pcc|vps|SDN,strSDN")
                    End If
                End If
            End If

            If Not moduleInfoCust.IsLyncEnabled OrElse Utility.OnlineDemoMode() Then
                ' The OCS hosting entry follows the module flag, demo mode and MdlInfo position 4.
                HideMenuItem("ocs|hosting,String427")
            Else
                If HttpContext.Current.Session("MdlInfo")(4) = "0" Then
                    HideMenuItem("ocs|hosting,String427")
                End If
            End If

            If Not moduleInfoCust.IsCRMEnabled OrElse Utility.OnlineDemoMode() Then
                ' The CRM hosting entry follows the module flag, demo mode and MdlInfo position 3.
                HideMenuItem("client|crm|hosting,M0129")
            Else
                If HttpContext.Current.Session("MdlInfo")(3) = "0" Then
                    HideMenuItem("client|crm|hosting,M0129")
                End If
            End If

            If Not moduleInfoCust.IsSharePointEnabled OrElse Utility.OnlineDemoMode() Then
                ' The SharePoint hosting entry follows the module flag, demo mode and MdlInfo
                ' position 2.
                HideMenuItem("client|sharepoint|hosting,String145")
            Else
                If HttpContext.Current.Session("MdlInfo")(2) = "0" Then
                    HideMenuItem("client|sharepoint|hosting,String145")
                End If
            End If

            If Not moduleInfoCust.IsExchangeEnabled OrElse Utility.OnlineDemoMode() Then
                ' The Exchange hosting entry follows the module flag, demo mode and MdlInfo
                ' position 0.
                HideMenuItem("client|exchange|hosting,GN0002000")
            Else
                If HttpContext.Current.Session("MdlInfo")(0) = "0" Then
                    HideMenuItem("client|exchange|hosting,GN0002000")
                End If
            End If
            ' Hidden for every customer session.
            HideMenuItem("client|rhosting,M0043")
            ' Without web hosting, both server entries and the client hosting entry go.
            If Not moduleInfoCust.IsWebHostingEnabled Then
                HideMenuItem("web|hosting|servers,GN000126")
                HideMenuItem("db|hosting|servers,GN0000012")
                HideMenuItem("client|shosting,DEV10041")
            End If
            If Not moduleInfoCust.IsActiveDirectoryEnabled Then
                ' Both AD entries follow the end customer's module flag.
                HideMenuItem("active|directory,M0104")
                HideMenuItem("rcc|packages|adplanlisting,M0104")
            End If

            If Not moduleInfoCust.IsDomainRegistrationEnabled Then
                ' Without registration, the domain accounts and the usage report go.
                HideMenuItem("client|domainaccounts,String345")

                HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                HideMenuItem("rcc|domain|usagereport,MD201")

            End If
            If Not moduleInfoCust.IsLyncEnabled Then
                ' The client OCS accounts entry follows the Lync flag.
                HideMenuItem("client|ocsaccounts,DEV10041")
            End If
            ' Or evaluates both sides. Either billing off or ShowBillingToCustomer False hides
            ' billing and pricing.
            If Not moduleInfoCust.IsBillingEnabled Or Not defTemplate.ShowBillingToCustomer Then
                HideMenuItem("billing|information,DGN1110507")
                HideMenuItem("rcc|o365|PriceReport,strPriceReport")
                HideMenuItem("rcc|o365|OffersPrice,CSPOffersPrice")
            End If
            If Not moduleInfoCust.IsHelpDeskEnabled Then
                ' The client helpdesk entry follows the module flag here, and the settings and
                ' template checks below.
                HideMenuItem("client|help|Desk,SM400000")
            End If
            If Not moduleInfoCust.IsDNSProviderEnabled Then
                ' Both DNS entries follow the DNS provider flag.
                HideMenuItem("dns|manager,M0121")
                HideMenuItem("pcc|system|dnsserver,M0117")
            End If

            If (Not moduleInfoCust.IsWorkFolderEnabled) Then
                ' All three work folder entries follow the module flag.
                HideMenuItem("workfolder|hosting,Workfolder")
                HideMenuItem("rcc|packages|workfolderplan,Workfolder")
                HideMenuItem("pcc|workfolders|providers,Workfolder")
            End If

            If Not moduleInfoCust.IsRDSEnabled Then
                ' All three rds entries follow the module flag.
                HideMenuItem("rds|hosting,RDSHosting")
                HideMenuItem("rcc|packages|rdsplan,RDSHosting")
                HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
            End If

            If Not moduleInfoCust.IsSIPHostingEnabled Then
                ' Both voice entries follow the SIP hosting flag.
                HideMenuItem("voice|hosting,GarvaVanCommunication")
                HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
            End If

            If Not moduleInfoCust.IsHostedVoiceEnabled Then
                ' Both hosted voice entries follow their module flag.
                HideMenuItem("hostedvoice|hosting,strHostedVoice")
                HideMenuItem("rcc|hostedvoice|plan,strHostedVoice")
            End If

            ' Unlike the staff branch, which reads company "1", this reads the helpdesk settings
            ' of the logged-in company.
            sqlDtr = HelpDesk.SP_EM_TicGet_HB_tblTicketGeneralSettings(companyId)
            sqlDtr.Read()
            If (sqlDtr("HideClient") = True) Then
                HideMenuItem("client|help|Desk,SM400000")
            End If
            sqlDtr.Close()

            ' BillingOn of the logged-in company decides the account information entry.
            If (CusomerAccTemplate("BillingOn") = False) Then
                HideMenuItem("account|information,String419")
            End If
            ' HideCreditCardsUI hides the pay profiles entry on the customer panel.
            If (CusomerAccTemplate("HideCreditCardsUI") = True) Then
                HideMenuItem("client|payprofiles,GN00001540")
            End If
            ' isContact is a String. A missing session value compares as "", which differs from
            ' "0", so a missing value counts as a contact and hides both entries.
            If isContact <> "0" Then
                HideMenuItem("client|contact,M0085")
                HideMenuItem("rcc|clients|MailingLists,MailingLists")
            End If


            '' Hide AccessTemplate Links
            Try
                If defTemplate IsNot Nothing Then
                    ' From here the customer template applies much the same rules as the staff
                    ' template block, using client identifiers where they differ.
                    If defTemplate.ShowAuditLogs = False Then
                        HideMenuItem("rcc|system|auditlog,Dev5000")
                    End If
                    If Not defTemplate.RecoveryManagementAllowed Then
                        HideMenuItem("pcc|vas|recovery,Recovery")
                    End If

                    If Not defTemplate.ManageRecycleBin Then
                        HideMenuItem("rcc|vas|recyclebin,RecycleBin")
                    End If
                    If Not defTemplate.AllowGeneralSection Then
                        HideMenuItem("general,GN00001466")
                    End If

                    'Hide Domain Related Products
                    If Not defTemplate.DomainNameManageAllowed Then
                        HideMenuItem("client|domainAccounts,String345")
                        HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                        HideMenuItem("rcc|domain|usagereport,MD201")

                    End If
                    If Not defTemplate.ShowHelpdeskToCustomer Then
                        HideMenuItem("client|help|Desk,SM400000")
                    End If

                    ' Domain verification needs the provider flag and at least one of the two
                    ' template permissions, as on the staff side.
                    If Not isDomainVerifyEnabled OrElse Not (defTemplate.ManageVerifiedDomain OrElse defTemplate.ManagePendingVerificationDomain) Then
                        HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")
                    End If
                    If Not moduleInfoCust.IsDomainRegistrationEnabled AndAlso Not defTemplate.DomainNameManageAllowed Then
                        HideMenuItem("domain|names,String345")
                    End If

                    'Active Directory
                    If Not defTemplate.ADManage Then
                        ' Without AD management only the main AD entry goes; the plan listing is
                        ' left to the module check above.
                        HideMenuItem("active|directory,M0104")

                    Else
                        If Not defTemplate.ShowADReports Then
                            HideMenuItem("pcc|dc|adsyncusagereport,USM0183")
                            HideMenuItem("pcc|dc|adhostingusagereport,MD201")
                        End If

                    End If

                    ' Exchange
                    If Not defTemplate.ExchManagement Then
                        ' Without Exchange management, the client hosting entry goes.
                        HideMenuItem("client|exchange|hosting,GN0002000")
                    Else ' If Exchange Enabled
                        If Not defTemplate.AllowAuditing AndAlso Not defTemplate.ExchangeRBACManageAllowed AndAlso Not defTemplate.ShowExchReports AndAlso Not defTemplate.MailFlowMoniteringAllowed Then
                            Dim exchangeItem As MenuItem = FindItem("client|exchange|hosting, GN0002000")
                            exchangeItem.ItemUrl = "javascript: Void(0)"
                        End If
                        ' Only ShowExchReports is checked here; the three report-view flags used
                        ' on the staff side are not.
                        If Not defTemplate.ShowExchReports Then
                            HideMenuItem("rcc|exchange|exchangeUsagereport,MD201")
                        End If
                        If Not defTemplate.ManageExchMailboxDevices Then

                            HideMenuItem("rcc|exchange|mailboxdevices,MailboxDevices")
                        End If

                    End If

                    If Not defTemplate.AllowCRMManagement Then
                        ' Without CRM management, the client CRM hosting entry goes.
                        HideMenuItem("client|crm|hosting,M0129")
                    Else
                        If Not defTemplate.ShowCRMReports Then
                            HideMenuItem("pcc|crm|crmsplareport,MD200")
                            HideMenuItem("rcc|crm|crmusagereport,MD201")
                        End If

                    End If

                    'Microsoft SharePoint
                    If Not defTemplate.AllowSPManagement Then
                        ' Without SharePoint management, the client SharePoint hosting entry goes.
                        HideMenuItem("client|sharepoint|hosting,String145")
                    Else
                        If Not defTemplate.ShowSharePointReports Then
                            HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
                            HideMenuItem("rcc|sharepoint|spusagereport,MD201")
                        End If
                    End If

                    If Not defTemplate.AllowVPSManagement Then
                        ' Without VPS management, the hosting, accounts and SDN entries go.
                        HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                        HideMenuItem("vps|hosting,DB0001")
                        HideMenuItem("client|vpsaccounts,VPS003")
                        HideMenuItem("pcc|vps|sdn,strSDN")
                    Else
                        If Not defTemplate.ShowVPSReports Then
                            HideMenuItem("rcc|vps|vpsusagereport,MD201")
                        End If
                        If Not defTemplate.SDNManagementAllowed Then
                            HideMenuItem("pcc|vps|sdn,strSDN")
                        Else
                            ' SDN is checked against the session CustomerId, while the staff side
                            ' passes 0.
                            If Not SDN.VerifyIfSDNSubscriptionExist(companyId, HttpContext.Current.Session("CustomerId")) Then
                                HideMenuItem("pcc|vps|sdn,strSDN")
                            End If
                        End If
                    End If

                    If Not defTemplate.AllowO365Management Then
                        ' Without O365 management, the menu and group action entries go.
                        HideMenuItem("office|365,O365Menu")
                        HideMenuItem("rcc|o365|o365groupactions,strCSPGroupJobs")
                        HideMenuItem("rcc|o365|o365groupactions,String7772")
                    Else
                        If Not defTemplate.AllowToManageO365GroupJobs Then
                            HideMenuItem("rcc|o365|o365groupactions,strCSPGroupJobs")
                            HideMenuItem("rcc|o365|o365groupactions,String7772")
                        End If
                        If Not defTemplate.ShowCSPReports Then
                            HideMenuItem("rcc|o365|o365usagereport,MD201")
                            HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
                            HideMenuItem("rcc|o365|LicenseUsageReport,LicenseUsageReport")
                            HideMenuItem("rcc|o365|PriceReport,strPriceReport")

                        End If
                    End If
                    'Microsoft RDS
                    If Not defTemplate.RDSManageAllowed Then
                        ' The rds entries follow RDSManageAllowed.
                        HideMenuItem("rds|hosting,RDSHosting")
                        HideMenuItem("rcc|packages|rdsplan,RDSHosting")
                        HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
                    End If

                    If Not defTemplate.WorkfolderHostingManageAllowed Then
                        ' Only the hosting entry goes on the customer side; the usage report
                        ' follows ShowWFReports.
                        HideMenuItem("workfolder|hosting,Workfolder")
                    Else
                        If Not defTemplate.ShowWFReports Then
                            HideMenuItem("rcc|workfolders|usagereport,MD201")
                        End If

                    End If

                    'GarvaVanCommunication
                    If Not defTemplate.SIPManageAllowed Then
                        HideMenuItem("voice|hosting,GarvaVanCommunication")
                    End If

                    'Microsoft Lync
                    If Not defTemplate.AllowLyncManage Then
                        ' Lync reports use client identifiers for the call and conference reports,
                        ' alongside the staff identifiers below.
                        HideMenuItem("ocs|hosting,String427")
                    Else
                        If Not defTemplate.LyncShowCallReport Then
                            HideMenuItem("client|calldatareport,Lync295")
                        End If
                        If Not defTemplate.LyncShowConfCallReport Then
                            HideMenuItem("client|conferencecallreport,Lync296")
                        End If

                        If Not defTemplate.ShowSkype4BReports Then
                            HideMenuItem("rcc|ocs|calldatareport,Lync295")
                            HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
                            HideMenuItem("rcc|ocs|lyncusagereport,MD201")
                            HideMenuItem("pcc|ocs|lyncsplareport,MD200")
                        End If
                    End If

                    If Not defTemplate.AllowVPSManagement Then
                        HideMenuItem("vps|hosting,strVirtualMachinesHosting")
                        HideMenuItem("vps|hosting,DB0001")
                        HideMenuItem("client|vpsaccounts,VPS003")
                    Else
                        If Not defTemplate.ShowVPSReports Then
                            HideMenuItem("rcc|vps|vpsusagereport,MD201")
                        End If
                    End If

                    If Not defTemplate.AllowO365Management Then
                        HideMenuItem("office|365,O365Menu")
                    Else

                        If Not defTemplate.ShowCSPReports Then
                            HideMenuItem("rcc|o365|o365usagereport,MD201")
                            HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
                            HideMenuItem("rcc|o365|LicenseUsageReport,LicenseUsageReport")
                            HideMenuItem("rcc|o365|PriceReport,strPriceReport")

                        End If
                    End If


                    If Not defTemplate.ShowWebHostingReports Then
                        HideMenuItem("rcc|hostmatic|usagereport,MD201")
                        HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
                    End If

                    If Not defTemplate.AllowVoiceManagement Then
                        ' Voice off hides both voice entries. With voice on, each sub-page follows
                        ' its own flag.
                        HideMenuItem("voice|hosting,GarvaVanCommunication")
                        HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
                    Else
                        If Not defTemplate.ShowTrunks Then
                            HideMenuItem("rcc|voice|subscribers,Subscribers")
                        End If
                        If Not defTemplate.ShowPhoneNumber Then
                            HideMenuItem("rcc|voice|phonenumbers,PhoneNumbers")
                        End If
                        If Not defTemplate.ShowCallRecords Then
                            HideMenuItem("rcc|voice|callrecords,strCallRecords")
                        End If
                        If Not defTemplate.ShowVoiceReports Then

                            HideMenuItem("rcc|voice|report,strReport")
                        End If

                    End If

                    'Hide Web hosting Related Products
                    If Not defTemplate.AllowWebHostingManage Then

                        ' Without web hosting management, the server and account entries go. With
                        ' it, accounts and reports follow their own flags.
                        HideMenuItem("web|hosting|servers,GN000126")
                        HideMenuItem("db|hosting|servers,GN0000012")
                        HideMenuItem("client|shosting,DEV10041")
                        HideMenuItem("rcc|network|servicedirector|shosting,DEV10041")
                        HideMenuItem("rcc|network|servicedirector|dbhosting,DEV10041")
                    Else
                        If Not defTemplate.WebAccountsManageAllowed Then

                            HideMenuItem("rcc|network|servicedirector|shosting,DEV10041")
                            HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
                        End If
                        If Not defTemplate.ShowWebHostingReports Then
                            HideMenuItem("rcc|hostmatic|usagereport,MD201")
                            HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
                        End If
                    End If

                    'Hide SSL Related Products
                    If Not defTemplate.DigiCertSSLManageAllowed Then
                        ' All three certificate entries follow DigiCertSSLManageAllowed.
                        HideMenuItem("rcc|digicert|accounts,SSLAccounts")
                        HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
                        HideMenuItem("rcc|packages|certlisting,SectigoSSL")


                    End If


                    'Hide Domain Related Products
                    If Not defTemplate.AllowManageDomainNameProds Then
                        ' Without domain product management, four domain entries go, verification
                        ' included.
                        HideMenuItem("client|domainAccounts,String345")
                        HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
                        HideMenuItem("rcc|domain|usagereport,MD201")
                        HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")

                    End If
                End If

            Catch
            End Try

            'Show/Hide Menus for AdvBilling Operations 


            If moduleInfoCust.IsAdvancedBillingEnabled Then

                ' Advanced billing hides the classic billing information entry for customers.
                HideMenuItem("billing|information,DGN1110507")
            End If

            If Not moduleInfoCust.IsSSLEnabled Then
                ' All three certificate entries follow the SSL flag.
                HideMenuItem("rcc|digicert|accounts,SSLAccounts")
                HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
                HideMenuItem("rcc|packages|certlisting,SectigoSSL")

            End If

            ' ############ Customer Login CCC End ################
        End If

        ' For sub-resellers and non-providers these parent entries keep showing, but ItemUrl
        ' becomes a display string instead of a page path.
        If Helper.IsSubReseller OrElse Not Helper.IsLoggedInAsProvider Then
            ' The entry stays, but its ItemUrl becomes the resource text, so it no longer points
            ' to a page.
            Dim vpsLinks = FindItem("vps|hosting,strVirtualMachinesHosting")
            If vpsLinks IsNot Nothing Then
                vpsLinks.ItemUrl = Resources.Content.strVirtualMachinesHosting
            End If
            ' The second VPS identifier gets the fixed text "VPS Hosting".
            vpsLinks = FindItem("vps|hosting,DB0001")
            If vpsLinks IsNot Nothing Then
                vpsLinks.ItemUrl = "VPS Hosting"
            End If

            If (Helper.IsSubReseller) Then
                ' Only sub-resellers have the Exchange hosting URL replaced.
                vpsLinks = FindItem("exchange|hosting,GN0002000")
                If vpsLinks IsNot Nothing Then
                    vpsLinks.ItemUrl = "Exchange Hosting"
                End If
            End If
        End If

        Try
            ' Checked for every session. CusomerAccTemplate is the row of the logged-in company.
            If (CusomerAccTemplate("HideCreditCardsUI") = True) Then
                HideMenuItem("rcc|billing|CreditCards,M0016")
            End If

            ' SEPA direct debit ("IR=0") depends on the logged-in company. The reseller's "IR=1"
            ' entry depends on whether company "1" has SEPA enabled.
            If Not SystemSettings.IsSEPAEnabledForCompany(companyId) Then
                ' SEPA direct debit follows the logged-in company's SEPA setting.
                HideMenuItem("rcc|billing|SEPA|IR=0,SEPA")
            End If

            ' Resellers lose the "IR=1" entry when company "1" has SEPA off.
            If Helper.IsLoggedInAsReseller AndAlso Not SystemSettings.IsSEPAEnabledForCompany("1") Then
                HideMenuItem("rcc|billing|SEPA|IR=1,SEPA")
            End If

        Catch ex As Exception

        End Try
        ' Staff sessions of company "1" keep PST exports whatever the template says.
        If Not _IsClientMenu Then

            If companyId <> "1" Then
                Try

                    If defTemplate IsNot Nothing Then
                        ' PST exports are hidden only when both export and import are disallowed.
                        If Not defTemplate.AllowPSTExport And Not defTemplate.AllowPSTImport Then
                            ' PST exports go when both export and import are disallowed in the
                            ' template.
                            HideMenuItem("rcc|exchange|pstexports,PSTExports")
                        End If
                    End If
                Catch
                End Try
            End If
        Else
            ' The customer branch applies the same rule without a company test or a Try.
            If Not defTemplate.AllowPSTExport And Not defTemplate.AllowPSTImport Then
                HideMenuItem("rcc|exchange|pstexports,PSTExports")
            End If

        End If

        ' A missing session value converts to False, so Sectigo is hidden unless the flag is set.
        If Not Convert.ToBoolean(HttpContext.Current.Session("SectigoModule")) Then
            ' Applies to every session after both branches.
            HideMenuItem("rcc|packages|certlisting,SectigoSSL")
        End If

    End Sub

    ''' <summary>
    ''' Hides only the first match found across the top-level items. An identifier that is not in
    ''' the loaded file does nothing. That is why ids belonging to the other panel's menu file can
    ''' be hidden here without a check.
    ''' </summary>
    Protected Overridable Sub HideMenuItem(itemIdentifier As String)
        For Each m In _menuItems
            ' Each top-level item's own subtree is searched through GetItem.
            Dim item As MenuItem = m.GetItem(itemIdentifier)
            If item IsNot Nothing Then
                ' HideItem is applied to the item that was found.
                item.HideItem()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds database-defined entries under existing XML entries. Every error is swallowed, so one
    ''' bad row drops that row and all the rows after it.
    ''' </summary>
    Protected Sub AddCustomItemsToMenuFromDatabase()
        Try
            ' CompanyId decides, further down, which rows are added.
            Dim companyId As String = HttpContext.Current.Session("CompanyId")
            ' Passed to FindUrl and compared nowhere else in this method.
            Dim customerId As String = HttpContext.Current.Session("CustomerId")
            Dim dset As New DataSet()
            Dim custPage As New CustomPage()

            Dim isProviderReseller As String = ""

            ' The value is "0" for provider and reseller sessions and "1" for everyone else. CBool
            ' below turns these into False and True.
            If custPage.IsLoggedInAsProvider Or custPage.IsLoggedInAsReseller Then
                ' An integer assigned to a String gives "0" or "1", which CBool later turns into
                ' False or True.
                isProviderReseller = 0
            Else
                isProviderReseller = 1
            End If
            ' The rows arrive in dset, passed last, and are read below.
            SystemSettings.FindUrl(companyId, "", "", "", "", isProviderReseller, customerId, "1", dset)

            ' An empty first table skips the loop and adds nothing.
            If dset IsNot Nothing And dset.Tables.Count > 0 AndAlso dset.Tables.Item(0).Rows.Count > 0 Then

                For Each dr As DataRow In dset.Tables.Item(0).Rows

                    ' Read before the parent lookup. A DBNull here throws and ends the loop
                    ' through the outer Catch.
                    Dim showOnReseller As Boolean = dr("ShowOnReseller")
                    ' A DBNull parent gives "", which FindItem matches only if some item has an
                    ' empty identifier, so such rows are normally skipped.
                    Dim parentNodeId As String = If(Not dr("ParentNodeUniqueText").Equals(DBNull.Value), dr("ParentNodeUniqueText"), "")
                    ' Rows whose parent is not in the loaded menu file are skipped, so one table
                    ' can feed several menu files.
                    Dim parentMenuItem As MenuItem = FindItem(parentNodeId)
                    ' Rows are skipped when their parent entry is not in the loaded file.
                    If parentMenuItem IsNot Nothing Then
                        Dim mReseller As New MenuItem()
                        ' NodeTitle is the default text; the language lookup below replaces it
                        ' when it succeeds.
                        mReseller.ItemText = dr("NodeTitle")
                        ' NodeUniqueText becomes the identifier, so HideMenuItem and FindItem
                        ' reach database entries the same way as XML entries.
                        mReseller.ItemIdentifier = dr("NodeUniqueText")
                        ' The URL is taken as is. It is not resolved like an XML Value, and
                        ' selection by URL never sees these entries.
                        mReseller.ItemUrl = dr("NodeUrl")

                        ' Every database entry gets the "Select" action, unlike XML entries, which
                        ' take SelectAction from the file.
                        mReseller.ItemSelectAction = "Select"
                        mReseller.ItemParent = parentMenuItem

                        ' CompanyId is copied onto the item from the session.
                        mReseller.CompanyId = companyId
                        mReseller.IsCustomMenuItem = True
                        ' CBool on the column; a DBNull here ends the loop through the outer
                        ' Catch.
                        mReseller.ItemOpenInNewWindow = CBool(dr("OpenInNewWindow"))

                        ' A DBNull image becomes an empty string before the fallback test.
                        Dim nodeImageUrl As String = If(Not dr("NodeImageUrl").Equals(DBNull.Value), dr("NodeImageUrl").ToString(), "")
                        ' An empty or "#" image falls back to the theme icon, for example
                        ' "/App_Themes/silver/Images/icons/world_link.png" with the default theme.
                        ' Other paths lose a leading "~".
                        mReseller.ItemImagePath = IIf(String.IsNullOrEmpty(nodeImageUrl) Or nodeImageUrl = "#", "/App_Themes/" + Me.CurrentUITheme + "/Images/icons/world_link.png", nodeImageUrl.TrimStart("~"))

                        ' The provider gets every row. Resellers get only rows marked
                        ' ShowOnReseller. Properties set after this line still reach the added
                        ' item, because it is the same object.
                        If companyId = "1" Or (companyId <> "1" AndAlso showOnReseller) Then
                            ' The provider gets every row; other companies only rows with
                            ' ShowOnReseller True. Properties set after this line still reach the
                            ' added item, because it is the same object.
                            parentMenuItem.AddSubItem(mReseller)
                        End If

                        ' The column is optional. The test prevents a missing column from
                        ' throwing.
                        If dset.Tables.Item(0).Columns.Contains("cssClass") Then
                            mReseller.ItemIconClass = dr("cssClass")
                        End If

                        ' A fresh reader variable for each row, closed in Finally.
                        Dim dtrLan As SqlClient.SqlDataReader = Nothing
                        Try
                            ' The third "|" field of Session("Locale") is the language code. Any
                            ' failure in this lookup keeps NodeTitle as the text.
                            dtrLan = SystemSettings.GetLanguageByCode(HttpContext.Current.Session("Locale").ToString().Split("|")(2), HttpContext.Current.Session("CompanyId"))
                            dtrLan.Read()
                            ' LanguageId from the code given by the third "|" field of Locale, for
                            ' example "en" from "x|y|en".
                            Dim Id As String = dtrLan("LanguageId")
                            dtrLan.Close()
                            ' CBool("0") is False for provider and reseller sessions and
                            ' CBool("1") True for others, which selects the display text set.
                            dtrLan = SystemSettings.GetNodeDisplayText(dr("NodeId"), CBool(isProviderReseller), Id)
                            dtrLan.Read()
                            ' The localised text replaces NodeTitle only when both reads succeed.
                            mReseller.ItemText = dtrLan("DisplayText")
                            dtrLan.Close()
                        Catch
                        Finally
                            ' The reader is closed here when an error left it open.
                            If dtrLan IsNot Nothing AndAlso Not dtrLan.IsClosed Then
                                dtrLan.Close()
                            End If
                            dtrLan = Nothing
                        End Try

                    End If

                Next
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Stores the menu style in the session and in the "MachMenu" cookie for twelve months. It then
    ''' redirects back to the referring page's path with this request's query string. Without a
    ''' referrer, the exception path redirects to the current path instead.
    ''' </summary>
    Public Shared Sub SetMenuPreferences(selectedMenu As String)
        ' The session holds the choice for the rest of this session; the cookie carries it into
        ' later sessions.
        HttpContext.Current.Session("MachMenu") = selectedMenu
        ' Check cookie before adding it...
        If HttpContext.Current.Request.Cookies("MachMenu") IsNot Nothing Then
            ' The request cookie object is reused, so any other subkeys it carries are sent back
            ' with the response.
            Dim menuCookie = HttpContext.Current.Request.Cookies("MachMenu")
            ' The value is read back from the session, which was just set to selectedMenu.
            menuCookie("MachMenu") = CType(HttpContext.Current.Session("MachMenu"), String)
            HttpContext.Current.Response.Cookies.Set(menuCookie)
            ' The expiry is set after Set on the response cookie, which is the same object passed
            ' to Set.
            HttpContext.Current.Response.Cookies("MachMenu").Expires = DateTime.Now.AddMonths(12)
        Else
            Dim menuCookie = New HttpCookie("MachMenu")
            menuCookie("MachMenu") = CType(HttpContext.Current.Session("MachMenu"), String)
            ' A new cookie gets the same subkey and twelve-month expiry.
            menuCookie.Expires = DateTime.Now.AddMonths(12)
            HttpContext.Current.Response.Cookies.Set(menuCookie)
        End If
        Try
            HttpContext.Current.Response.Redirect(HttpContext.Current.Request.UrlReferrer.AbsolutePath & IIf(String.IsNullOrEmpty(HttpContext.Current.Request.QueryString.ToString()), "", "?" & HttpContext.Current.Request.QueryString.ToString))
        Catch ex As System.Threading.ThreadAbortException
            ' Response.Redirect ends the request by throwing ThreadAbortException. It is rethrown
            ' so the fallback below is not run.
            Throw
        Catch ex As Exception
            ' Reached when UrlReferrer is Nothing or the first redirect fails. It then redirects
            ' to this request's own path.
            HttpContext.Current.Response.Redirect(HttpContext.Current.Request.Url.AbsolutePath & IIf(String.IsNullOrEmpty(HttpContext.Current.Request.QueryString.ToString()), "", "?" & HttpContext.Current.Request.QueryString.ToString))

        End Try
    End Sub

    ''' <summary>
    ''' The session is checked first, then the cookie. Any failure, such as no cookies or a value
    ''' that is not a MenuTypes name, returns TreeMenu.
    ''' </summary>
    Public Shared Function GetMenuPreferences() As MenuTypes
        ' TreeMenu is returned whenever neither source gives a parsable value.
        Dim selectedMenuType As MenuTypes = MenuTypes.TreeMenu
        Try ' wrap in try catch in case cookies are disabled on the client's end
            If HttpContext.Current.Session("MachMenu") IsNot Nothing Then
                ' Enum.Parse is case-sensitive here. A numeric string such as "5" parses even when
                ' no MenuTypes member has that value.
                selectedMenuType = [Enum].Parse(GetType(MenuTypes), HttpContext.Current.Session("MachMenu").ToString())
            Else  ' try to read any saved menu preference from cookie
                If HttpContext.Current.Request.Cookies("MachMenu") IsNot Nothing Then
                    Dim prefsCookie As HttpCookie = HttpContext.Current.Request.Cookies("MachMenu")
                    ' The cookie value goes into the session before it is parsed. A bad value
                    ' therefore stays in the session, and later calls fail the parse and return
                    ' TreeMenu.
                    HttpContext.Current.Session("MachMenu") = CType(prefsCookie("MachMenu"), String)
                    ' The same parse as for the session value, so the same case and numeric rules
                    ' apply.
                    selectedMenuType = [Enum].Parse(GetType(MenuTypes), CType(prefsCookie("MachMenu"), String).ToString())
                End If
            End If
        Catch
        End Try
        ' Also returned after any exception was swallowed above.
        Return selectedMenuType
    End Function

    ''' <summary>
    ''' Hides entries by the staff member's permission list. Each test looks for ",N," in the list,
    ''' so it only works if the list starts and ends with a comma. For example ",1,20,202," matches
    ''' ",20," and ",202," as separate ids. The unwrapped "1,20,202" matches neither the first nor
    ''' the last id. Several ids are tested more than once. That does no harm, because a hide is
    ''' never undone here.
    ''' </summary>
    Private Sub AccessAllowed()

        ' The employee id used for the permission list and for the sub-reseller and super-admin
        ' checks.
        Dim emId As String = HttpContext.Current.Session("EmployeeId")
        ' A Nothing list makes the first Contains throw. The catch in BuildMenu then swallows it,
        ' and none of the hides in this method run.
        Dim allw As String = SystemSettings.AccessAllowedList(emId)

        Dim url As String = CurrentPageReferrer

        ' Each test below hides its entries when its id is missing from the list.
        If Not allw.Contains(",600,") Then 'VPS Billing Information Import/Export
            HideMenuItem("rcc|vps|vpsbillinginfoimportexport,VPSBillingInfoImportExport")
        End If
        ' Without id 202, the billing configuration group, including gateways, credit limits,
        ' order forms and pricing, goes.
        If Not allw.Contains(",202,") Then 'Billing-Change Billing config.

            HideMenuItem("billing|manager,DGN1110507")
            HideMenuItem("billing|information,DGN1110507")
            HideMenuItem("billing|configuration,M0062")
            HideMenuItem("rcc|system|paymentGateways,M0074")
            HideMenuItem("rcc|system|creditlimits,CreditLimits")
            HideMenuItem("rcc|system|orderformlist,M0077")
            HideMenuItem("rcc|billing|documents|dt=10,GN0000683")
            'Hiding offers and price in sub accounts
            HideMenuItem("rcc|o365|PriceReport,strPriceReport")
            HideMenuItem("rcc|o365|OffersPrice,CSPOffersPrice")
        End If
        ' Without id 1, all document entries go. For example, ",2,3," lacks ",1," and hides all
        ' five.
        If Not allw.Contains(",1,") Then
            HideMenuItem("rcc|billing|documents|dt=1,GN0000683")
            HideMenuItem("rcc|billing|documents|dt=2,GN0000684")
            HideMenuItem("rcc|billing|documents|dt=3,M0011")
            HideMenuItem("rcc|billing|documents|dt=4,GN0000686")
            HideMenuItem("rcc|billing|documents,SM100001")
        End If
        If Not allw.Contains(",2,") Then
            HideMenuItem("rcc|billing|statements,M0014")
        End If
        If Not allw.Contains(",558,") Then 'Manage Coupons
            HideMenuItem("rcc|billing|Coupons,Coupons")
        End If
        ' The SEPA "IR=0" entry goes if either 3 or 4 is missing.
        If Not allw.Contains(",3,") Then
            HideMenuItem("rcc|billing|payments,M0015")
            HideMenuItem("payments,M0015")
            HideMenuItem("rcc|billing|SEPA|IR=0,SEPA")
        End If
        If Not allw.Contains(",4,") Then
            HideMenuItem("payment|requests,GN00001398")
            HideMenuItem("rcc|billing|SEPA|IR=0,SEPA")
            HideMenuItem("rcc|billing|creditadj,SM100019")
        End If
        If Not allw.Contains(",5,") Then 'Billing Credit Card Detail
            HideMenuItem("rcc|billing|creditcards,M0016")
        End If

        If Not allw.Contains(",201,") Then 'DigiCert SSL
            HideMenuItem("rcc|digicert|accounts,SSLAccounts")
            HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
            HideMenuItem("rcc|packages|certlisting,SectigoSSL")
        End If

        If Not allw.Contains(",6,") Then
            HideMenuItem("rcc|billing|registerpayment,M0018")
        End If

        If Not allw.Contains(",7,") Then 'Billing Transaction Log
            HideMenuItem("rcc|billing|transactionlog,M0017")
        End If

        ' Each single id from here hides one client, helpdesk or product entry.
        If Not allw.Contains(",8,") Then 'Client List
            HideMenuItem("rcc|clients|clientslist,SM200001")
        End If

        If Not allw.Contains(",9,") Then 'Accounts List
            HideMenuItem("rcc|clients|subscriptions,M0005")
            'Hiding offers and price in sub accounts
            HideMenuItem("rcc|o365|PriceReport,strPriceReport")
        End If

        If Not allw.Contains(",10,") Then 'Client Can Buy Services in CCC
            HideMenuItem("rcc|clients|servicesubscription,M0006")
            HideMenuItem("rcc|billing|OrdersQueue,AB0001")
            HideMenuItem("rcc|billing|BillingSummary,AB0002")
        End If

        If Not allw.Contains(",11,") Then 'Support Ticket Queue Allowed
            HideMenuItem("rcc|helpdesk|adminUserListing,M0023")
        End If
        If Not allw.Contains(",12,") Then 'Support Departments Allowed
            HideMenuItem("rcc|helpdesk|departmentlisting,DGN1110468")

        End If
        If Not allw.Contains(",13,") Then 'Access General Helpdesk Settings
        End If
        If Not allw.Contains(",14,") Then 'Manage General Helpdesk Settings
            HideMenuItem("rcc|helpdesk|Generalsettings,M0027")
            HideMenuItem("rcc|helpdesk|general|settings,SM400028")
        End If
        If Not allw.Contains(",15,") Then 'Manage HelpDesk Priorities
            HideMenuItem("rcc|helpdesk|managepriorities,DGN1110471")
        End If
        If Not allw.Contains(",16,") Then 'Manage Statuses
            HideMenuItem("rcc|helpdesk|managestatuses,DGN1110472")
        End If
        If Not allw.Contains(",17,") Then 'Manage Block Settings
            HideMenuItem("rcc|helpdesk|blocksettings,M0031")
        End If
        If Not allw.Contains(",18,") Then 'Manage Email Parsing
            HideMenuItem("Email|parser,M0032")
        End If

        If Not allw.Contains(",19,") Then 'Manage Tlds
            HideMenuItem("rcc|packages|tldlisting,GN0000018")
        End If
        ' Id 20 is tested again further down for the shared products variants.
        If Not allw.Contains(",20,") Then 'Manage Host Products
            HideMenuItem("rcc|packages|productlisting,M0056")
        End If
        If Not allw.Contains(",21,") Then 'Manage Exchange Products
            HideMenuItem("rcc|packages|exproductlisting,String420")
        End If
        If Not allw.Contains(",22,") Then 'Manage data center 

            HideMenuItem("data|centers,M0036")
        End If
        If Not allw.Contains(",23,") Then 'Manage Dedicated Hosting Products
            HideMenuItem("rcc|network|servicedirector|dhosting,GN00008046")

        End If
        If Not allw.Contains(",24,") Then 'Manage HOSTING Product
            HideMenuItem("pcc|system|servergroups,M0095")
            HideMenuItem("pcc|system|dbservergroups,M0095")
        End If
        If Not allw.Contains(",25,") Then 'Manage webhosting Accounts By Service Director
            HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
            HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
        End If
        If Not allw.Contains(",26,") Then 'Manage Reseller Hosting Account
            HideMenuItem("pcc|network|serviceDirector|rhosting,M0043")
        End If
        If Not allw.Contains(",27,") Then 'Manage Exchange Accounts By Service Director
            HideMenuItem("exchange|hosting,GN0002000")
        End If
        If Not allw.Contains(",515,") Then 'Mailbox Manager
            HideMenuItem("rcc|exchange|mailboxmanager,MailboxManager")
        End If

        If Not allw.Contains(",598,") Then 'Mailbox Devices
            HideMenuItem("rcc|exchange|mailboxdevices,MailboxDevices")
        End If

        If Not allw.Contains(",145,") Then 'Distribution List Manager
            HideMenuItem("rcc|exchange|distributionlistmanager,DistributionListManager")
        End If

        If Not allw.Contains(",516,") Then 'Mailbox Migration
            HideMenuItem("rcc|exchange|mailboxmigration,MailboxMigration")
        End If

        ' Domain accounts and their usage report need both 29 and 565.
        If Not allw.Contains(",29,") OrElse Not allw.Contains(",565,") Then 'Manage Domain Accounts By Service Director
            ' Both ids are needed. For example, ",29," alone still hides the domain accounts.
            HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
            HideMenuItem("rcc|domain|usagereport,MD201")
        End If
        ' The whole domain names entry goes only when both 203 and 29 are missing.
        If Not allw.Contains(",203,") Then 'Manage Domain Verification
            ' Without 203, verification goes. Without both 203 and 29, the domain names entry also
            ' goes.
            HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")
            If Not allw.Contains(",29,") Then 'Manage Domain Accounts By Service Director
                HideMenuItem("domain|names,String345")
            End If

        End If

        If Not allw.Contains(",30,") Then 'Manage IP Addresses
            HideMenuItem("pcc|network|ipaddresses|ipaddress,GN0000186")
        End If
        If Not allw.Contains(",31,") Then 'Manage Queue
            HideMenuItem("rcc|network|servicedirector|servicequeue,M0049")
        End If
        If Not allw.Contains(",32,") Then 'Manage NetworkEye Servers
            HideMenuItem("pcc|network|networkeye|servermanagement,M0051")
        End If
        If Not allw.Contains(",33,") Then 'Manage NetworkEye Monitors
            HideMenuItem("pcc|network|networkeye|listmonitors,M0052")
            HideMenuItem("pcc|network|networkeye|monitoringactions,M0053")
        End If
        If Not allw.Contains(",34,") Then 'Manage NetworkEye Settings
        End If
        If Not allw.Contains(",35,") Then 'Manage Profile
            ' Id 35 hides the company settings entry.
            HideMenuItem("rcc|system|companysettings,M0061")
        End If
        If Not allw.Contains(",596,") Then 'Manage Access Control
            HideMenuItem("rcc|system|accesscontrol|AccessControl,AccessControl")
        End If
        If Not allw.Contains(",182,") Then 'Manage Logs Explorer
            HideMenuItem("pcc|system|logsexplorer,LogsExplorer")
        End If
        If Not allw.Contains(",36,") Then 'Manage Billing Configuration
            HideMenuItem("billing|configuration,M0062")
        End If
        If Not allw.Contains(",37,") Then 'Manage Emails Configurations
            HideMenuItem("emails|configurations,M0068")
        End If
        If Not allw.Contains(",38,") Then 'Manage Modules Plugin
            HideMenuItem("modules|plug-ins,M0071")
        End If
        If Not allw.Contains(",39,") Then 'Manage Order Form
            HideMenuItem("rcc|system|orderformlist,M0077")
        End If
        If Not allw.Contains(",40,") Then 'Manage System Users
            HideMenuItem("system|users,M0078")
        End If
        If Not allw.Contains(",41,") Then 'Manage License Information
            HideMenuItem("pcc|license|license,SM044")
        End If
        If Not allw.Contains(",42,") Then 'Manage Sub Resellers & Commissions
            HideMenuItem("pcc|reseller|list,M0004")
        End If
        If Not allw.Contains(",43,") Then 'Manage Miscellaneous Products
            HideMenuItem("rcc|packages|nhproductListing,M0126")

        End If
        If Not allw.Contains(",20,") Then 'Manage Host Products
            HideMenuItem("rcc|packages|productlisting,strProducts")
            HideMenuItem("rcc|packages|dbproductlisting,strProducts")
            HideMenuItem("rcc|packages|productlisting,M0056")
        End If
        If Not allw.Contains(",21,") Then 'Manage Exchange Products
            HideMenuItem("rcc|packages|exproductlisting,strProducts")
            HideMenuItem("rcc|packages|exproductlisting,String420")
        End If

        If Not allw.Contains(",45,") Then 'Manage SharePoint Products
            HideMenuItem("rcc|packages|spproductListing,strProducts")
            HideMenuItem("rcc|packages|spproductListing,L0072")
        End If
        If Not allw.Contains(",43,") Then 'Manage Miscellaneous Products
            HideMenuItem("rcc|packages|productlisting,strProducts")
            HideMenuItem("rcc|packages|dbproductlisting,strProducts")

        End If
        If Not allw.Contains(",44,") Then 'Manage CRM Products
            HideMenuItem("rcc|packages|crmproductListing,strProducts")
            HideMenuItem("rcc|packages|crmproductListing,String261")
        End If

        If Not allw.Contains(",46,") Then 'Manage OCS Products
            HideMenuItem("rcc|packages|ocsproductlisting,strProducts")
            HideMenuItem("rcc|packages|ocsproductlisting,M0901")

        End If
        If Not allw.Contains(",47,") Then 'Manage VPS Products
            HideMenuItem("rcc|packages|vps|productlisting,strProducts")
            HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
        End If
        If Not allw.Contains(",87,") Then 'O365
            HideMenuItem("rcc|o365|cspplanlisting,strProducts")
            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
            'Hiding offers and price in sub accounts
            HideMenuItem("rcc|o365|PriceReport,strPriceReport")
            HideMenuItem("rcc|o365|OffersPrice,CSPOffersPrice")
        End If

        If Not allw.Contains(",44,") Then 'Manage CRM Products
            HideMenuItem("rcc|packages|crmproductListing,String261")
        End If
        If Not allw.Contains(",45,") Then 'Manage SharePoint Products
            HideMenuItem("rcc|packages|spproductListing,L0072")
        End If
        If Not allw.Contains(",46,") Then 'Manage OCS Products
            HideMenuItem("rcc|packages|ocsproductlisting,M0901")

        End If
        If Not allw.Contains(",47,") Then 'Manage VPS Products
            HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
        End If
        If Not allw.Contains(",48,") Then 'Manage TLD's Name Servers
            HideMenuItem("rcc|network|domainregistration|nameservers,GN000172")
        End If
        If Not allw.Contains(",49,") Then 'Manage DC Org
            HideMenuItem("pcc|dc|domaincontroller,String288")

        End If
        If Not allw.Contains(",50,") Then 'Manage AD OU
            HideMenuItem("pcc|dc|listadorgs,MD203")

        End If
        If Not allw.Contains(",51,") Then 'Manage AD Users
            HideMenuItem("pcc|dc|listadusers,GN0000636")

        End If
        If Not allw.Contains(",52,") Then 'Manage LoadBalancing IPs
            HideMenuItem("pcc|system|loadbalancesetup,USM0068")

        End If
        If Not allw.Contains(",53,") Then 'Manage Parking Page
            HideMenuItem("rcc|clients|parkingpage,M0123")
        End If
        If Not allw.Contains(",54,") Then 'Manage DNS Template
            HideMenuItem("rcc|hostmatic|dnstemplate,M0122")
        End If
        If Not allw.Contains(",55,") Then 'Manage DNS Zones
            HideMenuItem("rcc|hostmatic|dnszones,L0084")
        End If
        If Not allw.Contains(",56,") Then 'Manage Exchange Servers
            HideMenuItem("pcc|exchange|exchangeservergroups,M0095")

        End If
        If Not allw.Contains(",57,") Then 'Manage Exchange DataBases
            HideMenuItem("pcc|exchange|exchdatabases,USM0053")

        End If
        If Not allw.Contains(",58,") Then 'Manage Exchange OD Mailbox Template
            HideMenuItem("rcc|exchange|mailboxtemplates,Ex101")
            HideMenuItem("rcc|exchange|mailbox126,Ex101")
        End If
        If Not allw.Contains(",59,") Then 'Manage Exchange Spam Filters
            HideMenuItem("rcc|exchange|spamfilters,Exch0005")
        End If
        If Not allw.Contains(",60,") Then 'Manage SharePoint Servers
            HideMenuItem("pcc|sharepoint|servergroups,M0095")
        End If
        If Not allw.Contains(",330,") Then 'Manage Sharepoint Hosting menu
            HideMenuItem("sharepoint|hosting,String145")
        End If
        If Not allw.Contains(",62,") Then 'Manage Wireless Servers
            HideMenuItem("pcc|wireless|servergroups,M0095")
        End If
        If Not allw.Contains(",63,") Then 'Manage Wireless Accounts
            HideMenuItem("wireless|services,M0100")

        End If
        If Not allw.Contains(",64,") Then 'Manage CRM Servers
            HideMenuItem("pcc|crm|servergroups,M0095")
        End If

        If Not allw.Contains(",65,") Then 'Manage CRM Accounts
            HideMenuItem("crm|hosting,M0129")

        End If
        If Not allw.Contains(",66,") Then 'Manage Skype4B Servers
            HideMenuItem("pcc|ocs|ocsservergroups,M0095")
        End If
        If Not allw.Contains(",68,") Then 'Manage Phone Numbers
            HideMenuItem("pcc|ocs|ocssetup,Lync049")
        End If

        If Not allw.Contains(",69,") Then 'Manage VPS Servers
            HideMenuItem("pcc|vps|servergroups,M0095")

        End If

        If Not allw.Contains(",71,") Then 'Manage VPSIPs
            HideMenuItem("pcc|vps|setup,M0123")
        End If
        If Not allw.Contains(",203,") Then 'Manage Domain Verification
            HideMenuItem("rcc|network|servicedirector|domainverification,DomainVerification")
        End If
        If Not allw.Contains(",73,") Then 'Manage Audit Logs
            HideMenuItem("rcc|system|auditlog,Dev5000")
        End If
        If Not allw.Contains(",90,") Then
            HideMenuItem("rcc|network|servicedirector|groupactions,strGroupJobs")
        End If

        If Not allw.Contains(",584,") Then
            ' Server Health Report
            HideMenuItem("pcc|system|HealthReport,HealthReport")
        End If
        If Not allw.Contains(",520,") Then 'Manage Recycle Bin
            HideMenuItem("rcc|vas|recyclebin,RecycleBin")
        End If
        If Not allw.Contains(",521,") Then 'Allow VAS Recovery Management
            HideMenuItem("pcc|vas|recovery,Recovery")
        End If
        If Not allw.Contains(",523,") Then 'Reports
            HideMenuItem("rcc|system|reports,FAM00139")
        End If
        If Not allw.Contains(",522,") Then 'Work Flows
            HideMenuItem("rcc|network|servicedirector|workflows,Lync102")
        End If
        If Not allw.Contains(",524,") Then 'SMS Settings
            HideMenuItem("pcc|system|SMS Settings,strSMSSettings")
        End If
        If Not allw.Contains(",530,") Then
            HideMenuItem("rcc|mimecast|accounts,DEV10041")
        End If
        If Not allw.Contains(",531,") Then
            HideMenuItem("rcc|mimecast|apisettings,USM0012")
        End If

        ' The servers entry stays if either 74 or 52 is present.
        If Not allw.Contains(",74,") AndAlso Not allw.Contains(",52,") Then 'Management of servers
            ' The servers entry stays if either 74 or 52 is present.
            HideMenuItem("pcc|system|Servers,ControlPanelServers")
        End If

        If Not allw.Contains(",74,") Then 'Management of servers
            HideMenuItem("pcc|system|remoteservers,L00242")
        End If
        If Not allw.Contains(",75,") Then 'Theme Settings
            HideMenuItem("rcc|system|themesettings,M0143")
        End If
        If Not allw.Contains(",76,") Then 'Menu Settings
            HideMenuItem("rcc|system|menusettings,M0131")
        End If
        If Not allw.Contains(",77,") Then 'Allow Configure Modules
            HideMenuItem("rcc|system|configuremodules,M0141")
            HideMenuItem("rcc|system|resellersettings,SMI736")
        End If
        If Not allw.Contains(",78,") Then 'Alert Modules
            HideMenuItem("rcc|system|alertmodules,AM001")
        End If
        If Not allw.Contains(",79,") Then 'Email Notification
            HideMenuItem("rcc|system|notification,String1017")
        End If

        ' Id 80 matters only for company "1".
        If HttpContext.Current.Session("CompanyId") = "1" Then
            If Not allw.Contains(",80,") Then 'Use Migration Director
                HideMenuItem("business|tools,M0900")
            End If
        End If

        If Not allw.Contains(",81,") Then 'View Tickets
            HideMenuItem("rcc|helpdesk|viewtickets,GN0000366")
        End If
        If Not allw.Contains(",82,") Then 'AF Plugins
            HideMenuItem("rcc|system|afplugins,SM039")
            HideMenuItem("rcc|system|antifraudfilters,M0067")
        End If
        If Not allw.Contains(",83,") Then 'Manage PublicFolder MailBoxes
            HideMenuItem("pcc|exchange|publicfoldermailbox,PublicFolderMailbox")
        End If
        If Not allw.Contains(",88,") Then 'Show O365 Menu
            HideMenuItem("office|365,O365Menu")
        End If
        If Not allw.Contains(",85,") Then 'Manage O365 Menu Items
            HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
            HideMenuItem("pcc|system|AccountSKUConfig,strAccountSKUConfig")

        End If

        If Not allw.Contains(",274,") Then 'CSP distributors
            HideMenuItem("pcc|system|cspdistributors,CSPDistributors")
        End If
        If Not allw.Contains(",185,") Then 'View logging
            HideMenuItem("pcc|logging|logging,strLogging")
        End If

        If Not allw.Contains(",186,") Then 'MailChimp
            HideMenuItem("rcc|MailChimp,MailChimp")
        End If

        If Not allw.Contains(",86,") Then 'Manage Users

            HideMenuItem("system|users,M0078")
        End If
        If Not allw.Contains(",89,") Then 'Manage 2FA
            HideMenuItem("pcc|system|2FA Settings,Authentication")
        End If
        If Not allw.Contains(",91,") Then 'Email Log
            HideMenuItem("rcc|system|emaillog,strEmailLog")
        End If
        If Not allw.Contains(",204,") Then 'Manage Leads
            HideMenuItem("sales|leads,strLeads")
            HideMenuItem("sales|Activites,strActivites")
            HideMenuItem("sales|leads,strLeads")
            HideMenuItem("sales|leadview,LeadViews")
            HideMenuItem("sales|ActivityTemplates,strActivityTemplates")
        End If

        'Lync-Changes
        If Not allw.Contains(",213,") Then 'Manage Skype4B Main Menu 
            ' Without 213 the whole Skype section goes. With it, the Else branch hides the
            ' individual pages by their own ids.
            HideMenuItem("ocs|hosting,String427")
            ' Without 213, the whole OCS section goes. With it, each page follows its own id.
            HideMenuItem("pcc|ocs|lyncsplareport,MD200")
            HideMenuItem("rcc|ocs|calldatareport,Lync295")
            HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
            HideMenuItem("pcc|ocs|ocsservergroups,M0095")
            HideMenuItem("rcc|ocs|ocsaccounts,DEV10041")
            HideMenuItem("rcc|packages|ocsproductlisting,strProducts")
            HideMenuItem("pcc|ocs|ocssetup,Lync049")
            HideMenuItem("ocs|lyncusagereport,MD201")
            HideMenuItem("rcc|ocs|lyncgroupactions,String7772")
        Else
            If Not allw.Contains(",67,") Then
                ' With 213, OCS accounts need 67 and setup needs 68.
                HideMenuItem("rcc|ocs|ocsaccounts,DEV10041")
            End If
            If Not allw.Contains(",68,") Then
                HideMenuItem("pcc|ocs|ocssetup,Lync049")
            End If

            If Not allw.Contains(",66,") Then
                HideMenuItem("pcc|ocs|ocsservergroups,M0095")
            End If

            If Not allw.Contains(",234,") Then
                HideMenuItem("rcc|ocs|calldatareport,Lync295")
            End If
            If Not allw.Contains(",235,") Then
                HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
            End If

            If Not allw.Contains(",237,") Then
                HideMenuItem("ocs|lyncusagereport,MD201")
            End If
        End If

        If Not allw.Contains(",240,") Then 'O365 Menu Item
            ' Without 240, all O365 entries go. With it, profiles, group actions and reports
            ' follow their own ids.
            HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
            HideMenuItem("rcc|o365|cspplanlisting,strProducts")
            HideMenuItem("pcc|system|AccountSKUConfig,strAccountSKUConfig")
            HideMenuItem("rcc|o365|o365groupactions,String7772")
            HideMenuItem("rcc|o365|O365groupactions,strCSPGroupJobs")
            HideMenuItem("pcc|import|Microsoft CSP")
        Else
            If Not allw.Contains(",85,") Then 'Manage O365 Menu Items
                HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
            End If

            If Not allw.Contains(",268,") Then
                HideMenuItem("rcc|o365|o365groupactions,String7772")
            End If

            If Not allw.Contains(",272,") Then
                HideMenuItem("rcc|o365|LicenseUsageReport,LicenseUsageReport")

                'Hiding offers and price in sub accounts
                HideMenuItem("rcc|o365|PriceReport,strPriceReport")

                HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
                HideMenuItem("rcc|o365|o365usagereport,MD201")
            End If


        End If

        'VPS Changes starts here
        If Not allw.Contains(",290,") Then 'Manage VPS accounts
            ' Without 290, eleven VPS entries go. With it, each follows its own id.
            HideMenuItem("vps|hosting,strVirtualMachinesHosting")
            HideMenuItem("vps|hosting,DB0001")
            HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
            HideMenuItem("pcc|import|vps,M0902")
            HideMenuItem("pcc|vps|vpsprovider,DB0001")
            HideMenuItem("rcc|vps|vpsusagereport,MD201")
            HideMenuItem("pcc|vps|servergroups,M0095")
            HideMenuItem("rcc|vps|vpsaccounts,strVirtualMachines")
            HideMenuItem("rcc|vps|vpsgroupactions,String7772")
            HideMenuItem("pcc|vps|setup,M0123")
            HideMenuItem("pcc|vps|SDN,StrSDN")

        Else
            If Not allw.Contains(",47,") Then 'Manage VPS Products
                HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
            End If
            If Not allw.Contains(",69,") Then 'Manage VPS Servers
                HideMenuItem("pcc|vps|servergroups,M0095")
            End If

            If Not allw.Contains(",70,") Then
                HideMenuItem("rcc|vps|vpsaccounts,strVirtualMachines")
            End If

            If Not allw.Contains(",71,") Then 'Manage VPSIPs
                HideMenuItem("pcc|vps|setup,M0123")
            End If
            If Not allw.Contains(",601,") Then
                HideMenuItem("pcc|vps|SDN,StrSDN")
            Else
                If Not Helper.IsLoggedInAsProvider _
            AndAlso Not SDN.VerifyIfSDNSubscriptionExist(CType(HttpContext.Current.Session("CompanyId"), Integer), 0) Then

                    ' Non-providers lose SDN also when the company has no SDN subscription.
                    HideMenuItem("pcc|vps|sdn,strSDN")
                End If
            End If

            If Not allw.Contains(",308,") Then
                HideMenuItem("rcc|vps|vpsusagereport,MD201")
            End If

            If Not allw.Contains(",313,") Then
                HideMenuItem("rcc|vps|vpsgroupactions,String7772")
            End If
        End If

        If Not allw.Contains(",330,") Then
            'Sharepoint Changes Start here
            HideMenuItem("client|sharepoint|hosting,String145")
            ' Without 330, eight SharePoint entries go.
            HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
            HideMenuItem("pcc|sharepoint|sharepointservices,M0112")
            HideMenuItem("pcc|import|sharepoint,L0072")
            HideMenuItem("rcc|packages|spproductListing,strProducts")
            HideMenuItem("pcc|sharepoint|servergroups,M0095")
            HideMenuItem("rcc|sharepoint|spaccounts,DEV10041")
            HideMenuItem("rcc|sharepoint|sharepointgroupactions,String7772")
        Else

            If Not allw.Contains(",45,") Then 'Manage SharePoint Products
                HideMenuItem("rcc|packages|spproductListing,strProducts")
            End If

            If Not allw.Contains(",60,") Then 'Manage SharePoint Servers
                HideMenuItem("pcc|sharepoint|servergroups,M0095")
            End If
            If Not allw.Contains(",330,") Then
                HideMenuItem("rcc|sharepoint|spaccounts,DEV10041")
            End If
            If Not allw.Contains(",351,") Then
                HideMenuItem("rcc|sharepoint|sharepointgroupactions,String7772")
            End If
            If Not allw.Contains(",61,") Then
                HideMenuItem("rcc|sharepoint|spaccounts,DEV10041")
            End If

            If Not allw.Contains(",350,") Then
                HideMenuItem("rcc|sharepoint|spusagereport,MD201")
            End If

        End If

        'AD Changes starts here
        If Not allw.Contains(",360,") Then
            ' Without 360, eight AD entries go. With it, each follows its own id.
            HideMenuItem("active|directory,M0104")
            HideMenuItem("pcc|dc|domaincontroller,String288")
            HideMenuItem("pcc|dc|listadorgs,MD203")
            HideMenuItem("pcc|dc|listadusers,GN0000636")
            HideMenuItem("rcc|packages|adplanlisting,strProducts")
            HideMenuItem("pcc|dc|ADSyncTemplates,strADSyncTemplates")
            HideMenuItem("pcc|dc|adsyncusagereport,USM0183")
            HideMenuItem("pcc|dc|adhostingusagereport,MD201")
        Else
            If Not allw.Contains(",49,") Then 'Manage DC Org
                HideMenuItem("pcc|dc|domaincontroller,String288")
            End If
            If Not allw.Contains(",50,") Then 'Manage AD OU
                HideMenuItem("pcc|dc|listadorgs,MD203")
            End If

            If Not allw.Contains(",188,") Then 'Active Directory Licenses
                HideMenuItem("rcc|packages|adplanlisting,strProducts")
            End If

            If Not allw.Contains(",362,") Then
                HideMenuItem("pcc|dc|ADSyncTemplates,strADSyncTemplates")
            End If

            If Not allw.Contains(",375,") Then
                HideMenuItem("pcc|dc|adsyncusagereport,USM0183")
                HideMenuItem("pcc|dc|adhostingusagereport,MD201")
            End If


        End If

        'CRM Changes start here

        If Not allw.Contains(",385,") Then
            ' Without 385, seven CRM entries go.
            HideMenuItem("crm|hosting,M0129")
            HideMenuItem("pcc|crm|servergroups,M0095")
            HideMenuItem("rcc|crm|crmaccounts,DEV10041")
            HideMenuItem("rcc|packages|crmproductListing,strProducts")
            HideMenuItem("pcc|crm|crmsplareport,MD200")
            HideMenuItem("rcc|crm|crmusagereport,MD201")
            HideMenuItem("rcc|crm|crmgroupactions,String7772")
        Else
            If Not allw.Contains(",64,") Then 'Manage CRM Servers
                HideMenuItem("pcc|crm|servergroups,M0095")
            End If

            If Not allw.Contains(",65,") Then 'Manage CRM Accounts
                HideMenuItem("rcc|crm|crmaccounts,DEV10041")
            End If

            If Not allw.Contains(",44,") Then 'Manage CRM Products
                HideMenuItem("rcc|packages|crmproductListing,strProducts")
            End If

            If Not allw.Contains(",401,") Then
                HideMenuItem("pcc|crm|crmsplareport,MD200")
                HideMenuItem("rcc|crm|crmusagereport,MD201")
            End If
            If Not allw.Contains(",400,") Then
                HideMenuItem("rcc|crm|crmgroupactions,String7772")
            End If

        End If
        'Voice Changes here

        If Not allw.Contains(",415,") Then
            ' Without 415, nine voice entries go.
            HideMenuItem("voice|hosting,GarvaVanCommunication")
            HideMenuItem("pcc|voice|providers,M0071")
            HideMenuItem("rcc|voice|accounts,DEV10041")
            HideMenuItem("rcc|voice|subscribers,Subscribers")
            HideMenuItem("rcc|voice|phonenumbers,PhoneNumbers")
            HideMenuItem("rcc|voice|callrecords,strCallRecords")
            HideMenuItem("rcc|voice|report,strReport")
            HideMenuItem("rcc|voice|sipgroupactions,String7772")
            HideMenuItem("rcc|packages|sipplan,strProducts")
        Else
            If Not allw.Contains(",187,") Then
                HideMenuItem("rcc|packages|sipplan,strProducts")
            End If

            If Not allw.Contains(",189,") Then
                HideMenuItem("rcc|voice|accounts,DEV10041")
            End If
            If Not allw.Contains(",430,") Then
                HideMenuItem("rcc|voice|report,strReport")
            End If
            If Not allw.Contains(",428,") Then
                HideMenuItem("rcc|voice|callrecords,strCallRecords")
            End If

            If Not allw.Contains(",422,") Then
                HideMenuItem("rcc|voice|phonenumbers,PhoneNumbers")
            End If
            If Not allw.Contains(",420,") Then
                HideMenuItem("rcc|voice|subscribers,Subscribers")
            End If


        End If

        'Changes for Web hosting
        If Not allw.Contains(",440,") Then

            ' Without 440, thirteen web hosting entries go.
            HideMenuItem("web|hosting|servers,GN000126")
            HideMenuItem("db|hosting|servers,GN0000012")
            HideMenuItem("pcc|system|servergroups,M0095")
            HideMenuItem("pcc|system|dbservergroups,M0095")
            HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
            HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
            HideMenuItem("rcc|packages|productlisting,strProducts")
            HideMenuItem("rcc|packages|dbproductlisting,strProducts")
            HideMenuItem("pcc|network|serviceDirector|rhosting,M0043")
            HideMenuItem("rcc|clients|parkingpage,M0123")
            HideMenuItem("rcc|hostmatic|groupactions,String7772")
            HideMenuItem("rcc|hostmatic|usagereport,MD201")
            HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
        Else
            If Not allw.Contains(",20,") Then
                HideMenuItem("rcc|packages|productlisting,strProducts")
                HideMenuItem("rcc|packages|dbproductlisting,strProducts")
            End If
            If Not allw.Contains(",25,") Then
                HideMenuItem("rcc|network|serviceDirector|shosting,DEV10041")
                HideMenuItem("rcc|network|serviceDirector|dbhosting,DEV10041")
            End If

            If Not allw.Contains(",481,") Then
                HideMenuItem("rcc|hostmatic|usagereport,MD201")
                HideMenuItem("rcc|hostmatic|dbusagereport,MD201")
            End If
            If Not allw.Contains(",24,") Then 'Manage HOSTING Product
                HideMenuItem("pcc|system|servergroups,M0095")
                HideMenuItem("pcc|system|dbservergroups,M0095")
            End If
        End If

        '###############  Import Menu ##########################
        If Not allw.Contains(",500,") Then
            ' Each import entry follows its own id from 500 to 510.
            HideMenuItem("pcc|import|organization,DGN1110357")
        End If
        If Not allw.Contains(",501,") Then
            HideMenuItem("pcc|import|exchange,String420")
        End If
        If Not allw.Contains(",502,") Then
            HideMenuItem("pcc|import|Microsoft CSP,strO365Products")
        End If
        If Not allw.Contains(",503,") Then
            HideMenuItem("pcc|import|sharepoint,L0072")
        End If
        If Not allw.Contains(",504,") Then
            HideMenuItem("pcc|import|crm,String261")
        End If
        If Not allw.Contains(",505,") Then
            HideMenuItem("pcc|import|Skype4B,M0901")
        End If
        If Not allw.Contains(",506,") Then
            HideMenuItem("pcc|import|vps,M0902")
        End If
        If Not allw.Contains(",507,") Then
            HideMenuItem("pcc|import|whmcs,USM0126")
        End If
        If Not allw.Contains(",508,") Then
            HideMenuItem("pcc|import|CPDataImport,ThirdPartyImport")
        End If
        If Not allw.Contains(",509,") Then
            HideMenuItem("pcc|import|PleskImport,Plesk")
        End If
        If Not allw.Contains(",510,") Then
            HideMenuItem("pcc|import|HostmaticImport,HostmaticImport")
        End If

        ''###############################################
        If Not allw.Contains(",208,") Then
            HideMenuItem("sales|Activites,strActivites")
        End If
        If Not allw.Contains(",211,") Then
            HideMenuItem("sales|leadview,LeadViews")
        End If
        If Not allw.Contains(",212,") Then
            HideMenuItem("sales|ActivityTemplates,strActivityTemplates")
        End If

        If Not allw.Contains(",4,") Then
            ' Client-panel identifiers are tested too; they take effect only when the loaded file
            ' contains them.
            HideMenuItem("client|billinghistory,M0089")
        End If
        If Not allw.Contains(",6,") Then
            HideMenuItem("client|balance,M0090")
        End If
        If Not allw.Contains(",5,") Then
            HideMenuItem("client|payprofiles,GN00001540")
        End If
        If Not allw.Contains(",9,") Then
            ' Without 9, all four client subscription entries go.
            HideMenuItem("client|subscriptions,M0096")
            HideMenuItem("client|subscriptions|I=1,GN00001505")
            HideMenuItem("client|subscriptions|I=2,M0098")
            HideMenuItem("client|subscription,M0091")
        End If

        If Not allw.Contains(",49,") Then
            HideMenuItem("pcc|dc|domaincontroller,String288")
        End If
        If Not allw.Contains(",50,") Then
            HideMenuItem("pcc|dc|listadorgs,MD203")
        End If
        If Not allw.Contains(",51,") Then
            HideMenuItem("pcc|dc|listadusers,GN0000636")
        End If
        If Not allw.Contains(",25,") Then
            HideMenuItem("client|shosting,DEV10041")
            HideMenuItem("rcc|network|servicedirector|shosting,DEV10041")
            HideMenuItem("rcc|network|servicedirector|dbhosting,DEV10041")
        End If
        If Not allw.Contains(",26,") Then
            HideMenuItem("client|rhosting,M0043")
        End If
        If Not allw.Contains(",55,") Then
            HideMenuItem("dns|manager,M0121")
        End If
        If Not allw.Contains(",29,") OrElse Not allw.Contains(",565,") Then
            HideMenuItem("rcc|network|servicedirector|domainaccounts,DEV10041")
            HideMenuItem("rcc|domain|usagereport,MD201")
        End If
        If Not allw.Contains(",27,") Then
            HideMenuItem("client|exchange|hosting,GN0002000")
        End If
        If Not allw.Contains(",330,") Then
            HideMenuItem("client|sharepoint|hosting,String145")
        End If
        If Not allw.Contains(",65,") Then
            HideMenuItem("client|crm|hosting,M0129")
        End If
        If Not allw.Contains(",73,") Then
            HideMenuItem("rcc|system|auditlog,Dev5000")
        End If
        If Not allw.Contains(",81,") Then
            HideMenuItem("client|clienttickets,M0092")
            HideMenuItem("client|submitticket,M0093")

        End If
        If Not allw.Contains(",87,") Then
            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
        End If
        If Not allw.Contains(",87,") Then
            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
        End If

        If Not allw.Contains(",169,") Then
            ' Ids 169 to 172 gate the rds entries; 172 removes the whole rds section.
            HideMenuItem("rcc|packages|rdsplan,strProducts")
            HideMenuItem("rcc|packages|rdsplan,RDSHosting")
        End If
        If Not allw.Contains(",170,") Then
            HideMenuItem("rcc|rds|rdsaccounts,DEV10041")
        End If
        If Not allw.Contains(",171,") Then
            HideMenuItem("pcc|rds|servergroups,M0095")
        End If
        If Not allw.Contains(",172,") Then
            HideMenuItem("rcc|rds|rdsaccounts,DEV10041")
            HideMenuItem("rds|hosting,RDSHosting")
            HideMenuItem("rcc|packages|rdsplan,RDSHosting")
            HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
        End If

        If Not allw.Contains(",159,") Then
            ' Ids 159 to 162 gate the work folder entries; 162 removes the whole section.
            HideMenuItem("rcc|packages|workfolderplan,strProducts")
            HideMenuItem("rcc|packages|workfolderplan,Workfolder")
        End If
        If Not allw.Contains(",160,") Then
            HideMenuItem("rcc|workfolders|accounts,DEV10041")
        End If
        If Not allw.Contains(",161,") Then
            HideMenuItem("pcc|workfolders|servergroups,M0095")
        End If
        If Not allw.Contains(",540,") Then
            HideMenuItem("rcc|workfolders|usagereport,MD201")

        End If
        If Not allw.Contains(",162,") Then
            HideMenuItem("rcc|workfolders|accounts,DEV10041")
            HideMenuItem("workfolder|hosting,Workfolder")
            HideMenuItem("rcc|packages|workfolderplan,Workfolder")
            HideMenuItem("pcc|workfolders|providers,Workfolder")

        End If


        If Not allw.Contains(",187,") Then
            ' Without 187, both voice plan entries go.
            HideMenuItem("rcc|voice|plan,GarvaVanCommunication")
            HideMenuItem("rcc|packages|sipplan,strProducts")

        End If

        If Not allw.Contains(",189,") Then
            HideMenuItem("rcc|voice|accounts,DEV10041")

        End If
        If Not allw.Contains(",188,") Then
            ' Without 188, both AD plan entries go.
            HideMenuItem("rcc|packages|adplanlisting,M0104")
            HideMenuItem("rcc|packages|adplanlisting,strProducts")

        End If
        ' PST exports stay if either 197 or 198 is present.
        If Not allw.Contains(",197,") And Not allw.Contains(",198,") Then
            'Hiding PSTExports because both download and upload of exports are not allowed
            HideMenuItem("rcc|exchange|pstexports,PSTExports")
        End If
        ' When none of these ids is present, the Active Directory entry keeps showing, but its URL
        ' becomes the M0104 resource text.
        If Not allw.Contains(",602,") AndAlso Not allw.Contains(",603,") AndAlso Not allw.Contains(",604,") Then
            Dim hideo365MenuItem As MenuItem = FindItem("active|directory,M0104")
            ' The entry keeps showing, but its URL is replaced by the resource text.
            If hideo365MenuItem IsNot Nothing Then
                hideo365MenuItem.ItemUrl = Resources.Content.M0104
            End If

        End If
        ' When none of these ids is present, the Exchange entry keeps showing, but its URL becomes
        ' the GN0002000 resource text.
        If Not allw.Contains(",605,") AndAlso Not allw.Contains(",606,") AndAlso Not allw.Contains(",610,") AndAlso Not allw.Contains(",548,") AndAlso Not allw.Contains(",183,") Then
            Dim hideo365MenuItem As MenuItem = FindItem("exchange|hosting,GN0002000")
            If hideo365MenuItem IsNot Nothing Then
                hideo365MenuItem.ItemUrl = Resources.Content.GN0002000
            End If

        End If


        ' The Exchange usage report needs 610 and at least one of 611 to 614.
        If Not allw.Contains(",610,") OrElse (Not allw.Contains(",611,") AndAlso Not allw.Contains(",612,") AndAlso Not allw.Contains(",613,") AndAlso Not allw.Contains(",614,")) Then
            ' For example, ",610,612," keeps the report, while ",610," alone hides it.
            HideMenuItem("rcc|exchange|exchangeUsagereport,MD201")
        End If

        ' Set when the Office 365 entry should lose its link.
        Dim hide365MenuItem As Boolean = False

        ' Office 365 loses its link when 95 is missing or no Power BI views come back.
        If Not allw.Contains(",95,") Then
            hide365MenuItem = True
        Else
            Dim powerViews As New RendaVik.O365.DataModels.Entities.CSP.PowerBIView
            powerViews.CSPProfileId = 0
            powerViews.ViewName = String.Empty
            powerViews.ViewLink = String.Empty
            Dim lstPowerViews As New List(Of RendaVik.O365.DataModels.Entities.CSP.PowerBIView)
            ' The query has profile 0 and empty name and link. Only the number of views returned
            ' is used.
            lstPowerViews = BusinessObjects.O365.CSP.CSPOperations.GetO365CSPPowerBIViews(powerViews)
            If lstPowerViews.Count <= 0 Then
                hide365MenuItem = True
            End If
        End If

        If hide365MenuItem Then
            Dim hideo365MenuItem As MenuItem = FindItem("office|365,O365Menu")
            If hideo365MenuItem IsNot Nothing Then
                ' The entry stays, with "Office 365" as its ItemUrl instead of a page.
                hideo365MenuItem.ItemUrl = "Office 365"
            End If
        End If

        If Helper.IsSubReseller Then

            Dim allowServerMgmProvProVps As Boolean = False

            allowServerMgmProvProVps = allw.Contains(",56,") AndAlso allw.Contains(",57,")

        End If

        ' Sub-reseller employees lose provider-level configuration, reports and all product-plan
        ' listings, whatever their permission list says.
        If SystemSettings.IsSubResellerEmployee(emId) Then
            ' Sub-reseller employees lose these entries whatever their list contains.
            HideMenuItem("rcc|system|reports,FAM00139")
            HideMenuItem("system|configuration,DGN1110514")
            HideMenuItem("dns|manager,M0121")
            HideMenuItem("pcc|dc|ADSyncTemplates,strADSyncTemplates")
            HideMenuItem("pcc|sharepoint|sharepointsplareport,MD200")
            HideMenuItem("pcc|crm|crmsplareport,MD200")
            HideMenuItem("pcc|ocs|lyncsplareport,MD200")
            HideMenuItem("rcc|ocs|calldatareport,Lync295")
            HideMenuItem("rcc|ocs|conferencecallreport,Lync296")
            HideMenuItem("rcc|exchange|mailbox126,Ex101")
            HideMenuItem("pcc|ocs|ocssetup,Lync049")
            HideMenuItem("pcc|system|AccountSKUConfig,strAccountSKUConfig")
            HideMenuItem("pcc|system|CSPDistributors,CSPDistributors")
            HideMenuItem("rcc|o365|MonthlyResellerReport,MonthlyResellerReport")
            HideMenuItem("My|Provdier,M0124")
            HideMenuItem("pcc|system|microsoftcspprofiles,strMicroSoftCSPProfiles")
            HideMenuItem("business|tools,M0900")
            HideMenuItem("rcc|system|emaillog,strEmailLog")
            HideMenuItem("mime|cast,strMimeCast")
            HideMenuItem("pcc|workfolders|servergroups,M0095")
            HideMenuItem("pcc|workfolders|providers,Workfolder")
            HideMenuItem("pcc|rds|servergroups,M0095")
            HideMenuItem("pcc|rds|rdsprovider,strRDSProviders")
            HideMenuItem("rcc|packages|productlisting,M0056")
            HideMenuItem("rcc|packages|productlisting,strProducts")
            HideMenuItem("rcc|packages|dbproductlisting,strProducts")

            HideMenuItem("rcc|packages|nhproductListing,M0126")
            HideMenuItem("rcc|packages|digicertlisting,DigiCertSSL")
            HideMenuItem("rcc|packages|certlisting,SectigoSSL")
            HideMenuItem("rcc|packages|tldlisting,GN0000018")
            HideMenuItem("rcc|packages|crmproductListing,String261")

            HideMenuItem("rcc|packages|crmproductListing,strProducts")
            HideMenuItem("rcc|packages|exproductlisting,String420")
            HideMenuItem("rcc|packages|exproductlisting,strProducts")
            HideMenuItem("rcc|packages|spproductListing,L0072")
            HideMenuItem("rcc|packages|spproductListing,strProducts")
            HideMenuItem("rcc|packages|ocsproductlisting,M0901")
            HideMenuItem("rcc|packages|ocsproductlisting,strProducts")
            HideMenuItem("rcc|packages|vps|productlisting,strVirtualMachinesHosting")
            HideMenuItem("rcc|packages|vps|productlisting,strProducts")
            HideMenuItem("rcc|o365|cspplanlisting,O365Menu")
            HideMenuItem("rcc|o365|cspplanlisting,strProducts")
            HideMenuItem("rcc|packages|rdsplan,RDSHosting")
            HideMenuItem("rcc|packages|rdsplan,strProducts")
            HideMenuItem("rcc|packages|workfolderplan,Workfolder")
            HideMenuItem("rcc|packages|workfolderplan,strProducts")
            HideMenuItem("pcc|voice|providers,M0071")
            HideMenuItem("rcc|packages|sipplan,strProducts")
            HideMenuItem("service|plans,M0054")
            HideMenuItem("sales,strSales")
            HideMenuItem("rcc|packages|adplanlisting,strProducts")
            HideMenuItem("pcc|hostedvoice|servers,strServers")

        End If
        ' Only super-admin employees keep the API settings entry.
        If Not SystemSettings.IsSuperAdminEmployee(emId) Then
            HideMenuItem("rcc|mimecast|apisettings,USM0012")
        End If

        '###############  Mime Cast Menu ##########################
        If HttpContext.Current.Session("CompanyId") <> "1" Then
            ' MimeCast appears only for company "1", and only with the session flag set.
            HideMenuItem("mime|cast,strMimeCast")
        End If
        ' A missing flag converts to False and hides the entry.
        If Not Convert.ToBoolean(HttpContext.Current.Session("MimeCastEnabled")) Then
            HideMenuItem("mime|cast,strMimeCast")
        End If

        ' The VPS entry stays, but its URL becomes the text "VPS Hosting" for anyone not logged in
        ' as provider. For a provider the same happens unless the list has 617 or 618, or it has
        ' 619 together with one of 620 to 624.
        If Not Helper.IsLoggedInAsProvider OrElse (Not allw.Contains(",617,") AndAlso Not allw.Contains(",618,") AndAlso
            (Not allw.Contains(",619,") OrElse (Not allw.Contains(",620,") AndAlso Not allw.Contains(",621,") AndAlso Not allw.Contains(",622,") AndAlso Not allw.Contains(",623,") AndAlso Not allw.Contains(",624,")))) Then
            ' The VPS entry stays, but its ItemUrl becomes text.
            Dim hidevpsMenuItem As MenuItem = FindItem("vps|hosting,strVirtualMachinesHosting")
            If hidevpsMenuItem IsNot Nothing Then
                hidevpsMenuItem.ItemUrl = "VPS Hosting"
            End If
        End If
        ' Service subscription is hidden when IsDMP returns True.
        If SystemSettings.IsDMP() Then
            HideMenuItem("rcc|clients|servicesubscription,M0006")
        End If
        If Not Convert.ToBoolean(HttpContext.Current.Session("SectigoModule")) Then
            ' The same Sectigo rule as at the end of RemoveUnwantedMenuItems, applied again after
            ' the permission hides.
            HideMenuItem("rcc|packages|certlisting,SectigoSSL")
        End If

    End Sub

    ''' <summary>
    ''' Renders the built _menuItems as markup.
    ''' </summary>
    Protected MustOverride Function GetMenuHtml() As String

    ''' <summary>
    ''' Renders the built _menuItems as a server control.
    ''' </summary>
    Protected MustOverride Function GetMenuForWebUI() As Control

End Class
