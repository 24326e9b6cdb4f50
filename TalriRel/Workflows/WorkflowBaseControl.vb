' Abstract base for workflow user controls that keeps CompanyId, CustomerId and WorkflowTypeId in
' ViewState, so they survive postbacks of the hosting page. Subclasses provide the workflow data
' string and the activation steps. A getter read before its setter returns 0, since converting
' Nothing to Integer yields zero.
Option Explicit On
Option Strict On
Imports System.Web.UI
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels

Namespace Workflows
    <Serializable()>
    Public MustInherit Class WorkflowBaseControl
        Inherits UserControl
        Implements IWorkflowUserControl

        Public Property CompanyId As Integer Implements IWorkflowUserControl.CompanyId
            Get
                Return CType(ViewState("CompanyId"), Integer)
            End Get
            Set(ByVal value As Integer)
                ViewState("CompanyId") = value
            End Set
        End Property

        Public Property CustomerId As Integer Implements IWorkflowUserControl.CustomerId
            Get
                Return CType(ViewState("CustomerId"), Integer)
            End Get
            Set(ByVal value As Integer)
                ViewState("CustomerId") = value
            End Set
        End Property

        Public Property WorkflowTypeId As Integer Implements IWorkflowUserControl.WorkflowTypeId
            Get
                Return CType(ViewState("WorkflowTypeId"), Integer)
            End Get
            Set(ByVal value As Integer)
                ViewState("WorkflowTypeId") = value
            End Set
        End Property

        ''' <summary>
        ''' Each subclass decides the content and format of the returned string.
        ''' </summary>
        Public MustOverride Function GetWorkflowData() As String Implements IWorkflowUserControl.GetWorkflowData

        Public MustOverride Sub Activate() Implements IWorkflowUserControl.Activate
        ''' <summary>
        ''' The workflow to edit is identified by a string id, not an integer.
        ''' </summary>
        Public MustOverride Sub ActivateEdit(WorkflowId As String) Implements IWorkflowUserControl.ActivateEdit

    End Class
End Namespace
