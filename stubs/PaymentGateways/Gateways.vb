Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json.Nodes

''' <summary>
''' The gateways: the payments and mandates they are asked to make, kept in a JSON store, and the answers.
''' </summary>
''' <remarks>
''' PayPal:   POST /paypal/v1/payments/payment {transactions: [{amount: {total, currency}}]} → {id, state "created"};
'''           POST /paypal/v1/payments/payment/ID/execute → 400 INSTRUMENT_DECLINED (state "approved" once paid);
'''           GET /paypal/v1/payments/payment/ID.
''' Stripe:   POST /stripe/v1/payment_intents {amount, currency} → {id, status "requires_payment_method"};
'''           POST /stripe/v1/payment_intents/ID/confirm → 402 card_declined (status "succeeded" once paid); GET …/ID.
''' Razorpay: POST /razorpay/v1/orders {amount, currency, receipt} → {id, status "created"};
'''           POST /razorpay/v1/orders/ID/pay → 400 payment failed (status "paid" once paid); GET …/ID.
''' SEPA:     POST /sepa/mandates {publicKey, debtorBankId, entranceCode, language, sequenceType, maxAmount, purchaseId}
'''           → {eMandateId, transactionId, issuerAuthenticationUrl, status "Open"};
'''           POST /sepa/mandates/status {publicKey, eMandateId, transactionId} → {status "Cancelled"} (the debtor's
'''           bank refused), or {status "Success", acceptanceReport {…}} once accepted.
''' EPG:      POST /epg/payments {amount, currency, orderId, callbackUrl} → {tid, status "DECLINED"}; GET /epg/payments/TID.
'''           Once paid, the stand-in posts "tid=TID" to the callbackUrl, as EPG calls the shop back.
''' Tests:    POST /test/pay {id[, debtorIban, debtorAccountName]}: the payment (or SEPA transaction) id becomes paid
'''           (accepted); refused with 403 unless started with --allow-test-payments.
''' </remarks>
Public Class Gateways

    Private ReadOnly _storePath As String
    Private ReadOnly _allowTestPayments As Boolean
    Private ReadOnly _scripts As String
    Private ReadOnly _store As JsonObject

    Public Sub New(storePath As String, allowTestPayments As Boolean, scriptsFolder As String)
        _storePath = storePath
        _allowTestPayments = allowTestPayments
        _scripts = scriptsFolder
        If storePath IsNot Nothing AndAlso File.Exists(storePath) Then
            _store = JsonNode.Parse(File.ReadAllText(storePath)).AsObject()
        Else
            _store = New JsonObject From {{"next", 1}, {"payments", New JsonObject}}
        End If
    End Sub

    ''' <summary>
    ''' A gateway's checkout script, calling back to this stand-in at baseUrl.
    ''' </summary>
    Public Function Script(path As String, baseUrl As String) As String
        Dim gateway = path.Trim("/"c).Split("/"c)(0).ToLowerInvariant()
        Dim file = IO.Path.Combine(_scripts, gateway & ".js")
        If Not {"paypal", "stripe", "razorpay"}.Contains(gateway) OrElse Not IO.File.Exists(file) Then
            Throw New StandInError(404, "not_found", $"No checkout script at {path}.")
        End If
        Return IO.File.ReadAllText(file).Replace("%GATEWAY%", baseUrl & "/" & gateway)
    End Function

    ''' <summary>
    ''' Answers a gateway request.
    ''' </summary>
    Public Function Handle(method As String, path As String, body As JsonObject) As JsonNode
        Dim parts = path.Trim("/"c).Split("/"c)
        Dim route = String.Join("/", parts)
        Select Case True
            Case method = "POST" AndAlso route = "paypal/v1/payments/payment"
                Dim amount = body("transactions")?(0)?("amount")
                Return Create("paypal", "PAYID-", "state", "created", Number(amount?("total")), Text(amount?("currency")), body)
            Case method = "POST" AndAlso route.StartsWith("paypal/v1/payments/payment/") AndAlso parts.Last() = "execute"
                Return Settle(Find(parts(4), "paypal"), 400, "INSTRUMENT_DECLINED", "The buyer's funding instrument was declined.")
            Case method = "POST" AndAlso route = "stripe/v1/payment_intents"
                Return Create("stripe", "pi_", "status", "requires_payment_method", Number(body("amount")) / 100, Text(body("currency")), body)
            Case method = "POST" AndAlso route.StartsWith("stripe/v1/payment_intents/") AndAlso parts.Last() = "confirm"
                Return Settle(Find(parts(3), "stripe"), 402, "card_declined", "Your card was declined.")
            Case method = "POST" AndAlso route = "razorpay/v1/orders"
                Return Create("razorpay", "order_", "status", "created", Number(body("amount")) / 100, Text(body("currency")), body)
            Case method = "POST" AndAlso route.StartsWith("razorpay/v1/orders/") AndAlso parts.Last() = "pay"
                Return Settle(Find(parts(3), "razorpay"), 400, "BAD_REQUEST_ERROR", "Payment failed: the bank declined it.")
            Case method = "POST" AndAlso route = "epg/payments"
                If String.IsNullOrWhiteSpace(Text(body("callbackUrl"))) Then Throw New StandInError(400, "invalid_request", "callbackUrl is needed.")
                Return Create("epg", "EPG", "status", "DECLINED", Number(body("amount")), Text(body("currency")), body)
            Case method = "POST" AndAlso route = "sepa/mandates"
                Return CreateMandate(body)
            Case method = "POST" AndAlso route = "sepa/mandates/status"
                Return MandateStatus(body)
            Case method = "GET" AndAlso parts.Length >= 2 AndAlso {"paypal", "stripe", "razorpay", "epg"}.Contains(parts(0))
                Return Find(parts.Last(), parts(0)).DeepClone()
            Case method = "POST" AndAlso route = "test/pay"
                Return Pay(body)
            Case Else
                Throw New StandInError(404, "not_found", $"No gateway operation {method} {path}.")
        End Select
    End Function

#Region "Payments"

    Private ReadOnly Property Payments As JsonObject
        Get
            Return _store("payments").AsObject()
        End Get
    End Property

    ''' <summary>
    ''' Records a payment the gateway is asked to take, in its unpaid state.
    ''' </summary>
    Private Function Create(gateway As String, prefix As String, stateField As String, unpaid As String, amount As Double, currency As String, request As JsonObject) As JsonNode
        If amount <= 0 Then Throw New StandInError(400, "invalid_amount", "The amount must be more than 0.")
        Dim number = CInt(_store("next"))
        _store("next") = number + 1
        Dim id = prefix & number.ToString("D6")
        Dim payment As New JsonObject From {
            {"id", id}, {"gateway", gateway}, {"amount", Math.Round(amount, 2)}, {"currency", currency.ToUpperInvariant()},
            {stateField, unpaid}, {"paid", False}, {"created", DateTime.UtcNow.ToString("o")}, {"request", request.DeepClone()}}
        If gateway = "epg" Then payment("callbackUrl") = Text(request("callbackUrl"))
        Payments(id) = payment
        Save()
        Return payment.DeepClone()
    End Function

    Private Function Find(id As String, gateway As String) As JsonObject
        Dim payment = TryCast(Payments(id), JsonObject)
        If payment Is Nothing OrElse Text(payment("gateway")) <> gateway Then
            Throw New StandInError(404, "not_found", $"No {gateway} payment {id}.")
        End If
        Return payment
    End Function

    ''' <summary>
    ''' The buyer's attempt to pay: declined, unless a test set the payment paid.
    ''' </summary>
    Private Shared Function Settle(payment As JsonObject, status As Integer, code As String, description As String) As JsonNode
        If Not CBool(payment("paid")) Then Throw New StandInError(status, code, description)
        Return payment.DeepClone()
    End Function

    ''' <summary>
    ''' A test's own call: the payment (or SEPA mandate transaction) becomes paid (accepted).
    ''' </summary>
    Private Function Pay(body As JsonObject) As JsonNode
        If Not _allowTestPayments Then
            Throw New StandInError(403, "forbidden", "Payments are set paid only by tests (start the stand-in with --allow-test-payments).")
        End If
        Dim id = Text(body("id"))
        Dim mandate = TryCast(Mandates(id), JsonObject)
        If mandate IsNot Nothing Then
            mandate("status") = "Success"
            mandate("acceptanceReport") = New JsonObject From {
                {"DebtorIban", If(Text(body("debtorIban")), "")}, {"debtorAccountName", Text(body("debtorAccountName"))},
                {"debtorReference", Text(mandate("request")("purchaseId"))}, {"debtorSignerName", Text(body("debtorAccountName"))},
                {"MaxAmount", Text(mandate("request")("maxAmount"))}, {"creditorId", "NL00ZZZ000000000000"}, {"creditorName", "Creditor"},
                {"creditorCountry", "NL"}, {"eMandateReason", Text(mandate("request")("purchaseId"))}, {"mandateRequestId", Text(mandate("eMandateId"))},
                {"validationReference", "VAL" & id}, {"dateTime", DateTime.UtcNow.ToString("s")}, {"messageId", "MSG" & id},
                {"messageNameId", "pain.012.001.03"}, {"originalMandateId", Text(mandate("eMandateId"))}, {"originalMessageId", "REQ" & id}}
            Save()
            Return mandate.DeepClone()
        End If
        Dim payment = TryCast(Payments(id), JsonObject)
        If payment Is Nothing Then Throw New StandInError(404, "not_found", $"No payment {id}.")
        payment("paid") = True
        Select Case Text(payment("gateway"))
            Case "paypal" : payment("state") = "approved"
            Case "stripe" : payment("status") = "succeeded"
            Case "razorpay" : payment("status") = "paid"
            Case "epg" : payment("status") = "PAID"
        End Select
        Save()
        If Text(payment("gateway")) = "epg" Then payment("callbackStatus") = CallBack(Text(payment("callbackUrl")), id)
        Return payment.DeepClone()
    End Function

    ''' <summary>
    ''' Tells the shop an EPG payment was made, as EPG does: "tid=TID" posted to its callback address.
    ''' </summary>
    Private Shared Function CallBack(url As String, tid As String) As Integer
        Using client As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(30)}
            Dim handler = client.PostAsync(url, New StringContent("tid=" & tid, Encoding.UTF8, "application/x-www-form-urlencoded"))
            Return CInt(handler.GetAwaiter().GetResult().StatusCode)
        End Using
    End Function

