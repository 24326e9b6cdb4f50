' Defines an abstract user control base that fixes the dropdown surface each subclass must
' implement: the option list, reading and writing the selection, the item count, display and
' postback settings, and clearing.
Imports System.Collections.Generic
Imports System.Web.UI.WebControls

Public MustInherit Class VirtualDropDownListControl
    Inherits System.Web.UI.UserControl

    Public MustOverride Property AutoPostBack() As Boolean
    Public MustOverride Property Enabled() As Boolean
    Public MustOverride Property PlaceHolderText() As String
    Public MustOverride Property Options() As List(Of Object)
    Public MustOverride Property SelectedValue() As String
    Public MustOverride ReadOnly Property SelectedItem() As ListItem
    Public MustOverride ReadOnly Property ItemsCount() As Integer
    Public MustOverride Sub ClearItems()

End Class
