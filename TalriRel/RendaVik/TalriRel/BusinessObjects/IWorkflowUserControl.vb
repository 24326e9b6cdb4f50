Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A user control that edits one workflow step of a company's customer: the page sets the company,
    ''' the customer and the workflow type, activates the control for a new workflow or for an existing
    ''' one, and reads the step's data back as text to store with the workflow.
    ''' </summary>
    Public Interface IWorkflowUserControl

        ''' <summary>The company the workflow belongs to.</summary>
        Property CompanyId As Integer

        ''' <summary>The customer the workflow runs for.</summary>
        Property CustomerId As Integer

        ''' <summary>The kind of workflow the control edits.</summary>
        Property WorkflowTypeId As Integer

        ''' <summary>The data the user entered, as the text stored with the workflow.</summary>
        Function GetWorkflowData() As String

        ''' <summary>Prepares the control for a new workflow.</summary>
        Sub Activate()

        ''' <summary>Prepares the control to edit the stored workflow WorkflowId.</summary>
        Sub ActivateEdit(WorkflowId As String)

    End Interface

End Namespace
