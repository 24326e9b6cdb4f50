Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The enabled state a virtualisation host reports for a virtual machine, in the numbering of
    ''' the CIM EnabledState property that Hyper-V uses (2 running, 3 turned off). Callers poll
    ''' VPSProvisioning.GetVirtualMachineState until the machine reaches the state they asked for.
    ''' </summary>
    Public Enum MachineEnabledStates
        Enabled = 2
        Disabled = 3
    End Enum

End Namespace