#End Region

#Region "SEPA mandates"

    Private ReadOnly Property Mandates As JsonObject
        Get
            If _store("mandates") Is Nothing Then _store("mandates") = New JsonObject
            Return _store("mandates").AsObject()
        End Get
    End Property

    ''' <summary>
    ''' A mandate the debtor is sent to sign at the bank: its ids and the bank's address.
    ''' </summary>
    Private Function CreateMandate(body As JsonObject) As JsonNode
        If String.IsNullOrWhiteSpace(Text(body("publicKey"))) Then Throw New StandInError(400, "invalid_request", "publicKey is needed.")
        Dim number = CInt(_store("next"))
        _store("next") = number + 1
        Dim transaction = "TRX" & number.ToString("D10")
        Dim mandate As New JsonObject From {
            {"eMandateId", "EMD" & number.ToString("D10")}, {"transactionId", transaction}, {"publicKey", Text(body("publicKey"))},
            {"issuerAuthenticationUrl", "https://bank.invalid/authenticate?trxid=" & transaction}, {"status", "Open"}, {"request", body.DeepClone()}}
        Mandates(transaction) = mandate
        Save()
        Return New JsonObject From {{"eMandateId", mandate("eMandateId").DeepClone()}, {"transactionId", transaction},
                                    {"issuerAuthenticationUrl", mandate("issuerAuthenticationUrl").DeepClone()}, {"status", "Open"}}
    End Function

    ''' <summary>
    ''' The mandate's status: refused ("Cancelled") by the debtor's bank unless a test accepted it.
    ''' </summary>
    Private Function MandateStatus(body As JsonObject) As JsonNode
        Dim mandate = TryCast(Mandates(Text(body("transactionId"))), JsonObject)
        If mandate Is Nothing OrElse Text(mandate("eMandateId")) <> Text(body("eMandateId")) OrElse Text(mandate("publicKey")) <> Text(body("publicKey")) Then
            Throw New StandInError(404, "not_found", "No mandate with this transaction, eMandateId and public key.")
        End If
        If Text(mandate("status")) = "Open" Then
            mandate("status") = "Cancelled"
            Save()
        End If
        Dim answer As New JsonObject From {{"eMandateId", mandate("eMandateId").DeepClone()}, {"transactionId", mandate("transactionId").DeepClone()}, {"status", mandate("status").DeepClone()}}
        If mandate("acceptanceReport") IsNot Nothing Then answer("acceptanceReport") = mandate("acceptanceReport").DeepClone()
        Return answer
    End Function

#End Region

    Private Sub Save()
        If _storePath Is Nothing Then Return
        Dim temp = _storePath & ".tmp"
        File.WriteAllText(temp, _store.ToJsonString())
        File.Move(temp, _storePath, True)
    End Sub

    Private Shared Function Text(node As JsonNode) As String
        Return If(node Is Nothing, String.Empty, node.ToString())
    End Function

    Private Shared Function Number(node As JsonNode) As Double
        Dim value As Double
        If node Is Nothing OrElse Not Double.TryParse(node.ToString(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then
            Throw New StandInError(400, "invalid_amount", "The amount is missing or not a number.")
        End If
        Return value
    End Function

End Class
