Imports System.IO
Imports WebpayClient = webpay.client.Webpay
Imports Xunit

''' <summary>
''' The Webpay client library (webpay.client) against the gateway stand-in, which declines every transaction:
''' a purchase and its answer, the next server taking it when the first does not resolve, and Webpay.doExecute's
''' way out when the connection drops before the completion's answer (up to 3 STATUS requests for the
''' transaction's reference).
''' </summary>
<Collection(WebpayGatewayFixture.Collection)>
Public Class WebpayClientTests

    Private ReadOnly _webpay As WebpayGatewayFixture

    Public Sub New(webpay As WebpayGatewayFixture)
        _webpay = webpay
    End Sub

    ''' <summary>A client for the stand-in with a purchase set up.</summary>
    Private Function Purchase(gateway As StandInProcess) As WebpayClient
        Dim client = _webpay.Client(gateway)
        client.setValue("TRANSACTIONTYPE", "PURCHASE")
        client.setValue("TOTALAMOUNT", "10.00")
        client.setValue("CARDDATA", "4111111111111111")
        client.setValue("CARDEXPIRYDATE", "1230")
        Return client
    End Function

    ''' <summary>The lines "&lt;reference&gt; … dropped" of the stand-in, once its line "&lt;reference&gt; PURCHASE declined" is in.</summary>
    Private Shared Function Drops(gateway As StandInProcess, reference As String) As String()
        Assert.True(gateway.WaitForOutput($"{reference} PURCHASE declined"), gateway.Output)
        Return gateway.Output.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Where(Function(line) line.StartsWith(reference & " ") AndAlso line.EndsWith(" dropped")).ToArray()
    End Function

    <Fact>
    Public Sub PurchaseComesBackDeclined()
        Dim client = Purchase(_webpay.Gateway)
        client.execute()

        Assert.Equal({"TXNREFERENCE", "RESULT", "RESPONSECODE", "RESPONSETEXT", "SERVERKEEPALIVE"}, client.ResponseNames)
        Assert.Equal("1", client.getValue("RESULT"))
        Assert.Equal("05", client.getValue("RESPONSECODE"))
        Assert.Equal("DECLINED", client.getValue("RESPONSETEXT"))
        Dim reference = client.getValue("TXNREFERENCE")
        Assert.Contains($"{reference} PURCHASE started", _webpay.Gateway.Output)
        Assert.Empty(Drops(_webpay.Gateway, reference))
    End Sub

    ''' <summary>The first server's name does not resolve: the next server of the list takes the purchase.</summary>
    <Fact>
    Public Sub UnresolvableFirstServerFailsOverToTheNext()
        Dim client = Purchase(_webpay.Gateway)
        client.setServers("no-such-gateway.invalid;localhost")
        client.execute()

        Assert.Equal("DECLINED", client.getValue("RESPONSETEXT"))
    End Sub

    ''' <summary>The connection drops instead of the completion's answer: a STATUS request gets the declined result.</summary>
    <Fact>
    Public Sub DroppedCompletionIsRecoveredThroughStatus()
        Using gateway = _webpay.StartGateway("--drop-results 1")
            Dim client = Purchase(gateway)
            client.execute()

            Assert.Equal("1", client.getValue("RESULT"))
            Assert.Equal("05", client.getValue("RESPONSECODE"))
            Assert.Equal("DECLINED", client.getValue("RESPONSETEXT"))
            Dim reference = client.getValue("TXNREFERENCE")
            Assert.Equal({$"{reference} completion dropped"}, Drops(gateway, reference))
        End Using
    End Sub

    ''' <summary>The connection drops on the completion and on the 3 STATUS requests after it: execute gives up with
    ''' the IOException and keeps the reference (a 4th STATUS request would have had the answer); run again, the
    ''' client, its request a STATUS one now, gets the result.</summary>
    <Fact>
    Public Sub GivesUpAfterThreeDroppedStatusRequests()
        Using gateway = _webpay.StartGateway("--drop-results 4")
            Dim client = Purchase(gateway)
            Assert.ThrowsAny(Of IOException)(Sub() client.execute())
            Dim reference = client.getValue("TXNREFERENCE")
            Assert.NotNull(reference)
            Assert.Null(client.getValue("RESULT"))

            client.execute()
            Assert.Equal("DECLINED", client.getValue("RESPONSETEXT"))
            Assert.Equal({$"{reference} completion dropped", $"{reference} STATUS dropped", $"{reference} STATUS dropped",
                          $"{reference} STATUS dropped"}, Drops(gateway, reference))
        End Using
    End Sub

End Class
