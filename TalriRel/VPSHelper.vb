Imports Microsoft.VisualBasic
Imports RendaVik.TalriRel.DBCore
Imports System.Web
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.RemoteServer.VPS.HyperV

''' <summary>
''' Shared helpers for VPS pages: license and provider gates built on session values, and a polling
''' routine that waits for a virtual machine to reach a state and records the outcome.
''' </summary>
Public Class VPSHelper
    ''' <summary>
    ''' The employee counts as a provider only when its CompanyId is 1; any lookup error leaves the
    ''' default 0 and so returns False.
    ''' </summary>
    Public Shared Function IsProvider(EmployeeId As String) As Boolean
        Dim compId As String = "0"
        Dim sdr As SqlDataReader = Nothing
        Try
            sdr = SystemSettings.GetEmployeeById(EmployeeId)
            sdr.Read()
            compId = sdr("CompanyId")
        Catch ex As Exception

        Finally
            If sdr IsNot Nothing Then sdr.Close()
        End Try
        Return compId = "1"
    End Function
    Public Shared Sub VPSLicenseAndProviderOnlyAccessChecks(Page As System.Web.UI.Page)
        VPSLicenseChecks(Page)
        ' Response.Redirect with one argument ends the response, so this check only runs when the
        ' license checks let the request through.
        If HttpContext.Current.Session("CompanyId") <> "1" Then
            Page.Response.Redirect("~/Auth/Stop.aspx")
        End If
    End Sub
    Public Shared Sub VPSLicenseChecks(Page As System.Web.UI.Page)
        If Page.Request.RawUrl.ToLower().Contains("/client/") Then
            ' Session VPS holds two Boolean strings joined by a bar, for example True|False. The
            ' first must be True to reach any VPS page, and a True second part sends the user to
            ' the licenses page below.
            If Not CBool(HttpContext.Current.Session("VPS").ToString().Split("|")(0)) Then
                Page.Response.Redirect("~/Auth/Stop.aspx")
            ElseIf (HttpContext.Current.Session("EmployeeId") = "-1") And (HttpContext.Current.Session("MdlInfo")(5)) = "0" Then
                Page.Response.Redirect("~/Auth/Stop.aspx")
            ElseIf (HttpContext.Current.Session("EmployeeId") <> "-1") And (HttpContext.Current.Session("HMdlInfo")(5)) = "0" Then
                Page.Response.Redirect("~/Auth/Stop.aspx")
            End If
        Else
            If Not CBool(HttpContext.Current.Session("VPS").ToString().Split("|")(0)) Then
                Page.Response.Redirect("~/Auth/Stop.aspx")
            ElseIf (HttpContext.Current.Session("MdlInfo")(5)) = "0" Then
                Page.Response.Redirect("~/Auth/Stop.aspx")
            End If
        End If

        If HttpContext.Current.Session("VPS").ToString().Split("|")(1) Then
            Page.Response.Redirect("~/PCC/System/Licenses.aspx?E=1")
        End If
    End Sub
    Public Shared Function CheckNUpdateVPSState(VPSIdOrVMId As String, RequestedVPSState As RequestedState) As VPSAccount
        Dim vps As New VPSAccount(VPSIdOrVMId)
        Dim vpsProvision As New VPSProvisioning(vps.VPSServerId)
        ' A Running request is waited on as Off, and a Paused request as Saved.
        If RequestedVPSState = RequestedState.Running Then
            RequestedVPSState = RequestedState.Off
        ElseIf RequestedVPSState = RequestedState.Paused Then
            RequestedVPSState = RequestedState.Saved
        End If
        Dim currentState As MachineRequestStates = vpsProvision.GetVirtualMachineState(vps.VMID)
        Dim i As Integer = 0
        ' When the machine already matches, the loop never runs and the VPS is recorded as On with
        ' an empty description.
        Dim vpsStateOpt As VPSAccount.VPSStateOptions = VPSAccount.VPSStateOptions.On
        Dim vpsStateDescOpt As String = ""
        While RequestedVPSState <> currentState
            If vps.CurrentJobInstanceId <> "" Then
                Dim jd As ConcreteJob = vpsProvision.GetJobDetails(vps.CurrentJobInstanceId)
                If Not jd Is Nothing Then
                    ' A nonzero job error code stops the wait with an Error state. A finished job
                    ' with code 0 stops it with On, even if the machine state still differs.
                    If jd.ErrorCode <> "0" Then
                        vpsStateOpt = VPSAccount.VPSStateOptions.Error
                        vpsStateDescOpt = jd.ErrorCode & " " & jd.ErrorDescription
                        Exit While
                    ElseIf jd.ErrorCode = "0" And jd.PercentComplete = 100 Then
                        vpsStateOpt = VPSAccount.VPSStateOptions.On
                        vpsStateDescOpt = ""
                        Exit While
                    End If
                End If
            End If
            Threading.Thread.Sleep(20000)
            i += 1
            currentState = vpsProvision.GetVirtualMachineState(vps.VMID)
            ' i counts 20-second sleeps, so the wait gives up after the tenth, about 200 seconds,
            ' with an Error state.
            If i > 9 Then
                vpsStateOpt = VPSAccount.VPSStateOptions.Error
                vpsStateDescOpt = Resources.Content.HVServer86
                Exit While
            End If
        End While
        vps.VPSState = vpsStateOpt
        vps.VPSStateDescription = vpsStateDescOpt
        ' The job id is cleared and the record committed on every exit from the loop.
        vps.CurrentJobInstanceId = ""
        vps.Commit(Nothing)
        Return vps
    End Function
End Class
