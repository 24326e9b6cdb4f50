Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore.SEPA

    ''' <summary>
    ''' The client of the SEPA direct-debit (eMandate) gateway of 2019: it asks the gateway at the
    ''' address of the "SEPA2019ServiceURL" appSetting for the status of a mandate the debtor was sent
    ''' to sign at the bank. Every request names the creditor's public key.
    ''' </summary>
    ''' <remarks>
    ''' Request: POST {SEPA2019ServiceURL}mandates/status with the JSON body
    ''' {"publicKey": …, "eMandateId": …, "transactionId": …}. Answer: the gateway's JSON status, passed
    ''' back as it came: "status" (Open, Pending, Success, Failure, Expired, Cancelled) and, once the
    ''' bank accepted the mandate, "acceptanceReport" (the debtor's DebtorIban, debtorAccountName,
    ''' debtorReference, debtorSignerName, MaxAmount, the creditor's creditorId, creditorName,
    ''' creditorCountry, eMandateReason, mandateRequestId, validationReference, dateTime and the message
    ''' ids messageId, messageNameId, originalMandateId, originalMessageId).
    ''' </remarks>
    Public Class SEPACore2019

        ''' <summary>
        ''' The appSetting that holds the gateway's address.
        ''' </summary>
        Public Const ServiceUrlSetting As String = "SEPA2019ServiceURL"

        Private ReadOnly _publicKey As String

        ''' <summary>
        ''' A client for the creditor with this public key.
        ''' </summary>
        Public Sub New(ByVal PublicKey As String)
            If String.IsNullOrWhiteSpace(PublicKey) Then
                Throw New ArgumentException("The SEPA gateway needs the creditor's public key.", NameOf(PublicKey))
            End If
            _publicKey = PublicKey.Trim()
        End Sub

        ''' <summary>
        ''' The gateway's status answer (JSON text) for the mandate and the transaction that sent the
        ''' debtor to the bank. A gateway that refuses the request or cannot be reached throws.
        ''' </summary>
        Public Function GetMandateStatus(ByVal EMandateId As String, ByVal TransactionId As String) As String
            If String.IsNullOrWhiteSpace(TransactionId) Then
                Throw New ArgumentException("The mandate's transaction id is missing.", NameOf(TransactionId))
            End If
            Dim body As New JObject From {
                {"publicKey", _publicKey},
                {"eMandateId", If(EMandateId, String.Empty).Trim()},
                {"transactionId", TransactionId.Trim()}}
            Return JsonHttp.Post(ServiceUrl() & "mandates/status", body)
        End Function

        ''' <summary>
        ''' The gateway's address from web.config, ending with "/". Throws when it is not set.
        ''' </summary>
        Private Shared Function ServiceUrl() As String
            Dim url As String = General.RequiredAppSetting(ServiceUrlSetting, "the SEPA gateway's address")
            url = url.Trim()
            If Not url.EndsWith("/", StringComparison.Ordinal) Then url &= "/"
            Return url
        End Function

    End Class

End Namespace
