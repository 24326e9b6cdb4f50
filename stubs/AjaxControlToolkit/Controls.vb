' Stand-in for the AjaxControlToolkit Web Forms control library, which no package registry here serves.
' Only the controls and members the panel calls: an accordion of panes and a container of tab panels.
' Each pane or tab is a child control of its container, so it gets its ID and ClientID as usual.

Imports System.Collections.ObjectModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit

    ''' <summary>
    ''' The panes or tabs of a container: adding one makes it a child control of the container.
    ''' </summary>
    Public Class ChildControlCollection(Of T As Control)
        Inherits Collection(Of T)

        Private ReadOnly _owner As Control

        Public Sub New(owner As Control)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            _owner.Controls.AddAt(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            _owner.Controls.Remove(Me(index))
            MyBase.RemoveItem(index)
        End Sub
    End Class

    ''' <summary>A pane of an accordion.</summary>
    Public Class AccordionPane
        Inherits WebControl
    End Class

    ''' <summary>
    ''' Panes of which one, the selected one, is open.
    ''' </summary>
    Public Class Accordion
        Inherits WebControl
        Implements INamingContainer

        Public Sub New()
            Panes = New ChildControlCollection(Of AccordionPane)(Me)
        End Sub

        ''' <summary>The panes, in order.</summary>
        Public ReadOnly Property Panes As ChildControlCollection(Of AccordionPane)

        ''' <summary>The index of the open pane.</summary>
        Public Property SelectedIndex As Integer
    End Class

    ''' <summary>A tab of a tab container.</summary>
    Public Class TabPanel
        Inherits WebControl
    End Class

    ''' <summary>
    ''' Tab panels of which one is shown.
    ''' </summary>
    Public Class TabContainer
        Inherits WebControl
        Implements INamingContainer

        Public Sub New()
            Tabs = New ChildControlCollection(Of TabPanel)(Me)
        End Sub

        ''' <summary>The tabs, in order.</summary>
        Public ReadOnly Property Tabs As ChildControlCollection(Of TabPanel)
    End Class

End Namespace
