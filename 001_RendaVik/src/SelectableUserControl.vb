Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' A multi-select list the panel's editors share (permissions, plan upgrades and downgrades, add-ons,
''' billing cycles, payment groups, list members…): the page fills it with items, pre-selects values,
''' and reads back what the user ticked. The items and their ticks are a check-box list inside the
''' control, so both live in view state and survive postbacks.
''' </summary>
Public Class SelectableUserControl
    Inherits UserControl

#Region "Members"
    Private _list As CheckBoxList
#End Region

#Region "Properties"
    ''' <summary>
    ''' The check-box list holding the items; created with the control's children.
    ''' </summary>
    Protected ReadOnly Property List As CheckBoxList
        Get
            EnsureChildControls()
            Return _list
        End Get
    End Property

    ''' <summary>
    ''' How many items are selected.
    ''' </summary>
    Public ReadOnly Property SelectedCount As Integer
        Get
            Return GetSelectedListItems().Count
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Puts Items in the list. SelectedValues is a comma-separated list of values to select (empty for
    ''' none); ClearExisting first removes the items already there; SelectAll selects every item.
    ''' </summary>
    Public Sub FillSelectable(ByVal Items As List(Of ListItem), ByVal SelectedValues As String, ByVal ClearExisting As Boolean, ByVal SelectAll As Boolean)
        If ClearExisting Then List.Items.Clear()
        Dim toSelect As New HashSet(Of String)(If(SelectedValues, String.Empty).Split(","c).Select(Function(v) v.Trim()).Where(Function(v) v.Length > 0), StringComparer.OrdinalIgnoreCase)
        If Items IsNot Nothing Then
            For Each source As ListItem In Items
                Dim item As New ListItem(source.Text, source.Value, source.Enabled)
                item.Selected = SelectAll OrElse source.Selected OrElse toSelect.Contains(source.Value)
                List.Items.Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selects the items whose value is in Values; with ClearOthers every other item is deselected.
    ''' </summary>
    Public Sub SetSelectedItemsByValue(ByVal Values As List(Of String), ByVal ClearOthers As Boolean)
        Dim wanted As New HashSet(Of String)(If(Values, New List(Of String)), StringComparer.OrdinalIgnoreCase)
        For Each item As ListItem In List.Items
            If wanted.Contains(item.Value) Then
                item.Selected = True
            ElseIf ClearOthers Then
                item.Selected = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' The selected items, in list order.
    ''' </summary>
    Public Function GetSelectedListItems() As ListItemCollection
        Dim selected As New ListItemCollection()
        For Each item As ListItem In List.Items
            If item.Selected Then selected.Add(item)
        Next
        Return selected
    End Function

    ''' <summary>
    ''' The values of the selected items, in list order.
    ''' </summary>
    Public Function GetSelectedListItemValues() As List(Of String)
        Dim values As New List(Of String)
        For Each item As ListItem In GetSelectedListItems()
            values.Add(item.Value)
        Next
        Return values
    End Function

    ''' <summary>
    ''' The texts of the selected items joined by ", " (what the audit log shows for the control).
    ''' </summary>
    Public Function GetSelectedListItemTextCommaSeparated() As String
        Dim texts As New List(Of String)
        For Each item As ListItem In GetSelectedListItems()
            texts.Add(item.Text)
        Next
        Return String.Join(", ", texts)
    End Function
#End Region

#Region "Protected Methods"
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
        _list = New CheckBoxList() With {.ID = "lstSelectable", .RepeatLayout = RepeatLayout.Flow}
        Controls.Add(_list)
    End Sub
#End Region

End Class
