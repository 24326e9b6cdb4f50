Imports System.Data.SqlClient
Imports System.Net.Mail

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' E-mails to a customer about the customer's subscriptions, sent through the SMTP settings of
    ''' web.config (system.net/mailSettings). The sender is the company's SupportEmail, else the
    ''' provider's, else the "from" address of the SMTP settings.
    ''' </summary>
    Public Class SubscriptionEmails

        Private ReadOnly _companyId As Integer
        Private ReadOnly _customerId As Integer

        ''' <summary>
        ''' E-mails from a company to one of its customers.
        ''' </summary>
        Public Sub New(ByVal CompanyId As Object, ByVal CustomerId As Object)
            _companyId = General.ToInt(CompanyId)
            _customerId = General.ToInt(CustomerId)
        End Sub

        ''' <summary>
        ''' Tells the customer that the quantity of a reseller-hosting (miscellaneous product)
        ''' subscription changed. Nothing is sent when the customer has no e-mail address.
        ''' </summary>
        Public Sub ResellerHostingQuantityUpdatedEmail(ByVal AccountId As Object, ByVal SubscriptionName As String, ByVal NewQuantity As Integer, ByVal OldQuantity As Integer)
            Dim name As String = If(SubscriptionName, String.Empty)
            Dim subject As String = "Subscription quantity updated: " & name
            Dim body As New Text.StringBuilder()
            body.Append("<p>The quantity of your subscription <b>").Append(HttpUtility.HtmlEncode(name)).Append("</b>")
            body.Append(" (account ").Append(HttpUtility.HtmlEncode(General.ToText(AccountId))).Append(")")
            body.Append(" has been changed from ").Append(OldQuantity).Append(" to ").Append(NewQuantity).Append(".</p>")
            If NewQuantity > OldQuantity Then
                body.Append("<p>The added units are billed on a new invoice for the rest of the current billing period.</p>")
            Else
                body.Append("<p>Any credit for the removed units has been added to your account.</p>")
            End If
            Send(subject, body.ToString())
        End Sub

        ''' <summary>
        ''' Sends an HTML e-mail to the customer.
        ''' </summary>
        Private Sub Send(ByVal Subject As String, ByVal HtmlBody As String)
            Dim recipient As String = String.Empty
            Dim greetingName As String = String.Empty
            Using customer As SqlDataReader = Clients.GetCustomerByCustomerId(_customerId)
                If Not customer.Read() Then
                    Throw New DataException("No record found: customer " & _customerId & ".")
                End If
                recipient = General.ToText(customer("PrimaryEmail")).Trim()
                greetingName = (General.ToText(customer("FirstName")) & " " & General.ToText(customer("LastName"))).Trim()
            End Using
            If recipient.Length = 0 Then Return

            Dim companyName As String = String.Empty
            Dim sender As String = String.Empty
            Using company As SqlDataReader = SystemSettings.GetCompany(_companyId)
                If company.Read() Then
                    companyName = General.ToText(company("CName"))
                    sender = General.ToText(company("SupportEmail")).Trim()
                End If
            End Using
            If sender.Length = 0 AndAlso _companyId <> 1 Then
                sender = General.ToText(General.ExecuteScalar(Nothing, "SELECT SupportEmail FROM HB_tblCompanies WHERE CompanyId = 1")).Trim()
            End If
            Dim smtp As System.Net.Configuration.SmtpSection = TryCast(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), System.Net.Configuration.SmtpSection)
            If sender.Length = 0 AndAlso smtp IsNot Nothing Then sender = If(smtp.From, String.Empty).Trim()
            If sender.Length = 0 Then
                Throw New InvalidOperationException("No sender address: set the company's SupportEmail or the SMTP ""from"" address.")
            End If

            Using message As New MailMessage()
                message.From = New MailAddress(sender, companyName)
                message.To.Add(New MailAddress(recipient, greetingName))
                message.Subject = Subject
                message.IsBodyHtml = True
                message.Body = "<p>Dear " & HttpUtility.HtmlEncode(If(greetingName.Length = 0, "customer", greetingName)) & ",</p>" &
                               HtmlBody &
                               "<p>" & HttpUtility.HtmlEncode(companyName) & "</p>"
                Using client As New SmtpClient()
                    ' Mono's SmtpClient reads only the network settings of the section; the pickup
                    ' folder (mail written as .eml files) is applied here.
                    If smtp IsNot Nothing AndAlso smtp.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                        client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                        client.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation
                        If Not String.IsNullOrEmpty(client.PickupDirectoryLocation) Then System.IO.Directory.CreateDirectory(client.PickupDirectoryLocation)
                    End If
                    client.Send(message)
                End Using
            End Using
        End Sub

    End Class

End Namespace
