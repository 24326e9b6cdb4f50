Imports System.Data.SqlClient
Imports System.Globalization

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' E-mails to a customer about the customer's subscriptions: a new subscription with its invoice, and a
    ''' change of a subscription's state.
    ''' </summary>
    Partial Public Class SubscriptionEmails

        ''' <summary>
        ''' Tells the customer about a new subscription and sends its invoice: each line with its period, units
        ''' and amount, the tax and the total. Nothing is sent when the customer has no e-mail address; an
        ''' invoice that is not the company's throws.
        ''' </summary>
        Public Sub SubscriptionCreatedEmail(ByVal SubscriptionName As String, ByVal InvoiceId As Integer)
            Dim body As New Text.StringBuilder()
            body.Append("<p>Your subscription <b>").Append(HttpUtility.HtmlEncode(If(SubscriptionName, String.Empty))).Append("</b> has been ordered")
            body.Append(" and is being set up. Invoice ").Append(InvoiceId).Append(":</p><table>")
            Dim currency As String
            Dim total As Double
            Using invoice As SqlDataReader = Billing.GetInvoice(InvoiceId, _companyId)
                If Not invoice.Read() Then Throw New DataException("No record found: invoice " & InvoiceId & " of company " & _companyId & ".")
                currency = General.ToText(invoice("CurrencySymbol"))
                total = Billing.ToDouble(invoice("Amount"))
            End Using
            Dim net As Double = 0
            Using lines As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT InvoicedFromDate, InvoicedToDate, Quantity, Price, SetupFee FROM HB_tblInvoiceDetails WHERE InvoiceId = @InvoiceId ORDER BY Id",
                General.Param("@InvoiceId", InvoiceId))
                While lines.Read()
                    Dim amount As Double = Billing.ToDouble(lines("Price")) * CInt(lines("Quantity")) + Billing.ToDouble(lines("SetupFee"))
                    net += amount
                    body.Append("<tr><td>").Append(Period(lines("InvoicedFromDate"), lines("InvoicedToDate"))).Append("</td><td>")
                    body.Append(CInt(lines("Quantity"))).Append(" x ").Append(HttpUtility.HtmlEncode(Money(currency, Billing.ToDouble(lines("Price")))))
                    If Billing.ToDouble(lines("SetupFee")) > 0 Then body.Append(" + set-up ").Append(HttpUtility.HtmlEncode(Money(currency, Billing.ToDouble(lines("SetupFee")))))
                    body.Append("</td><td>").Append(HttpUtility.HtmlEncode(Money(currency, amount))).Append("</td></tr>")
                End While
            End Using
            body.Append("<tr><td colspan=""2"">Tax</td><td>").Append(HttpUtility.HtmlEncode(Money(currency, Math.Round(total - net, 2)))).Append("</td></tr>")
            body.Append("<tr><td colspan=""2""><b>Total</b></td><td><b>").Append(HttpUtility.HtmlEncode(Money(currency, total))).Append("</b></td></tr></table>")
            Send("New subscription: " & If(SubscriptionName, String.Empty), body.ToString())
        End Sub

        ''' <summary>
        ''' Tells the customer that a subscription is being suspended, resumed or cancelled (the action's name),
        ''' and why when comments are given.
        ''' </summary>
        Public Sub SubscriptionStatusEmail(ByVal SubscriptionName As String, ByVal ActionName As String, ByVal Comments As String)
            Dim what As String
            Select Case If(ActionName, String.Empty)
                Case "Suspend" : what = "is being suspended"
                Case "UnSuspend" : what = "is being resumed"
                Case Else : what = "is being cancelled"
            End Select
            Dim body As String = "<p>Your subscription <b>" & HttpUtility.HtmlEncode(If(SubscriptionName, String.Empty)) & "</b> " & what & ".</p>"
            If Not String.IsNullOrWhiteSpace(Comments) Then body &= "<p>" & HttpUtility.HtmlEncode(Comments.Trim()) & "</p>"
            Send("Subscription " & If(SubscriptionName, String.Empty) & " " & what, body)
        End Sub

        Private Shared Function Money(ByVal Symbol As String, ByVal Amount As Double) As String
            Return Symbol & Amount.ToString("0.00", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Period(ByVal FromDate As Object, ByVal ToDate As Object) As String
            If IsDBNull(FromDate) OrElse IsDBNull(ToDate) Then Return String.Empty
            Return CDate(FromDate).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " to " & CDate(ToDate).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
