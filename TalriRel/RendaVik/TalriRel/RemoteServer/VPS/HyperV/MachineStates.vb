Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' A virtual machine's state as the host reports it (VPSProvisioning.GetVirtualMachineState) and the
    ''' state changes the panel asks for (VPSProvisioning.SetVirtualMachineState). The numbers are the
    ''' Hyper-V ones: a reported state is the machine's enabled state (2 running, 3 off, 32768 paused, 32769
    ''' saved), a requested change is the state-change request (2 start, 3 turn off, 4 guest shutdown, 11 reset).
    ''' </summary>
    Public Enum MachineRequestStates
        ''' <summary>Running; as a request, start (or resume) the machine.</summary>
        Enabled = 2
        ''' <summary>Turn the machine off at once, as pulling its power.</summary>
        TurnOff = 3
        ''' <summary>Stop the machine at once, on every platform: the same request as TurnOff.</summary>
        StopVirtualMachine = 3
        ''' <summary>Ask the guest to shut down; the machine must be running.</summary>
        ShutDown = 4
        ''' <summary>Reset a running machine.</summary>
        Reset = 11
    End Enum

    ''' <summary>
    ''' The state a VPS is meant to reach (VPSHelper.CheckNUpdateVPSState), compared with the state the host
    ''' reports, so its numbers are the reported ones of MachineRequestStates.
    ''' </summary>
    Public Enum RequestedState
        Running = 2
        Off = 3
        Paused = 32768
        Saved = 32769
    End Enum

End Namespace
