''' <summary>
''' Represent menu item
''' </summary>
Public Class MenuItem
#Region "Member"
    ''' <summary>
    ''' The constructor sets these four strings to empty rather than Nothing.
    ''' </summary>
    Dim _itemIdentifier, _itemText, _itemUrl, _itemImagePath As String
    Dim _isCustomMenuItem, _isExpanded, _isSelected, _isVisible As Boolean
    ''' <summary>
    ''' Created once per item and never replaced; ChildItems and GetSubItems both return this same
    ''' list, so changes made through it change the tree.
    ''' </summary>
    Dim _childItems As New List(Of MenuItem)()
    ''' <summary>
    ''' "0" is the default until a company is assigned.
    ''' </summary>
    Dim _companyId As String = "0"
    Dim _itemSelectAction As String
    ''' <summary>
    ''' Parent link that Expand and HideItem follow upward.
    ''' </summary>
    Dim WithEvents _itemParent As MenuItem
    Dim _ItemIconClass As String
    Dim _ItemOpenInNewWindow As Boolean
#End Region

#Region "Property"
    Property ItemIdentifier() As String
        Get
            Return _itemIdentifier
        End Get
        Set(ByVal value As String)
            _itemIdentifier = value
        End Set
    End Property


    Property ItemText() As String
        Get
            Return _itemText
        End Get
        Set(ByVal value As String)
            _itemText = value
        End Set
    End Property


    Property ItemUrl() As String
        Get
            Return _itemUrl
        End Get
        Set(ByVal value As String)
            _itemUrl = value
        End Set
    End Property


    Property ItemImagePath() As String
        Get
            Return _itemImagePath
        End Get
        Set(ByVal value As String)
            _itemImagePath = value
        End Set
    End Property

    Property ItemIconClass() As String
        Get
            Return _ItemIconClass
        End Get
        Set(ByVal value As String)
            _ItemIconClass = value
        End Set
    End Property

    Property IsCustomMenuItem() As Boolean
        Get
            Return _isCustomMenuItem
        End Get
        Set(ByVal value As Boolean)
            _isCustomMenuItem = value
        End Set
    End Property


    Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            _isExpanded = value
        End Set
    End Property

    Property IsSelected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            _isSelected = value
        End Set
    End Property
    Property IsVisible() As Boolean
        Get
            Return _isVisible
        End Get
        Set(ByVal value As Boolean)
            _isVisible = value
        End Set
    End Property

    Public Property CompanyId() As String
        Get
            Return _companyId
        End Get
        Set(ByVal value As String)
            _companyId = value
        End Set
    End Property

    Public Property ItemSelectAction() As String
        Get
            Return _itemSelectAction
        End Get
        Set(ByVal value As String)
            _itemSelectAction = value
        End Set
    End Property


    ''' <summary>
    ''' AddSubItem does not set this, so callers must link child to parent themselves or Expand and
    ''' HideItem stop at the child.
    ''' </summary>
    Public Property ItemParent() As MenuItem
        Get
            Return _itemParent
        End Get
        Set(ByVal value As MenuItem)
            _itemParent = value
        End Set
    End Property

    Property ItemOpenInNewWindow() As Boolean
        Get
            Return _ItemOpenInNewWindow
        End Get
        Set(ByVal value As Boolean)
            _ItemOpenInNewWindow = value
        End Set
    End Property

    Public ReadOnly Property ChildItems() As List(Of MenuItem)
        Get
            Return _childItems
        End Get
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the MenuItem class.
    ''' </summary>
    Public Sub New()
        _isCustomMenuItem = False
        _isExpanded = False
        _isSelected = False
        ' Items start visible and unselected, with "Select" as the action; HideItem climbs only
        ' through parents whose action is "Expand".
        _isVisible = True

        _itemIdentifier = String.Empty
        _itemText = String.Empty
        _itemUrl = String.Empty
        _itemImagePath = String.Empty
        _itemSelectAction = "Select"
        _itemParent = Nothing
        _ItemIconClass = String.Empty
        Me.ItemOpenInNewWindow = False
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Expands the menubar on required item. 
    ''' </summary>
    Public Sub Expand()
        ' Marks this item and every ancestor as expanded, so for root > A > B, expanding B opens A
        ' and root as well.
        Me.IsExpanded = True
        If Me.ItemParent IsNot Nothing Then
            Me.ItemParent.Expand()
        End If
    End Sub

    ''' <summary>
    ''' Gets the menu item object with tha same value
    ''' as itemIdentifier.
    ''' </summary>
    ''' <param name="itemIdentifier">
    ''' Item identifier.
    ''' </param>
    ''' <returns>Menu item</returns>
    Public Function GetItem(ByVal itemIdentifier As String) As MenuItem
        Dim itm As MenuItem = Nothing
        ' Searches depth-first in pre-order, ignoring case, and returns the first match or
        ' Nothing. An item whose identifier was set to Nothing throws here.
        If (Me.ItemIdentifier.Equals(itemIdentifier, StringComparison.OrdinalIgnoreCase)) Then
            itm = Me
        ElseIf (_childItems.Count > 0) Then
            For Each _itm As MenuItem In _childItems
                itm = _itm.GetItem(itemIdentifier)
                If itm IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return itm
    End Function


    ''' <summary>
    ''' Clears selection of item and its child items.
    ''' </summary>
    Public Sub ClearSelection()
        Me.IsSelected = False
        ' Clears only this item and its descendants; ancestors keep their selection.
        For Each _itm As MenuItem In _childItems
            _itm.ClearSelection()
        Next
    End Sub

    ''' <summary>
    ''' Adds the new sub-item to the collection.
    ''' </summary>
    ''' <param name="subItem">
    ''' new menu item object
    ''' </param>
    Public Sub AddSubItem(ByVal subItem As MenuItem)
        ' No duplicate check is made, and the parent link is not set.
        _childItems.Add(subItem)
    End Sub

    ''' <summary>
    ''' Get child items of current menu item
    ''' </summary>
    ''' <returns>List of menu items</returns>
    Public Function GetSubItems() As List(Of MenuItem)
        Return _childItems
    End Function

    ''' <summary>
    ''' Hides the menu item.
    ''' </summary>
    Public Sub HideItem()
        Me.IsVisible = False
        ' After hiding, the parent is hidden too once none of its children remain visible and its
        ' action is "Expand", and this repeats up the tree. With two children, hiding the first
        ' leaves the parent visible, while hiding the second hides it as well. A parent with any
        ' other action stays visible.
        If Me.ItemParent IsNot Nothing Then
            If (Not Me.ItemParent.ChildItems.Exists(Function(i) i.IsVisible) AndAlso Me.ItemParent.ItemSelectAction.Equals("Expand", StringComparison.OrdinalIgnoreCase)) Then
                Me.ItemParent.HideItem()
            End If
        End If
    End Sub
#End Region

End Class
