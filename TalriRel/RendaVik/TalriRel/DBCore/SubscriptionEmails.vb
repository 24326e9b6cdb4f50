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
        ''' E-mails to the company itself (its sales desk): notices of new sales leads.
        ''' </summary>
        Public Sub New(ByVal CompanyId As Object)
            Me.New(CompanyId, 0)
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
        ''' Welcomes a new customer and names the login it signs in with (never the password).
        ''' </summary>
        Public Sub CustomerWelcomeEmail(ByVal Login As String)
            Send("Welcome", "<p>Your account has been created. You sign in to the control panel with the login <b>" &
                 HttpUtility.HtmlEncode(If(Login, String.Empty)) & "</b> and the password you were given.</p>")
        End Sub

        ''' <summary>
        ''' Tells the customer that its account and services were suspended (Suspended True) or
        ''' resumed, and why when a reason is given.
        ''' </summary>
        Public Sub AccountStatusEmail(ByVal Suspended As Boolean, ByVal Reason As String)
            Dim body As String = If(Suspended,
                "<p>Your account and its services have been suspended.</p>",
                "<p>Your account and its services have been resumed and are available again.</p>")
            If Not String.IsNullOrWhiteSpace(Reason) Then body &= "<p>Reason: " & HttpUtility.HtmlEncode(Reason.Trim()) & "</p>"
            Send(If(Suspended, "Account suspended", "Account resumed"), body)
        End Sub

        ''' <summary>
        ''' Tells the company's sales desk about a new sales lead, with a link to the lead's page.
        ''' </summary>
        Public Sub NewLeadNotificationEmail(ByVal LeadDateCreated As Object, ByVal LeadSubject As String, ByVal LeadDescription As String, ByVal DetailLink As String)
            Dim body As New Text.StringBuilder()
            body.Append("<p>A new sales lead came in on ").Append(HttpUtility.HtmlEncode(General.ToText(LeadDateCreated))).Append(".</p>")
            AppendLine(body, "Subject", LeadSubject)
            AppendLine(body, "Description", LeadDescription)
            body.Append("<p><a href=""").Append(HttpUtility.HtmlAttributeEncode(If(DetailLink, String.Empty))).Append(""">Open the lead</a></p>")
            SendToCompany("New sales lead: " & If(LeadSubject, String.Empty), body.ToString())
        End Sub

        ''' <summary>
        ''' Tells the company's sales desk that someone asked to sign up for Teams calling, with every
        ''' detail of the request and a link to the lead's page.
        ''' </summary>
        Public Sub TeamsCallingSignupRequestEmail(ByVal LeadDateCreated As Object, ByVal LeadSubject As String, ByVal LeadDescription As String, ByVal DetailLink As String,
                                                  ByVal LeadFirstName As String, ByVal LeadLastName As String, ByVal LeadEmail As String, ByVal LeadMobilePhone As String,
                                                  ByVal LeadCompanyName As String, ByVal LeadAddress1 As String, ByVal LeadAddress2 As String, ByVal LeadCity As String,
                                                  ByVal LeadZIPPostalCode As String, ByVal LeadWebsite As String, ByVal VAT As String, ByVal ChamberOfCommerce As String,
                                                  ByVal IPCountry As String)
            Dim body As New Text.StringBuilder()
            body.Append("<p>A Teams calling sign-up request came in on ").Append(HttpUtility.HtmlEncode(General.ToText(LeadDateCreated))).Append(".</p>")
            AppendLine(body, "Subject", LeadSubject)
            AppendLine(body, "Name", (If(LeadFirstName, String.Empty) & " " & If(LeadLastName, String.Empty)).Trim())
            AppendLine(body, "E-mail", LeadEmail)
            AppendLine(body, "Phone", LeadMobilePhone)
            AppendLine(body, "Company", LeadCompanyName)
            AppendLine(body, "Address", String.Join(", ", {LeadAddress1, LeadAddress2, LeadZIPPostalCode, LeadCity}.Where(Function(part) Not String.IsNullOrWhiteSpace(part))))
            AppendLine(body, "Website", LeadWebsite)
            AppendLine(body, "VAT", VAT)
            AppendLine(body, "Chamber of Commerce", ChamberOfCommerce)
            AppendLine(body, "Country of the request's address", IPCountry)
            AppendLine(body, "Description", LeadDescription)
            body.Append("<p><a href=""").Append(HttpUtility.HtmlAttributeEncode(If(DetailLink, String.Empty))).Append(""">Open the lead</a></p>")
            SendToCompany("Teams calling sign-up: " & (If(LeadFirstName, String.Empty) & " " & If(LeadLastName, String.Empty)).Trim(), body.ToString())
        End Sub

        Private Shared Sub AppendLine(ByVal Body As Text.StringBuilder, ByVal Label As String, ByVal Value As String)
            If String.IsNullOrWhiteSpace(Value) Then Return
            Body.Append("<p><b>").Append(HttpUtility.HtmlEncode(Label)).Append(":</b> ").Append(HttpUtility.HtmlEncode(Value.Trim()).Replace("\n", "<br/>")).Append("</p>")
        End Sub

        ''' <summary>
        ''' Sends an HTML e-mail to the company: to its SalesEmail, else its SupportEmail, else the
        ''' provider's SupportEmail, else the "from" address of the SMTP settings (the panel's mailbox).
        ''' </summary>
        Private Sub SendToCompany(ByVal Subject As String, ByVal HtmlBody As String)
            Dim recipient As String = General.ToText(General.ExecuteScalar(Nothing,
                "SELECT CASE WHEN SalesEmail <> N'' THEN SalesEmail ELSE SupportEmail END FROM HB_tblCompanies WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", _companyId))).Trim()
            If recipient.Length = 0 Then
                recipient = General.ToText(General.ExecuteScalar(Nothing, "SELECT SupportEmail FROM HB_tblCompanies WHERE CompanyId = 1")).Trim()
            End If
            If recipient.Length = 0 Then recipient = SmtpFrom()
            If recipient.Length = 0 Then Throw New InvalidOperationException("No address to send the notice to: set the company's SalesEmail or the SMTP ""from"" address.")
            Deliver(recipient, String.Empty, Subject, HtmlBody)
        End Sub

        ''' <summary>
        ''' Sends an HTML e-mail to the customer.
        ''' </summary>
        Private Sub Send(ByVal Subject As String, ByVal HtmlBody As String)
            Dim recipient As String = String.Empty
            Dim greetingName As String = String.Empty
            Using customer As SqlDataReader = Clients.GetCustomerByCustomerId(_customerId)
                customer.Read()
                recipient = General.ToText(customer("PrimaryEmail")).Trim()
                greetingName = (General.ToText(customer("FirstName")) & " " & General.ToText(customer("LastName"))).Trim()
            End Using
            If recipient.Length = 0 Then Return

            Deliver(recipient, greetingName, Subject,
                    "<p>Dear " & HttpUtility.HtmlEncode(If(greetingName.Length = 0, "customer", greetingName)) & ",</p>" & HtmlBody)
        End Sub

        Private Shared Function SmtpFrom() As String
            Dim smtp As System.Net.Configuration.SmtpSection = TryCast(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), System.Net.Configuration.SmtpSection)
            If smtp Is Nothing Then Return String.Empty
            Return If(smtp.From, String.Empty).Trim()
        End Function

        ''' <summary>
        ''' Sends an HTML e-mail from the company, signed with its name.
        ''' </summary>
        Private Sub Deliver(ByVal Recipient As String, ByVal RecipientName As String, ByVal Subject As String, ByVal HtmlBody As String)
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
            If sender.Length = 0 Then sender = SmtpFrom()
            If sender.Length = 0 Then
                Throw New InvalidOperationException("No sender address: set the company's SupportEmail or the SMTP ""from"" address.")
            End If

            Using message As New MailMessage()
                message.From = New MailAddress(sender, companyName)
                message.To.Add(New MailAddress(Recipient, RecipientName))
                message.Subject = Subject
                message.IsBodyHtml = True
                message.Body = HtmlBody & "<p>" & HttpUtility.HtmlEncode(companyName) & "</p>"
                Dim smtp As System.Net.Configuration.SmtpSection = TryCast(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), System.Net.Configuration.SmtpSection)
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
