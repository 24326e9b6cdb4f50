Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The state of a group job in the job table. A Pending, Running or Waiting job still blocks a
    ''' new job on the same object. The member name is also the resource key of the state's text.
    ''' A job ends Completed when every item was done, Failed when any item failed.
    ''' </summary>
    Public Enum GroupOperationStatus
        Pending = 1
        Running = 2
        Waiting = 3
        Completed = 4
        Failed = 5
    End Enum

End Namespace
