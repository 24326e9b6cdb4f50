Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' E-mails to a customer about the add-ons sold on the customer's subscriptions.
    ''' </summary>
    Partial Public Class SubscriptionEmails

        ''' <summary>
        ''' Tells the customer that the quantity of a sold add-on changed, with the comments given. With
        ''' ShowPrices the add-on's unit price and the new total are named too. Nothing is sent when the
        ''' customer has no e-mail address; an unknown sold add-on throws.
        ''' </summary>
        Public Sub AddOnQuantityUpdatedEmail(ByVal SoldAddonId As Object, ByVal Comments As String, ByVal ShowPrices As Boolean,
                                             ByVal NewQuantity As Integer, ByVal OldQuantity As Integer)
            Dim addOnName As String
            Dim subscriptionName As String
            Dim price As Double
            Dim currency As String
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT t.AddOnTypeName, ISNULL(s.SubscriptionName, N'') AS SubscriptionName, sa.Price, ISNULL(pg.CurrencySymbol, N'') AS CurrencySymbol " &
                "FROM HB_tblSoldAddOns sa INNER JOIN HB_tblAddOnTypes t ON t.AddOnTypeId = sa.AddOnTypeId " &
                "LEFT JOIN HB_tblSubscriptions s ON s.Id = sa.AccountId LEFT JOIN HB_tblPaymentGroups pg ON pg.PGID = sa.PGID " &
                "WHERE sa.SoldAddOnId = @SoldAddOnId",
                General.Param("@SoldAddOnId", General.ToInt(SoldAddonId)))
                If Not reader.Read() Then Throw New DataException("No record found: sold add-on " & General.ToText(SoldAddonId) & ".")
                addOnName = General.ToText(reader("AddOnTypeName"))
                subscriptionName = General.ToText(reader("SubscriptionName"))
                price = Billing.ToDouble(reader("Price"))
                currency = General.ToText(reader("CurrencySymbol"))
            End Using

            Dim body As New Text.StringBuilder()
            body.Append("<p>The quantity of the add-on <b>").Append(HttpUtility.HtmlEncode(addOnName)).Append("</b>")
            If subscriptionName.Length > 0 Then body.Append(" of your subscription <b>").Append(HttpUtility.HtmlEncode(subscriptionName)).Append("</b>")
            body.Append(" has been changed from ").Append(OldQuantity).Append(" to ").Append(NewQuantity).Append(".</p>")
            If ShowPrices Then
                body.Append("<p>Unit price: ").Append(HttpUtility.HtmlEncode(currency & price.ToString("0.00", Globalization.CultureInfo.InvariantCulture)))
                body.Append("; total per billing cycle: ").Append(HttpUtility.HtmlEncode(currency & (price * NewQuantity).ToString("0.00", Globalization.CultureInfo.InvariantCulture))).Append(".</p>")
            End If
            If Not String.IsNullOrWhiteSpace(Comments) Then body.Append("<p>").Append(HttpUtility.HtmlEncode(Comments.Trim())).Append("</p>")
            Send("Add-on quantity updated: " & addOnName, body.ToString())
        End Sub

    End Class

End Namespace
