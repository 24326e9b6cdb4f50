' Renders a sidebar menu tree from the inherited _menuItems list in two forms: GetMenuHtml builds
' a markup string with a StringBuilder, and GetMenuForWebUI builds the same shape as nested
' HtmlGenericControl objects. Each walks the top-level items itself and passes every child to a
' recursive helper (BuildSubMenuHtml or AddSubNodes). That helper writes one li and then recurses
' into the item's own children. Hidden items are skipped at every level together with their whole
' subtree. Classes such as expandableItem, hasSub, hasLink, menuItemSelected and the toggle
' classes are derived from item flags.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Public Class CollapsibleSidebarMenu
    Inherits TalriRelMenu

    ''' <summary>
    ''' Get Html version of menu items
    ''' </summary>
    ''' <returns> SB_Menu.ToString with Html version of menu </returns>
    Protected Overrides Function GetMenuHtml() As String

        ' Each visible top-level item becomes an li holding three nested spans (state classes,
        ' itemContent, icon class) around its link, followed by a subMenu list filled by
        ' BuildSubMenuHtml; top-level items get no toggle anchor, unlike nested ones.
        Dim SB_Menu As New Text.StringBuilder()
        SB_Menu.Append("<div class='menuContainer'>")
        SB_Menu.Append("<ul class='mpmenu'>")
        For Each item As MenuItem In Me._menuItems

            If item.IsVisible Then

                Dim subMenus As List(Of MenuItem) = item.GetSubItems()
                Dim spanClass As String = "menuItem"
                Dim linkClass As String = "menuLink"

                ' An item counts as expandable only if at least one direct child is visible, so an
                ' item whose children are all hidden is styled as a plain item; the Count guard
                ' only short-circuits, since Exists on an empty list also gives False.
                Dim hasVisibleItem As Boolean = If(subMenus.Count > 0, subMenus.Exists(Function(i) i.IsVisible), False)

                If hasVisibleItem Then
                    spanClass += " expandableItem"
                    linkClass += " hasSub"
                End If

                If item.IsSelected Then
                    spanClass += " menuItemSelected"
                End If

                ' Custom items never get hasLink; for others ItemUrl must not be Nothing, and it
                ' is lowercased and trimmed, then searched anywhere for the listed extensions, so
                ' 'Reports/List.ASPX ' becomes 'reports/list.aspx', matches, and the class becomes
                ' 'menuLink hasLink'.
                If Not item.IsCustomMenuItem Then
                    Dim check As String = item.ItemUrl.ToLower().Trim()
                    If check.Contains(".aspx") OrElse check.Contains(".htm") OrElse check.Contains(".asp") OrElse check.Contains(".ashx") OrElse check.Contains(".php") OrElse check.Contains(".jsp") Then
                        linkClass += " hasLink"
                    End If
                End If

                SB_Menu.Append("<li>")

                SB_Menu.AppendFormat("<span class='{0}'>", spanClass)
                SB_Menu.Append("<span class='itemContent'>")

                ' Item values are HTML-encoded before going into quoted attributes and content,
                ' while spanClass and linkClass are built only from fixed literals and are written
                ' as they are.
                SB_Menu.AppendFormat("<span class='{0}'>", System.Web.HttpUtility.HtmlEncode(item.ItemIconClass))
                SB_Menu.AppendFormat("<a class='{0}' href='{1}' title='{2}'>", linkClass, System.Web.HttpUtility.HtmlEncode(item.ItemUrl), System.Web.HttpUtility.HtmlEncode(item.ItemText))
                SB_Menu.Append(System.Web.HttpUtility.HtmlEncode(item.ItemText))
                SB_Menu.Append("</a>")
                SB_Menu.Append("</span>")

                ' These two closes end itemContent and then the outer state span, balancing the
                ' three spans opened above once the icon span has been closed.
                SB_Menu.Append("</span>")
                SB_Menu.Append("</span>")

                ' The wrapper depends on the child count, not on visibility, so an item whose
                ' children are all hidden still gets an empty subMenu list here, whereas
                ' BuildSubMenuHtml keys its wrapper on hasVisibleItem.
                If subMenus.Count > 0 Then
                    SB_Menu.Append("<ul class='subMenu'>")
                End If

                ' Hidden children are passed in as well; BuildSubMenuHtml itself drops them.
                For Each subItem As MenuItem In subMenus
                    BuildSubMenuHtml(SB_Menu, subItem)
                Next

                If subMenus.Count > 0 Then
                    SB_Menu.Append("</ul>")
                End If

                SB_Menu.Append("</li>")

            End If
        Next

        SB_Menu.Append("</ul>")
        SB_Menu.Append("</div>")
        Return SB_Menu.ToString

    End Function

    ''' <summary>
    ''' Appends one visible nested item and its descendants to the shared builder, depth first: the
    ''' li is opened, the children are appended inside it, then it is closed; an invisible item
    ''' appends nothing.
    ''' </summary>
    Private Sub BuildSubMenuHtml(ByRef SB_Menu As StringBuilder, ByVal subItem As MenuItem)

        If subItem.IsVisible Then

            Dim subMenus As List(Of MenuItem) = subItem.GetSubItems()
            Dim spanClass As String = "menuItem"
            Dim linkClass As String = "menuLink"

            Dim hasVisibleItem As Boolean = If(subMenus.Count > 0, subMenus.Exists(Function(i) i.IsVisible), False)

            If hasVisibleItem Then
                spanClass += " expandableItem"
                linkClass += " hasSub"
            End If

            If subItem.IsSelected Then
                spanClass += " menuItemSelected"
            End If

            If Not subItem.IsCustomMenuItem Then
                Dim check As String = subItem.ItemUrl.ToLower().Trim()
                If check.Contains(".aspx") OrElse check.Contains(".htm") OrElse check.Contains(".asp") OrElse check.Contains(".ashx") OrElse check.Contains(".php") OrElse check.Contains(".jsp") Then
                    linkClass += " hasLink"
                End If
            End If

            ' ItemParent must be set for every nested item because its identifier is read here;
            ' the flag is true only for children of the parent whose identifier equals this fixed
            ' string, compared ignoring case.
            Dim isHasIcon As Boolean = subItem.ItemParent.ItemIdentifier.Equals("client|dashboard,SM000000", System.StringComparison.OrdinalIgnoreCase)

            SB_Menu.Append("<li>")

            SB_Menu.AppendFormat("<span class='{0}'>", spanClass)
            SB_Menu.Append("<span class='itemContent'>")
            ' The icon class is written only when the item has visible children or its parent
            ' matched above, otherwise the span gets an empty class; IIf evaluates both branches,
            ' so the encoding runs even when its result is discarded.
            SB_Menu.AppendFormat("<span class='{0}'>", IIf(If(hasVisibleItem, True, isHasIcon), System.Web.HttpUtility.HtmlEncode(subItem.ItemIconClass), String.Empty))

            ' Placeholder 3 adds target='_blank' for items set to open in a new window, and
            ' placeholder 4 puts an 18x18 image before the text when ItemImagePath is non-empty,
            ' with the encoded item text as alt; Visual Basic string comparison treats Nothing as
            ' empty here.
            SB_Menu.AppendFormat("<a class='{0}' href='{1}' title='{2}' {3}>{4}", linkClass, System.Web.HttpUtility.HtmlEncode(subItem.ItemUrl), System.Web.HttpUtility.HtmlEncode(subItem.ItemText), If(subItem.ItemOpenInNewWindow, "target='_blank'", ""), If(subItem.ItemImagePath <> "", "<img style='width: 18px; height:18px; margin-right: 5px' src='" & System.Web.HttpUtility.HtmlEncode(subItem.ItemImagePath) & "' alt='" & System.Web.HttpUtility.HtmlEncode(subItem.ItemText) & "'/>", ""))
            SB_Menu.Append(System.Web.HttpUtility.HtmlEncode(subItem.ItemText))
            SB_Menu.Append("</a>")
            SB_Menu.Append("</span>")

            If hasVisibleItem Then
                ' The toggle anchor sits inside itemContent after the icon span, and its class
                ' follows IsExpanded, so the rendered open or closed state comes from the item.
                SB_Menu.AppendFormat("<a class='{0}'></a>", IIf(subItem.IsExpanded, "toggleLink subMenuExpanded", "toggleLink subMenuSuppressed"))
            End If

            SB_Menu.Append("</span>")
            SB_Menu.Append("</span>")

            ' Here the wrapper appears only when a child is visible, so a node whose children are
            ' all hidden emits no empty list.
            If hasVisibleItem Then SB_Menu.Append("<ul class='subMenu'>")
            For Each inSubItem As MenuItem In subMenus
                BuildSubMenuHtml(SB_Menu, inSubItem)
            Next
            If hasVisibleItem Then
                SB_Menu.Append("</ul>")
            End If
            SB_Menu.Append("</li>")
        End If
    End Sub

    ''' <summary>
    ''' Get DOM version of menu items
    ''' </summary>
    ''' <returns> Control of menu html </returns>
    Protected Overrides Function GetMenuForWebUI() As Control

        ' Builds the same structure as GetMenuHtml, but as a control tree, and the classes fall
        ' differently: a top-level item without visible children gets navigationItem, and both the
        ' icon class and the hasLink test apply only to expandable items.
        Dim menuDiv As New HtmlGenericControl("div")
        menuDiv.Attributes("class") = "menuContainer"
        Dim topUL As HtmlGenericControl = New HtmlGenericControl("ul")
        topUL.Attributes("class") = "mpmenu"

        For Each item As MenuItem In Me._menuItems

            If item.IsVisible Then

                Dim parentMenuItem As HtmlGenericControl = New HtmlGenericControl("li")
                Dim itemContainer As HtmlGenericControl = New HtmlGenericControl("span")
                Dim itemContentContainer As HtmlGenericControl = New HtmlGenericControl("span")
                Dim itemLink As HtmlGenericControl = New HtmlGenericControl("a")
                Dim itemInnerContent As HtmlGenericControl = New HtmlGenericControl("span")

                ' IIf returns Object, which is converted implicitly to the attribute string; the
                ' += calls below append to this value.
                itemContainer.Attributes("class") = IIf(item.IsSelected, "menuItem menuItemSelected", "menuItem")
                itemInnerContent.Attributes("class") = "itemContent"


                ' Nothing is encoded explicitly here, because the text goes through InnerText,
                ' which HtmlGenericControl encodes, and the URL and title go through the attribute
                ' collection.
                itemLink.Attributes("href") = item.ItemUrl
                itemLink.InnerText = item.ItemText
                itemLink.Attributes("class") = "menuLink"
                itemLink.Attributes("title") = item.ItemText

                Dim sub_ul As HtmlGenericControl = New HtmlGenericControl("ul")
                sub_ul.Attributes("class") = "subMenu"

                Dim subItems As List(Of MenuItem) = item.GetSubItems()
                ' toggleLink is never assigned at the top level, so the check below never adds a
                ' toggle anchor here; only AddSubNodes creates one.
                Dim toggleLink As HtmlGenericControl = Nothing
                Dim hasVisibleItem As Boolean = If(subItems.Count > 0, subItems.Exists(Function(i) i.IsVisible), False)

                If hasVisibleItem Then
                    itemContainer.Attributes("class") += " expandableItem"
                    itemLink.Attributes("class") = "menuLink hasSub"
                    itemContentContainer.Attributes("class") = item.ItemIconClass

                    If Not item.IsCustomMenuItem Then
                        Dim check As String = item.ItemUrl.ToLower().Trim()
                        If check.Contains(".aspx") OrElse check.Contains(".htm") OrElse check.Contains(".asp") OrElse check.Contains(".ashx") OrElse check.Contains(".php") OrElse check.Contains(".jsp") Then
                            itemLink.Attributes("class") += " hasLink"
                        End If
                    End If

                Else
                    itemContainer.Attributes("class") += " navigationItem"
                End If


                ' Nesting order is link, icon span, itemContent, state span, li; the subMenu list
                ' is added after the state span, so it follows the item.
                itemContentContainer.Controls.Add(itemLink)
                itemInnerContent.Controls.Add(itemContentContainer)
                If toggleLink IsNot Nothing Then
                    itemInnerContent.Controls.Add(toggleLink)
                End If
                itemContainer.Controls.Add(itemInnerContent)

                parentMenuItem.Controls.Add(itemContainer)

                For Each subItem As MenuItem In subItems
                    AddSubNodes(sub_ul, subItem)
                Next

                ' Like the string version, the list is attached whenever children exist, even if
                ' AddSubNodes added nothing because all of them were hidden.
                If subItems.Count > 0 Then
                    parentMenuItem.Controls.Add(sub_ul)
                End If
                topUL.Controls.Add(parentMenuItem)
            End If
        Next

        menuDiv.Controls.Add(topUL)

        Return menuDiv

    End Function

    ''' <summary>
    ''' Appends one visible nested item with its descendants to the given list control; the new li
    ''' is added to subMenu only after its own children are built, and an invisible item adds
    ''' nothing.
    ''' </summary>
    Private Sub AddSubNodes(ByVal subMenu As HtmlGenericControl, ByVal subItem As MenuItem)

        If subItem.IsVisible Then

            Dim parentMenuItem As HtmlGenericControl = New HtmlGenericControl("li")
            Dim itemContainer As HtmlGenericControl = New HtmlGenericControl("span")
            Dim itemLink As HtmlGenericControl = New HtmlGenericControl("a")
            Dim itemLinkContainer As HtmlGenericControl = New HtmlGenericControl("span")
            Dim itemInnerContent As HtmlGenericControl = New HtmlGenericControl("span")

            itemContainer.Attributes("class") = IIf(subItem.IsSelected, "menuItem menuItemSelected", "menuItem")
            itemInnerContent.Attributes("class") = "itemContent"

            itemLink.Attributes("href") = subItem.ItemUrl
            itemLink.InnerText = subItem.ItemText
            itemLink.Attributes("class") = "menuLink"
            itemLink.Attributes("title") = subItem.ItemText

            Dim sub_ul As HtmlGenericControl = New HtmlGenericControl("ul")
            sub_ul.Attributes("class") = "subMenu"

            Dim subItems As List(Of MenuItem) = subItem.GetSubItems()
            Dim toggleLink As HtmlGenericControl = Nothing
            Dim hasVisibleItem As Boolean = If(subItems.Count > 0, subItems.Exists(Function(i) i.IsVisible), False)

            If hasVisibleItem Then

                itemContainer.Attributes("class") += " expandableItem"
                itemLink.Attributes("class") = "menuLink hasSub"
                ' Expandable nested items get the icon class and a toggle anchor whose class
                ' follows IsExpanded, placed after the link span inside itemContent.
                itemLinkContainer.Attributes("class") = subItem.ItemIconClass
                toggleLink = New HtmlGenericControl("a")
                toggleLink.Attributes("class") = IIf(subItem.IsExpanded, "toggleLink subMenuExpanded", "toggleLink subMenuSuppressed")

                If Not subItem.IsCustomMenuItem Then
                    Dim check As String = subItem.ItemUrl.ToLower().Trim()
                    If check.Contains(".aspx") OrElse check.Contains(".htm") OrElse check.Contains(".asp") OrElse check.Contains(".ashx") OrElse check.Contains(".php") OrElse check.Contains(".jsp") Then
                        itemLink.Attributes("class") += " hasLink"
                    End If
                End If

            Else
                itemContainer.Attributes("class") += " navigationItem"
                ' A leaf nested item gets hasLink without the URL test used for expandable items,
                ' so a leaf pointing at '#' still ends up 'menuLink navigationItem'-styled with
                ' link class 'menuLink hasLink'.
                itemLink.Attributes("class") += " hasLink"
            End If

            itemLinkContainer.Controls.Add(itemLink)
            itemInnerContent.Controls.Add(itemLinkContainer)

            If toggleLink IsNot Nothing Then
                itemInnerContent.Controls.Add(toggleLink)
            End If

            itemContainer.Controls.Add(itemInnerContent)

            parentMenuItem.Controls.Add(itemContainer)

            For Each inSubItem As MenuItem In subItems
                AddSubNodes(sub_ul, inSubItem)
            Next

            If subItems.Count > 0 Then
                parentMenuItem.Controls.Add(sub_ul)
            End If

            subMenu.Controls.Add(parentMenuItem)
        End If

    End Sub

    ''' <summary>
    ''' Leaves the inherited _IsClientMenu at its default value.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Sets the inherited _IsClientMenu field from the argument; nothing in this class reads it.
    ''' </summary>
    Sub New(ByVal isClientMenu As Boolean)
        Me._IsClientMenu = isClientMenu
    End Sub

End Class
