' Keeps a shopping cart as one XML document in a temp-data row. A Cart root holds Order elements
' tagged with OFID and PGID attributes, and each Order holds serialized item elements. Every
' method fetches the row through LoadBalancer.GetTempData, parses its Data column and finds the
' Order whose attributes equal this instance's OrderFID and PaymentGID. It then reads or edits
' that Order, and edits are written back as a whole document through UpdateTempData under the
' row's TempId. WriteFile is the only method that creates the row. The O365 methods round-trip one
' item through XmlSerializer to change its subscription list.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Script.Serialization
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DataModels.IntegratedProduct.FibrerySuite
Imports System.Collections.Generic

''' <summary>
''' Each instance is bound to one cart key and one OFID/PGID pair at construction. The stored
''' document is re-read on every call, so no cart data is kept between calls.
''' </summary>
Public Class Cart

#Region " Private Members "

    ''' <summary>
    ''' Despite the name, this is the lookup key for the temp-data row, not a path read from disk.
    ''' The constructor reduces it to a bare name with an "Order_" prefix.
    ''' </summary>
    Private XmlFilePath As String
    ''' <summary>
    ''' Together with PaymentGID, this selects the Order element the instance works on. Both are
    ''' compared to the attributes by exact string equality.
    ''' </summary>
    Private OrderFID As String
    Private PaymentGID As String

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Example: "C:\carts\abc.xml" contains a backslash, so Substring from the last one gives
    ''' "\abc.xml", TrimStart gives "abc.xml" and Split gives "abc"; the key becomes "Order_abc". A
    ''' name without a backslash, such as "abc.xml", keeps its extension and becomes
    ''' "Order_abc.xml". A Nothing FilePath throws on the ToLower call.
    ''' </summary>
    Public Sub New(ByVal FilePath As String, ByVal OFID As String, ByVal PGID As String)
        XmlFilePath = FilePath
        If XmlFilePath.ToLower.Contains("\") Then
            XmlFilePath = XmlFilePath.Substring(XmlFilePath.LastIndexOf("\")).TrimStart(New Char() {"\"c})
            XmlFilePath = XmlFilePath.Split(".")(0)
        End If
        ' The check stops a name that already carries the prefix from getting it twice, so
        ' "Order_abc" stays "Order_abc".
        If Not XmlFilePath.StartsWith("Order_") Then
            XmlFilePath = "Order_" & XmlFilePath
        End If
        OrderFID = OFID
        PaymentGID = PGID
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Replaces the stored items of this instance's Order with the concatenated entries, or appends
    ''' a new Order when none matches. Items are never merged with what was stored before.
    ''' </summary>
    Public Sub WriteFile(ByVal SerializedData() As String)
        Try
            Dim IsRecordExists As Boolean = False
            Dim item As String = ""
            Dim finalitem As String = ""
            Dim i As Integer = 0
            ' The loop stops one short of the upper bound, so the last array element is never
            ' read. This matches ReadFile, whose result has one trailing slot left as Nothing.
            ' Example: a three-element array has upper bound 2, so only indexes 0 and 1 are used.
            For i = 0 To SerializedData.GetUpperBound(0) - 1
                item = SerializedData(i)
                If item Is Nothing Then Continue For
                If item = "" Then Continue For
                ' Each non-empty entry loses its first 40 characters before concatenation. An
                ' entry shorter than 40 characters makes Remove throw, and the Catch only
                ' rethrows.
                item = item.Remove(0, 40)
                finalitem = finalitem + item
            Next
            ' Seeds an empty Cart root so that the GetTempData call below always finds a row. The
            ' methods that change a cart read Rows(0) without this step and throw when no cart was stored.
            If Not LoadBalancer.DoesCartExists(XmlFilePath) Then
                Dim XmlString As String = "<?xml version='1.0' standalone='yes'?>" & vbCrLf
                XmlString += "<Cart>" & vbCrLf
                XmlString += "</Cart>" & vbCrLf
                LoadBalancer.InsertTempData(Constants.TempDataType.ShoppingCart, XmlFilePath, XmlString)
            End If
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            Dim newdoc As New XmlDocument
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim root As XmlNode = newdoc.DocumentElement
            Dim FirstOrder As XmlNode = root.FirstChild
            While Not FirstOrder Is Nothing
                ' An Order without an OFID or PGID attribute makes Attributes(...) return Nothing,
                ' and this line throws.
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    ' Setting InnerXml parses the concatenated string, so the entries together
                    ' must form well-formed XML content. The Order's previous children are
                    ' discarded.
                    FirstOrder.InnerXml = finalitem
                    IsRecordExists = True
                    Exit While
                End If
                FirstOrder = FirstOrder.NextSibling
            End While
            If Not IsRecordExists Then
                ' The new Order goes at the end of the Cart root, after any orders for other
                ' OFID/PGID pairs.
                Dim ec As XmlElement = newdoc.CreateElement("Order")
                Dim ecatt As XmlAttribute = newdoc.CreateAttribute("OFID")
                Dim ecattPGID As XmlAttribute = newdoc.CreateAttribute("PGID")
                ecatt.Value = OrderFID
                ecattPGID.Value = PaymentGID
                ec.SetAttributeNode(ecatt)
                ec.SetAttributeNode(ecattPGID)
                root.AppendChild(ec)
                ec.InnerXml = finalitem
            End If
            ' The whole document, including orders for other pairs, is written back under the
            ' row's TempId.
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns one XML string per child of the matching Order, each prefixed with a UTF-16 XML
    ''' declaration so it reads as a standalone document. When no row exists or no Order matches,
    ''' the result is a single-slot array holding Nothing.
    ''' </summary>
    Public Function ReadFile() As String()
        Dim retarray() As String = New String(0) {}
        Try
            Dim header As String = "<?xml version=""1.0"" encoding=""utf-16""?>" & vbCrLf
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            If dt.Rows.Count = 0 Then Return retarray
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim root As XmlNode = newdoc.DocumentElement
            Dim FirstOrder As XmlNode = root.FirstChild
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    Dim Count As Integer = FirstOrder.ChildNodes.Count
                    Dim index As Integer = 0
                    ' ReDim with upper bound Count creates Count + 1 slots. With two items the
                    ' array has three entries, and index 2 stays Nothing, which WriteFile's loop
                    ' skips.
                    ReDim retarray(Count)
                    For Each item As XmlNode In FirstOrder.ChildNodes
                        Dim selrecord As String = item.OuterXml
                        retarray(index) = selrecord.Insert(0, header)
                        index = index + 1
                    Next
                    Return retarray
                End If
                FirstOrder = FirstOrder.NextSibling
            End While
        Catch
            Throw
        End Try
        Return retarray
    End Function

    ''' <summary>
    ''' Removes every item of the matching Order that has a direct Property_CartId, CartId or
    ''' Property_ParentId child equal to CartId, so removing a parent also drops items whose
    ''' Property_ParentId points at it. When no direct child matches, a deeper Property_CartId match
    ''' removes only the element enclosing that match. A stored row is required, or Rows(0) throws.
    ''' </summary>
    Public Sub RemoveItem(ByVal CartId As String)
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    Dim curOrder As XmlNode = FirstOrder
                    FirstOrder = FirstOrder.FirstChild
                    Dim nextnode1 As XmlNode
                    While Not FirstOrder Is Nothing
                        ' The next item is captured before the current one may be removed, so the
                        ' walk continues through the original sibling order.
                        nextnode1 = FirstOrder.NextSibling
                        FirstOrder = FirstOrder.FirstChild
                        While Not FirstOrder Is Nothing
                            If (FirstOrder.Name = "Property_CartId" OrElse FirstOrder.Name = "CartId" OrElse FirstOrder.Name = "Property_ParentId") AndAlso FirstOrder.InnerText = CartId Then
                                curOrder.RemoveChild(FirstOrder.ParentNode)
                                ' Setting Nothing ends the scan of the removed item's children.
                                ' The outer loop resumes at the saved sibling.
                                FirstOrder = Nothing
                            Else
                                Dim innerchildNode = FindNodeByInnerText(FirstOrder, CartId)

                                If Not (innerchildNode Is Nothing) Then
                                    ' Example: in item > Property_Options > Entry >
                                    ' Property_CartId, a match removes Entry from
                                    ' Property_Options, while the item itself stays in the cart.
                                    innerchildNode.ParentNode.ParentNode.RemoveChild(innerchildNode.ParentNode)
                                    FirstOrder = Nothing
                                Else
                                    FirstOrder = FirstOrder.NextSibling
                                End If

                            End If
                        End While
                        ' When the item walk ends, FirstOrder is Nothing, so the Order loop also
                        ' ends and Orders after the matching one are not visited.
                        FirstOrder = nextnode1
                    End While
                Else
                    FirstOrder = FirstOrder.NextSibling
                End If
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Depth-first search that returns the first Property_CartId element whose InnerText equals the
    ''' value.
    ''' </summary>
    Private Function FindNodeByInnerText(node As XmlNode, innerText As String) As XmlNode
        ' Returns Nothing when neither the node nor any descendant matches. InnerText joins all
        ' descendant text, so a Property_CartId with nested elements is compared on that joined
        ' text. Children are tried in document order, and the first hit ends the loop.
        Dim result As XmlNode = Nothing

        ' Check if the current node has the desired InnerText
        If node.Name = "Property_CartId" AndAlso node.InnerText = innerText Then
            result = node
        Else
            ' Recursively search in child nodes
            If node.HasChildNodes Then
                For Each childNode As XmlNode In node.ChildNodes
                    result = FindNodeByInnerText(childNode, innerText)
                    If Not result Is Nothing Then
                        Exit For ' Stop searching if the node is found
                    End If
                Next
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' The argument holds three pipe-separated parts: the item's CartId, a parent offer id and an
    ''' offer id. Fewer than three parts makes the Split indexing throw. Every item in the matching
    ''' Order whose direct CartId child equals the first part is rewritten. Example: "c7|0|A"
    ''' removes offer A and every subscription whose ParentOfferId is A, while "c7|A|B" removes one
    ''' subscription B under A.
    ''' </summary>
    Public Sub RemoveO365OfferItem(ByVal CartIdParentIdOfferId As String)
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    Dim curOrder As XmlNode = FirstOrder
                    FirstOrder = FirstOrder.FirstChild
                    Dim nextnode1 As XmlNode
                    While Not FirstOrder Is Nothing
                        nextnode1 = FirstOrder.NextSibling
                        FirstOrder = FirstOrder.FirstChild
                        While Not FirstOrder Is Nothing
                            If FirstOrder.Name = "CartId" AndAlso FirstOrder.InnerText = CartIdParentIdOfferId.Split("|")(0) Then
                                Dim localizer As XmlSerializer = New XmlSerializer(GetType(BusinessObjects.Hosting.SaaSHosting.O365Hosting))
                                ' The item element's own markup is deserialized as an O365Hosting.
                                ' Its element name must be what XmlSerializer expects for that
                                ' type, or Deserialize throws.
                                Dim reader As New XmlTextReader(FirstOrder.ParentNode.OuterXml, XmlNodeType.Document, Nothing)

                                Dim O365Hosting As BusinessObjects.Hosting.SaaSHosting.O365Hosting = DirectCast(localizer.Deserialize(reader), BusinessObjects.Hosting.SaaSHosting.O365Hosting)

                                Dim o365SubscriptionsList As List(Of BusinessObjects.Hosting.SaaSHosting.O365Subscription) = O365Hosting.O365SubscriptionsList

                                ' With a parent part of "0", RemoveAll drops both the
                                ' subscriptions whose ParentOfferId equals the offer id and those
                                ' whose OfferId equals it.
                                If CartIdParentIdOfferId.Split("|")(1) = "0" Then
                                    o365SubscriptionsList.RemoveAll(Function(p) p.ParentOfferId = CartIdParentIdOfferId.Split("|")(2))

                                    o365SubscriptionsList.RemoveAll(Function(p) p.OfferId = CartIdParentIdOfferId.Split("|")(2))

                                Else
                                    ' For an add-on, only the first subscription with that OfferId
                                    ' under that parent offer is removed.
                                    o365SubscriptionsList.Remove(o365SubscriptionsList.Find(Function(p) p.OfferId = CartIdParentIdOfferId.Split("|")(2) AndAlso p.ParentOfferId = CartIdParentIdOfferId.Split("|")(1)))
                                End If

                                ' If Find returns Nothing in the other branch, the list is
                                ' unchanged, since Remove of an absent value just returns False.
                                O365Hosting.O365SubscriptionsList = o365SubscriptionsList

                                Dim writer2 = New StringWriter()
                                localizer.Serialize(writer2, O365Hosting)

                                Dim xmlDocument1 = New XmlDocument()

                                xmlDocument1.LoadXml(writer2.ToString())

                                ' Child 0 of the reserialized document is the XML declaration and
                                ' child 1 is the root element, whose inner XML holds the updated
                                ' properties.
                                Dim py = xmlDocument1.ChildNodes(1)

                                ' Only this item's inner XML is swapped.
                                FirstOrder.ParentNode.InnerXml = py.InnerXml

                                FirstOrder = Nothing
                            Else
                                FirstOrder = FirstOrder.NextSibling
                            End If
                        End While
                        FirstOrder = nextnode1
                    End While
                Else
                    FirstOrder = FirstOrder.NextSibling
                End If
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets Property_Quantity to Qty in each item of the matching Order whose Property_CartId
    ''' equals CartId; Qty is stored as text without conversion. The flag is raised at the
    ''' Property_CartId element and cleared at the first Property_Quantity after it, so the quantity
    ''' element must follow the id element for it to be updated. The walk does not stop after a
    ''' match, so every item with that id is updated.
    ''' </summary>
    Public Sub UpdateItemQuantity(ByVal CartId As String, ByVal Qty As String)
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            Dim curOrder As XmlNode
            Dim IsCartItem As Boolean = False
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    curOrder = FirstOrder
                    FirstOrder = FirstOrder.FirstChild
                    Dim nextnode1 As XmlNode
                    While Not FirstOrder Is Nothing
                        nextnode1 = FirstOrder.NextSibling
                        FirstOrder = FirstOrder.FirstChild
                        While Not FirstOrder Is Nothing
                            If FirstOrder.Name = "Property_CartId" AndAlso FirstOrder.InnerText = CartId Then
                                IsCartItem = True
                            End If
                            If IsCartItem Then
                                If FirstOrder.Name.Equals("Property_Quantity") Then
                                    FirstOrder.InnerText = Qty
                                    IsCartItem = False
                                End If
                            End If
                            FirstOrder = FirstOrder.NextSibling
                        End While
                        FirstOrder = nextnode1
                    End While
                Else
                    FirstOrder = FirstOrder.NextSibling
                End If
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes the same three-part "cartId|parentOfferId|offerId" argument as RemoveO365OfferItem,
    ''' but updates instead of removing. Every subscription whose OfferId and ParentOfferId equal
    ''' the last two parts gets the new quantity, and list order is kept. CInt throws for
    ''' non-numeric Qty and rounds halves to even, so "2.5" becomes 2 and "3.5" becomes 4.
    ''' </summary>
    Public Sub UpdateOfferAddonQuantity(ByVal CartIdParentIdOfferId As String, ByVal Qty As String)
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            Dim curOrder As XmlNode
            Dim IsCartItem As Boolean = False
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    curOrder = FirstOrder
                    FirstOrder = FirstOrder.FirstChild
                    Dim nextnode1 As XmlNode
                    While Not FirstOrder Is Nothing
                        nextnode1 = FirstOrder.NextSibling
                        FirstOrder = FirstOrder.FirstChild
                        While Not FirstOrder Is Nothing
                            If FirstOrder.Name = "CartId" AndAlso FirstOrder.InnerText = CartIdParentIdOfferId.Split("|")(0) Then
                                Dim localizer As XmlSerializer = New XmlSerializer(GetType(BusinessObjects.Hosting.SaaSHosting.O365Hosting))
                                Dim reader As New XmlTextReader(FirstOrder.ParentNode.OuterXml, XmlNodeType.Document, Nothing)

                                Dim O365Hosting As BusinessObjects.Hosting.SaaSHosting.O365Hosting = DirectCast(localizer.Deserialize(reader), BusinessObjects.Hosting.SaaSHosting.O365Hosting)

                                Dim subscriptions As New List(Of BusinessObjects.Hosting.SaaSHosting.O365Subscription)

                                For Each sub1 As BusinessObjects.Hosting.SaaSHosting.O365Subscription In O365Hosting.O365SubscriptionsList
                                    Dim loSubscription As BusinessObjects.Hosting.SaaSHosting.O365Subscription
                                    loSubscription = sub1
                                    If sub1.OfferId = CartIdParentIdOfferId.Split("|")(2) AndAlso sub1.ParentOfferId = CartIdParentIdOfferId.Split("|")(1) Then
                                        ' loSubscription is the same object as sub1, so the
                                        ' quantity changes on the deserialized subscription
                                        ' itself. The new list holds the same objects in the same
                                        ' order.
                                        loSubscription.Quantity = CInt(Qty)
                                    End If
                                    subscriptions.Add(loSubscription)
                                Next
                                O365Hosting.O365SubscriptionsList = subscriptions

                                Dim writer2 = New StringWriter()
                                localizer.Serialize(writer2, O365Hosting)

                                Dim xmlDocument1 = New XmlDocument()

                                xmlDocument1.LoadXml(writer2.ToString())

                                Dim py = xmlDocument1.ChildNodes(1)

                                FirstOrder.ParentNode.InnerXml = py.InnerXml

                                FirstOrder = Nothing
                            Else
                                FirstOrder = FirstOrder.NextSibling
                            End If
                        End While
                        FirstOrder = nextnode1
                    End While
                Else
                    FirstOrder = FirstOrder.NextSibling
                End If
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the matching Order element, leaving the Cart root and other orders in place.
    ''' Afterwards ItemsCount returns 0 for this pair, and the next WriteFile appends a fresh Order.
    ''' A stored row is required.
    ''' </summary>
    Public Sub ClearCart()
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim firstChild As XmlNode = root.FirstChild
            While Not firstChild Is Nothing
                Dim CurrentOFID As String = firstChild.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = firstChild.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    Dim curnode As XmlNode = firstChild
                    Dim parentnode As XmlNode = curnode.ParentNode
                    parentnode.RemoveChild(curnode)
                    Exit While
                End If
                firstChild = firstChild.NextSibling
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Within the matching Order, finds items whose markup contains "Class_Domain". For a later
    ''' item with the same Property_DomainName, it removes one of the pair together with the
    ''' "Class_AddOn" items directly after it whose Property_ParentId equals that item's
    ''' Property_CartId. Matching is by substring on OuterXml, so the class names may appear
    ''' anywhere in an item's markup. A missing Property_DomainName, Property_ParentId or
    ''' Property_CartId child makes the indexer return Nothing, and the access throws.
    ''' </summary>
    Public Sub StripDuplicateOrders()
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            Dim curOrder As XmlNode
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    curOrder = FirstOrder
                    FirstOrder = FirstOrder.FirstChild
                    Dim nextid As XmlNode
                    While Not FirstOrder Is Nothing
                        nextid = FirstOrder.NextSibling
                        If FirstOrder.OuterXml.Contains("Class_Domain") Then
                            Dim ccCustomerName As String = FirstOrder("Property_DomainName").InnerText
                            Dim xNode As XmlNode = nextid
                            While Not xNode Is Nothing
                                If xNode.OuterXml.Contains("Class_Domain") Then
                                    If ccCustomerName = xNode("Property_DomainName").InnerText Then
                                        ' When the later duplicate has ParentId "0", the later one
                                        ' and its add-ons are removed. Example: D1 and D2 both
                                        ' hold domain x with ParentId "0", D2 has CartId 9, add-on
                                        ' A2 with ParentId 9 follows, then item T. The scan from
                                        ' D1 removes A2, stops at T, then removes D2, leaving D1
                                        ' and T.
                                        If xNode("Property_ParentId").InnerText = "0" Then
                                            Dim id As XmlNode = xNode.NextSibling
                                            While Not id Is Nothing
                                                ' The add-on scan ends at the first item that is not
                                                ' an add-on. Add-ons separated from their parent by
                                                ' other items are left in place.
                                                If id.OuterXml.Contains("Class_AddOn") Then
                                                    If id("Property_ParentId").InnerText = xNode("Property_CartId").InnerText Then
                                                        Dim idnext As XmlNode = id.NextSibling
                                                        curOrder.RemoveChild(id)
                                                        id = idnext
                                                        Continue While
                                                    End If
                                                Else
                                                    Exit While
                                                End If
                                                id = id.NextSibling
                                            End While
                                            ' If the removed duplicate is the very next item,
                                            ' nextid is moved past it first. Otherwise the outer
                                            ' walk would continue from a detached node.
                                            If xNode Is nextid Then nextid = xNode.NextSibling
                                            curOrder.RemoveChild(xNode)
                                        Else
                                            ' When the later duplicate is not top-level but the
                                            ' earlier one is, the earlier item and its add-ons are
                                            ' removed instead, and the inner scan ends. If neither
                                            ' has ParentId "0", both stay.
                                            If FirstOrder("Property_ParentId").InnerText = "0" Then
                                                Dim id As XmlNode = FirstOrder.NextSibling
                                                While Not id Is Nothing
                                                    If id.OuterXml.Contains("Class_AddOn") Then
                                                        If id("Property_ParentId").InnerText = FirstOrder("Property_CartId").InnerText Then
                                                            Dim idnext As XmlNode = id.NextSibling
                                                            curOrder.RemoveChild(id)
                                                            id = idnext
                                                            Continue While
                                                        End If
                                                    Else
                                                        Exit While
                                                    End If
                                                    id = id.NextSibling
                                                End While
                                                ' nextid is re-read after the add-ons are gone, so
                                                ' the walk resumes at the first item after the
                                                ' deleted block.
                                                nextid = FirstOrder.NextSibling
                                                curOrder.RemoveChild(FirstOrder)
                                                Exit While
                                            End If
                                        End If
                                    End If
                                End If
                                xNode = xNode.NextSibling
                            End While
                        End If
                        FirstOrder = nextid
                    End While
                Else
                    FirstOrder = FirstOrder.NextSibling
                End If
            End While
            LoadBalancer.UpdateTempData(dt.Rows(0)("TempId").ToString, Utility.ConvertToString(newdoc))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reports a duplicate by throwing an Exception instead of returning a value. If any item of
    ''' the matching Order whose markup contains "Class_SSL" has the same Property_ProductId and
    ''' Property_DomainName as the arguments, the call throws; otherwise it returns normally. There
    ''' is no Try block, so any XML error also reaches the caller directly.
    ''' </summary>
    Public Sub SectigoOrderExists(ByVal ProductId As String, DomainName As String)

        Dim SectigoProductId As String = String.Empty

        Dim SectigoDomainName As String = String.Empty

        Dim newdoc As New XmlDocument

        Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)

        ' Unlike the editing methods, a missing cart row counts as no duplicate.
        If dt.Rows.Count = 0 Then Exit Sub

        newdoc.LoadXml(dt.Rows(0)("Data"))

        Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")

        Dim root As XmlNode = List(0)

        Dim FirstOrder As XmlNode = root.FirstChild

        Dim curOrder As XmlNode

        While Not FirstOrder Is Nothing

            Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString

            Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString

            If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                curOrder = FirstOrder

                FirstOrder = FirstOrder.FirstChild

                Dim nextid As XmlNode

                While Not FirstOrder Is Nothing
                    nextid = FirstOrder.NextSibling

                    If FirstOrder.OuterXml.Contains("Class_SSL") Then
                        SectigoProductId = FirstOrder("Property_ProductId").InnerText
                        SectigoDomainName = FirstOrder("Property_DomainName").InnerText
                        If ProductId = SectigoProductId AndAlso SectigoDomainName = DomainName Then
                            Throw New Exception($"Selected product for the specified domain is already added to the cart")
                        End If
                    End If
                    FirstOrder = nextid
                End While
            Else
                FirstOrder = FirstOrder.NextSibling
            End If

        End While

    End Sub

    ''' <summary>
    ''' Returns the number of child nodes of the matching Order, or 0 when no Order matches. Every
    ''' exception, including the one from Rows(0) when no row is stored, is caught and turned into
    ''' 0. Callers therefore cannot tell an empty cart from an unreadable one.
    ''' </summary>
    Public Function ItemsCount() As Integer
        Dim res As Integer = 0
        Try
            Dim newdoc As New XmlDocument
            Dim dt As DataTable = LoadBalancer.GetTempData(Constants.TempDataType.ShoppingCart, XmlFilePath)
            newdoc.LoadXml(dt.Rows(0)("Data"))
            Dim List As XmlNodeList = newdoc.GetElementsByTagName("Cart")
            Dim root As XmlNode = List(0)
            Dim FirstOrder As XmlNode = root.FirstChild
            While Not FirstOrder Is Nothing
                Dim CurrentOFID As String = FirstOrder.Attributes("OFID").Value.ToString
                Dim CurrentPGID As String = FirstOrder.Attributes("PGID").Value.ToString
                If CurrentOFID = OrderFID And CurrentPGID = PaymentGID Then
                    res = FirstOrder.ChildNodes.Count
                    Exit While
                End If
                FirstOrder = FirstOrder.NextSibling
            End While
        Catch
            res = 0
        End Try
        Return res
    End Function
#End Region

End Class
