' Payment-gateway stand-in: this program stands in for the payment gateways the panel's server calls, which
' can't be had on this machine: the SEPA direct-debit eMandate provider (DBCore.SEPA.SEPACore2019, appSetting
' SEPA2019ServiceURL) and EPG (which calls the panel back at checkout.aspx?callback_gw=epg). It keeps the
' payments and mandates it is asked to make in a JSON file. Every payment is answered declined and every
' mandate refused by the debtor's bank: nothing here takes money. Only a test may set one paid, with
' POST /test/pay, and only when the stand-in was started with --allow-test-payments (start.sh never does).

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' The stand-in's entry point and HTTP front.
''' </summary>
''' <remarks>
''' Usage: PaymentGateways --port N [--store FILE] [--allow-test-payments] [--parent-pid N]
''' --port 0 takes a free port; the first line on standard output is "PaymentGateways listening on
''' 127.0.0.1:PORT". Requests and answers are JSON; a refused request gets an HTTP error status and
''' {"code": …, "description": …}. The paths: see Gateways.
''' </remarks>
Public Module Program

    Private ReadOnly Lock As New Object
    Private _gateways As Gateways

    Public Function Main(args As String()) As Integer
        Dim port As Integer? = Nothing
        Dim storePath As String = Nothing
        Dim allowTestPayments As Boolean = False
        Dim parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Select Case args(i)
                    Case "--port" : i += 1 : port = Integer.Parse(args(i))
                    Case "--store" : i += 1 : storePath = Path.GetFullPath(args(i))
                    Case "--allow-test-payments" : allowTestPayments = True
                    Case "--parent-pid" : i += 1 : parentPid = Integer.Parse(args(i))
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 1
            End While
            If port Is Nothing Then Throw New ArgumentException("--port is needed")
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
            Console.Error.WriteLine($"PaymentGateways: {ex.Message}")
            Console.Error.WriteLine("usage: PaymentGateways --port N [--store FILE] [--allow-test-payments] [--parent-pid N]")
            Return 2
        End Try

        _gateways = New Gateways(storePath, allowTestPayments)
        Return HttpStandIn.ServeRequests("PaymentGateways", port.Value, parentPid, AddressOf Serve)
    End Function

    ''' <summary>
    ''' Answers one request with a gateway's JSON answer.
    ''' </summary>
    Private Sub Serve(context As HttpListenerContext)
        Dim request = context.Request
        Dim status = 200
        Dim text As String
        Try
            Dim path = request.Url.AbsolutePath.TrimEnd("/"c)
            Dim body As JsonObject = New JsonObject
            If request.HasEntityBody Then
                Dim raw As String
                Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
                    raw = reader.ReadToEnd()
                End Using
                If raw.Trim().Length > 0 Then
                    body = TryCast(JsonNode.Parse(raw), JsonObject)
                    If body Is Nothing Then Throw New StandInError(400, "invalid_request", "The request body must be a JSON object.")
                End If
            End If
            SyncLock Lock
                text = _gateways.Handle(request.HttpMethod, path, body).ToJsonString()
            End SyncLock
        Catch ex As StandInError
            status = ex.Status
            text = New JsonObject From {{"code", ex.Code}, {"description", ex.Message}}.ToJsonString()
        Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            status = 400
            text = New JsonObject From {{"code", "invalid_request"}, {"description", ex.Message}}.ToJsonString()
        End Try
        HttpStandIn.Reply(context, status, "application/json; charset=utf-8", text)
    End Sub

End Module
