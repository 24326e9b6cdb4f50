Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets

Namespace RendaVik.TalriRel.Utility

    Partial Public Module Utility

#Region "Lists"
        ''' <summary>
        ''' Orders list texts and values: two numbers by value ("9" before "10"), anything else
        ''' alphabetically in the current culture, case ignored.
        ''' </summary>
        Private ReadOnly ListOrder As IComparer(Of String) = Comparer(Of String).Create(AddressOf CompareListKeys)

        ''' <summary>
        ''' Sorts a drop-down list by item text. Items keep their values, attributes and selection;
        ''' items with equal texts keep their order.
        ''' </summary>
        Public Sub SortDDLByText(ByVal list As DropDownList)
            SortItems(list, Function(item) item.Text)
        End Sub

        ''' <summary>
        ''' Sorts a list box by item value (numeric values by number).
        ''' </summary>
        Public Sub SortListBoxItems(ByVal list As ListBox)
            SortItems(list, Function(item) item.Value)
        End Sub

        ''' <summary>
        ''' Sorts a list box by item text.
        ''' </summary>
        Public Sub SortListBoxItemsByText(ByVal list As ListBox)
            SortItems(list, Function(item) item.Text)
        End Sub

        Private Sub SortItems(ByVal list As ListControl, ByVal key As Func(Of ListItem, String))
            Dim items As ListItem() = list.Items.Cast(Of ListItem)().OrderBy(key, ListOrder).ToArray()
            list.Items.Clear()
            list.Items.AddRange(items)
        End Sub

        Private Function CompareListKeys(ByVal x As String, ByVal y As String) As Integer
            Dim xNumber, yNumber As Double
            If Double.TryParse(x, NumberStyles.Float, CultureInfo.InvariantCulture, xNumber) AndAlso Double.TryParse(y, NumberStyles.Float, CultureInfo.InvariantCulture, yNumber) Then
                Return xNumber.CompareTo(yNumber)
            End If
            Return String.Compare(x, y, StringComparison.CurrentCultureIgnoreCase)
        End Function
#End Region

#Region "Messages"
        Private Const SuccessMessageClass As String = "successMsg YOverFlowMsg"

        ''' <summary>
        ''' Shows a success message in the master page's message area (the Div_Message box inside
        ''' Div_UPMessage and the UP_Message update panel, where Helper.Msg_Error shows errors). A
        ''' page without a master or without that area shows nothing.
        ''' </summary>
        Public Sub Msg_Success(ByVal master As MasterPage, ByVal message As String)
            If master Is Nothing Then Return
            Dim box As HtmlGenericControl = TryCast(master.FindControl("Div_Message"), HtmlGenericControl)
            If box Is Nothing Then Return
            Dim area As HtmlGenericControl = TryCast(master.FindControl("Div_UPMessage"), HtmlGenericControl)
            If area IsNot Nothing Then area.Style.Remove("display")
            box.InnerHtml = FormatMsg(message)
            box.Attributes("class") = SuccessMessageClass
            box.Visible = True
            Dim panel As UpdatePanel = TryCast(master.FindControl("UP_Message"), UpdatePanel)
            If panel IsNot Nothing AndAlso panel.UpdateMode = UpdatePanelUpdateMode.Conditional Then panel.Update()
        End Sub

        ''' <summary>
        ''' A message made ready for a page's HTML: trimmed and HTML-encoded, so text from errors and
        ''' users cannot inject markup, with line breaks and the simple formatting tags that message
        ''' texts use (b, i, u, strong, em, br) kept as markup.
        ''' </summary>
        Public Function FormatMsg(ByVal message As String) As String
            If String.IsNullOrWhiteSpace(message) Then Return String.Empty
            Dim html As String = HttpUtility.HtmlEncode(message.Trim())
            html = Regex.Replace(html, "&lt;(/?)(b|i|u|strong|em)&gt;", "<$1$2>", RegexOptions.IgnoreCase)
            html = Regex.Replace(html, "&lt;br\s*/?&gt;|\r\n|\r|\n", "<br />", RegexOptions.IgnoreCase)
            Return html
        End Function
#End Region

#Region "Network"
        ''' <summary>
        ''' Whether an address is on this machine or a private network: loopback, the private IPv4
        ''' ranges (10/8, 172.16/12, 192.168/16), link-local addresses and IPv6 unique-local
        ''' addresses. Text that is no IP address is not local.
        ''' </summary>
        Public Function IsLocalIP(ByVal ClientIP As String) As Boolean
            Dim address As IPAddress = Nothing
            If String.IsNullOrWhiteSpace(ClientIP) OrElse Not IPAddress.TryParse(ClientIP.Trim(), address) Then Return False
            If address.IsIPv4MappedToIPv6 Then address = address.MapToIPv4()
            If IPAddress.IsLoopback(address) Then Return True
            If address.AddressFamily = AddressFamily.InterNetwork Then
                Dim bytes As Byte() = address.GetAddressBytes()
                Return bytes(0) = 10 OrElse
                       (bytes(0) = 172 AndAlso bytes(1) >= 16 AndAlso bytes(1) <= 31) OrElse
                       (bytes(0) = 192 AndAlso bytes(1) = 168) OrElse
                       (bytes(0) = 169 AndAlso bytes(1) = 254)
            End If
            Return address.IsIPv6LinkLocal OrElse address.IsIPv6SiteLocal OrElse (address.GetAddressBytes()(0) And &HFE) = &HFC
        End Function
#End Region

    End Module

End Namespace
