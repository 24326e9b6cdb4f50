' MimeCast stand-in: this program stands in for the MimeCast (e-mail security) API, which the panel creates, updates
' and deletes its customers' MimeCast accounts at and reads the product list from (DBCore.MimeCast and
' DBCore.MimeCastAccount; the company's MimeCast API settings, else appSetting MimeCastAPIURL), and which can't be
' had here. It keeps its own store (mimecast.json beside the program unless --data names another, which is then
' written back after every change): the API keys it accepts, the products and the accounts.
'
' Usage: dotnet MimeCast.dll --port N [--data FILE] [--parent-pid N]
' Every call is a POST with the header "Authorization: MC ACCESSKEY:SECRETKEY" and the body {"data": [ITEM]}; the
' answer is {"data": [...], "fail": []}.
'   /api/products/get-products                  -> data[0].products: {"id": "name", ...}
'   /api/account/create-account  ITEM an account (accountName, primaryDomain, numberOfUsers, packages [ids], ...)
'                                               -> data[0]: the account with its new accountCode
'   /api/account/update-account  ITEM the account with its accountCode -> data[0]: the account
'   /api/account/get-account     ITEM {"accountCode"}                 -> data[0]: the account
'   /api/account/delete-account  ITEM {"accountCode"}                 -> data[0]: {"accountCode", "deleted": true}
' Errors: 401 Unauthorized, 400 MissingField / UnknownProduct, 404 AccountNotFound, 409 DomainInUse,
' 404 NoSuchCall, as {"code": …, "description": …}.

Imports System.IO
Imports System.Net
Imports System.Text.Json
Imports System.Text.Json.Nodes

Module Program

    Private _store As JsonObject
    Private _storePath As String

    Function Main(args As String()) As Integer
        Return HttpStandIn.Run("MimeCast", args, AddressOf Load, AddressOf Handle)
    End Function

    Private Sub Load(given As String)
        _storePath = given
        _store = JsonNode.Parse(File.ReadAllText(HttpStandIn.DataFile(given, "mimecast.json"))).AsObject()
    End Sub

    Private Function Accounts() As JsonArray
        Return _store("accounts").AsArray()
    End Function

    Private Function Handle(request As HttpListenerRequest) As JsonNode
        If request.HttpMethod <> "POST" Then Throw New StandInError(404, "NoSuchCall", "Every call is a POST.")
        CheckKey(request.Headers("Authorization"))
        Dim item As JsonObject
        Using reader As New StreamReader(request.InputStream, request.ContentEncoding)
            Dim body = JsonNode.Parse(reader.ReadToEnd())
            Dim data = body?("data")?.AsArray()
            item = If(data IsNot Nothing AndAlso data.Count > 0 AndAlso data(0) IsNot Nothing, data(0).AsObject(), New JsonObject())
        End Using
        Dim answer As JsonNode
        Select Case request.Url.AbsolutePath.ToLowerInvariant()
            Case "/api/products/get-products"
                answer = New JsonObject From {{"products", _store("products").DeepClone()}}
            Case "/api/account/create-account"
                answer = Create(item)
            Case "/api/account/update-account"
                answer = Update(item)
            Case "/api/account/get-account"
                answer = Find(Text(item, "accountCode")).DeepClone()
            Case "/api/account/delete-account"
                Dim account = Find(Text(item, "accountCode"))
                Accounts().Remove(account)
                Save()
                answer = New JsonObject From {{"accountCode", Text(account, "accountCode")}, {"deleted", True}}
            Case Else
                Throw New StandInError(404, "NoSuchCall", $"No call {request.Url.AbsolutePath}.")
        End Select
        Return New JsonObject From {{"data", New JsonArray(answer)}, {"fail", New JsonArray()}}
    End Function

    ''' <summary>The header must carry an access key and its secret key from the store.</summary>
    Private Sub CheckKey(header As String)
        Dim given = If(header, String.Empty).Trim()
        If given.StartsWith("MC ", StringComparison.Ordinal) Then
            Dim parts = given.Substring(3).Split(":"c, 2)
            If parts.Length = 2 AndAlso _store("keys").AsArray().Any(
                    Function(k) Text(k, "accessKey") = parts(0) AndAlso Text(k, "secretKey") = parts(1)) Then Return
        End If
        Throw New StandInError(401, "Unauthorized", "The access key or its secret key is not known.")
    End Sub

    Private Function Create(item As JsonObject) As JsonNode
        For Each field In {"accountName", "primaryDomain", "password"}
            If Text(item, field).Length = 0 Then Throw New StandInError(400, "MissingField", $"{field} is needed.")
        Next
        Dim domain = Text(item, "primaryDomain").ToLowerInvariant()
        If Accounts().Any(Function(a) Text(a, "primaryDomain").ToLowerInvariant() = domain) Then
            Throw New StandInError(409, "DomainInUse", $"{domain} is already the domain of an account.")
        End If
        CheckProducts(item)
        Dim number = Accounts().Select(Function(a) Integer.Parse(Text(a, "accountCode").Substring(2))).DefaultIfEmpty(0).Max() + 1
        Dim account = item.DeepClone().AsObject()
        account.Remove("password")
        account("accountCode") = $"MC{number:D5}"
        Accounts().Add(account)
        Save()
        Return account.DeepClone()
    End Function

    Private Function Update(item As JsonObject) As JsonNode
        Dim account = Find(Text(item, "accountCode"))
        CheckProducts(item)
        For Each field In item.ToList()
            If field.Key <> "password" Then account(field.Key) = field.Value?.DeepClone()
        Next
        Save()
        Return account.DeepClone()
    End Function

    ''' <summary>An account has at least one user and only products of the store.</summary>
    Private Sub CheckProducts(item As JsonObject)
        Dim users = item("numberOfUsers")
        If users Is Nothing OrElse users.GetValue(Of Integer)() < 1 Then Throw New StandInError(400, "MissingField", "numberOfUsers must be at least 1.")
        Dim products = _store("products").AsObject()
        Dim packages = item("packages")?.AsArray()
        If packages Is Nothing OrElse packages.Count = 0 Then Throw New StandInError(400, "MissingField", "packages are needed.")
        For Each p In packages
            If Not products.ContainsKey(p.GetValue(Of String)()) Then Throw New StandInError(400, "UnknownProduct", $"No product {p.GetValue(Of String)()}.")
        Next
    End Sub

    Private Function Find(code As String) As JsonObject
        Dim account = Accounts().FirstOrDefault(Function(a) Text(a, "accountCode") = code)
        If account Is Nothing Then Throw New StandInError(404, "AccountNotFound", $"No account {code}.")
        Return account.AsObject()
    End Function

    Private Function Text(node As JsonNode, name As String) As String
        Dim value = node?(name)
        If value Is Nothing Then Return String.Empty
        Return If(value.GetValueKind() = JsonValueKind.String, value.GetValue(Of String)(), value.ToJsonString()).Trim()
    End Function

    ''' <summary>A store given with --data is written back.</summary>
    Private Sub Save()
        If _storePath IsNot Nothing Then File.WriteAllText(_storePath, _store.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
    End Sub

End Module
