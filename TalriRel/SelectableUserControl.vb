Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' The pages' multi-select picker (payment groups, billing cycles, add-ons, upgrade and downgrade
''' plans, mailbox permissions…): a list of items the user ticks any number of. The items and their
''' ticks live in a multi-select list box, so they survive post-backs in its view state; the product
''' and Exchange helpers fill it and read or set what is selected.
''' </summary>
Public Class SelectableUserControl
    Inherits UserControl

#Region "Variables"
    Private ReadOnly _list As New ListBox With {.ID = "lstSelectable", .SelectionMode = ListSelectionMode.Multiple}
#End Region

    Public Sub New()
        Controls.Add(_list)
    End Sub

#Region "Filling"
    ''' <summary>
    ''' Replaces the items with the given ones (ListItems, or any sequence of them).
    ''' </summary>
    ''' <param name="Items">The new items, in order.</param>
    ''' <param name="SelectedValues">Values, comma separated, to tick besides; "" ticks none.</param>
    ''' <param name="KeepSelection">Keep the ticks of the values that were ticked before and are still listed
    ''' (a refill after a post-back keeps the user's choice).</param>
    ''' <param name="SelectAll">Tick every item.</param>
    Public Sub FillSelectable(ByVal Items As IEnumerable, ByVal SelectedValues As String, ByVal KeepSelection As Boolean, ByVal SelectAll As Boolean)
        Dim keep As New HashSet(Of String)
        If KeepSelection Then keep.UnionWith(GetSelectedListItemValues())
        If Not String.IsNullOrEmpty(SelectedValues) Then
            keep.UnionWith(SelectedValues.Split(","c).Select(Function(v) v.Trim()))
        End If

        _list.Items.Clear()
        If Items Is Nothing Then Return
        For Each source As ListItem In Items
            Dim item As New ListItem(source.Text, source.Value, source.Enabled)
            item.Selected = SelectAll OrElse keep.Contains(item.Value)
            _list.Items.Add(item)
        Next
    End Sub
#End Region

#Region "Selection"
    ''' <summary>
    ''' The number of ticked items.
    ''' </summary>
    Public ReadOnly Property SelectedCount As Integer
        Get
            Return GetSelectedListItems().Count
        End Get
    End Property

    ''' <summary>
    ''' The ticked items, in list order.
    ''' </summary>
    Public Function GetSelectedListItems() As ListItemCollection
        Dim selected As New ListItemCollection()
        For Each item As ListItem In _list.Items
            If item.Selected Then selected.Add(item)
        Next
        Return selected
    End Function

    ''' <summary>
    ''' The values of the ticked items, in list order.
    ''' </summary>
    Public Function GetSelectedListItemValues() As List(Of String)
        Return GetSelectedListItems().Cast(Of ListItem)().Select(Function(i) i.Value).ToList()
    End Function

    ''' <summary>
    ''' The texts of the ticked items joined with ",", as the audit log records a picker's value.
    ''' </summary>
    Public Function GetSelectedListItemTextCommaSeparated() As String
        Return String.Join(",", GetSelectedListItems().Cast(Of ListItem)().Select(Function(i) i.Text))
    End Function

    ''' <summary>
    ''' Ticks the items whose value is in Values; with ClearOthers the other items are unticked, else
    ''' their ticks stay. Values that no item has are ignored.
    ''' </summary>
    Public Sub SetSelectedItemsByValue(ByVal Values As List(Of String), ByVal ClearOthers As Boolean)
        Dim wanted As New HashSet(Of String)(If(Values, New List(Of String)).Select(Function(v) Convert.ToString(v)))
        For Each item As ListItem In _list.Items
            If wanted.Contains(item.Value) Then
                item.Selected = True
            ElseIf ClearOthers Then
                item.Selected = False
            End If
        Next
    End Sub
#End Region

End Class
