Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' The progress of a job a host runs for a request (a state change of a virtual machine), as read by
    ''' VPSProvisioning.GetJobDetails.
    ''' </summary>
    Public Class ConcreteJob

        ''' <summary>
        ''' The job's error code as text: "0" while it is running or when it ended well.
        ''' </summary>
        Public ReadOnly Property ErrorCode As String

        ''' <summary>
        ''' What went wrong, when ErrorCode is not "0".
        ''' </summary>
        Public ReadOnly Property ErrorDescription As String

        ''' <summary>
        ''' How much of the job is done, 0 to 100.
        ''' </summary>
        Public ReadOnly Property PercentComplete As Integer

        Friend Sub New(ByVal ErrorCode As String, ByVal ErrorDescription As String, ByVal PercentComplete As Integer)
            Me.ErrorCode = ErrorCode
            Me.ErrorDescription = ErrorDescription
            Me.PercentComplete = PercentComplete
        End Sub

    End Class

End Namespace
