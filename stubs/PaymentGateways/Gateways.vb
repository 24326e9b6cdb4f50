' Payment-gateway stand-in: this program stands in for the SEPA and EPG payment gateways, which can't be had on this machine.

Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json.Nodes

''' <summary>
''' The gateways: the payments and mandates they are asked to make, kept in a JSON store, and the answers.
''' </summary>
''' <remarks>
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
    Private ReadOnly _store As JsonObject

    Public Sub New(storePath As String, allowTestPayments As Boolean)
        _storePath = storePath
        _allowTestPayments = allowTestPayments
        If storePath IsNot Nothing AndAlso File.Exists(storePath) Then
            _store = JsonNode.Parse(File.ReadAllText(storePath)).AsObject()
        Else
            _store = New JsonObject From {{"next", 1}, {"payments", New JsonObject}}
        End If
    End Sub

    ''' <summary>
    ''' Answers a gateway request.
    ''' </summary>
    Public Function Handle(method As String, path As String, body As JsonObject) As JsonNode
        Dim parts = path.Trim("/"c).Split("/"c)
        Dim route = String.Join("/", parts)
        Select Case True
            Case method = "POST" AndAlso route = "epg/payments"
                If String.IsNullOrWhiteSpace(Text(body("callbackUrl"))) Then Throw New StandInError(400, "invalid_request", "callbackUrl is needed.")
                Return Create(Number(body("amount")), Text(body("currency")), body)
            Case method = "POST" AndAlso route = "sepa/mandates"
                Return CreateMandate(body)
            Case method = "POST" AndAlso route = "sepa/mandates/status"
                Return MandateStatus(body)
            Case method = "GET" AndAlso parts.Length >= 2 AndAlso parts(0) = "epg"
                Return Find(parts.Last()).DeepClone()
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
    ''' Records a payment EPG is asked to take, in its unpaid state.
    ''' </summary>
    Private Function Create(amount As Double, currency As String, request As JsonObject) As JsonNode
        If amount <= 0 Then Throw New StandInError(400, "invalid_amount", "The amount must be more than 0.")
        Dim number = CInt(_store("next"))
        _store("next") = number + 1
        Dim id = "EPG" & number.ToString("D6")
        Dim payment As New JsonObject From {
            {"id", id}, {"gateway", "epg"}, {"amount", Math.Round(amount, 2)}, {"currency", currency.ToUpperInvariant()},
            {"status", "DECLINED"}, {"paid", False}, {"created", DateTime.UtcNow.ToString("o")}, {"request", request.DeepClone()},
            {"callbackUrl", Text(request("callbackUrl"))}}
        Payments(id) = payment
        Save()
        Return payment.DeepClone()
    End Function

    Private Function Find(id As String) As JsonObject
        Dim payment = TryCast(Payments(id), JsonObject)
        If payment Is Nothing OrElse Text(payment("gateway")) <> "epg" Then
            Throw New StandInError(404, "not_found", $"No epg payment {id}.")
        End If
        Return payment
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
        payment("status") = "PAID"
        Save()
        payment("callbackStatus") = CallBack(Text(payment("callbackUrl")), id)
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
