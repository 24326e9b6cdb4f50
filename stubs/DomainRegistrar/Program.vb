' Domain registrar stand-in: this program stands in for the API of the domain registrar the panel checks
' domain names at and registers them with (BusinessObjects.DomainRegistrars.General, appSetting
' DomainRegistrarURL), which can't be had here. It keeps its own registry: the TLDs it serves and the names
' registered with it, in a JSON file ({"tlds": [...], "registered": [...]}; registry.json beside the program
' unless --data names another). A name is available when it is valid, its TLD is served and it is not
' registered; POST /register registers one.
'
' Usage: dotnet DomainRegistrar.dll --port N [--data FILE] [--parent-pid N]
' Requests (each needs an Authorization header: the panel's account at the registrar):
'   GET  /check?sld=NAME&tld=TLD     -> {"domain": "name.tld", "available": true|false}
'   POST /register?sld=NAME&tld=TLD  -> {"domain": "name.tld", "registered": true}   (409 when taken)
' Errors: 400 InvalidName, 401 NoAccount, 404 TLDNotServed, as {"code": …, "description": …}.

Imports System.IO
Imports System.Net
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Module Program

    Private _dataPath As String
    Private ReadOnly Tlds As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Registered As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>A label of a domain name: letters, digits and hyphens, 1-63 long, no hyphen at either end.</summary>
    Private ReadOnly Label As New Regex("^(?!-)[a-z0-9-]{1,63}(?<!-)$", RegexOptions.IgnoreCase)

    Function Main(args As String()) As Integer
        Return HttpStandIn.Run("DomainRegistrar", args, AddressOf Load, AddressOf Handle)
    End Function

    Private Sub Load(given As String)
        _dataPath = HttpStandIn.DataFile(given, "registry.json")
        Dim data = JsonNode.Parse(File.ReadAllText(_dataPath))
        For Each tld In data("tlds").AsArray()
            Tlds.Add(tld.GetValue(Of String)().TrimStart("."c))
        Next
        For Each name In data("registered").AsArray()
            Registered.Add(name.GetValue(Of String)())
        Next
    End Sub

    Private Sub Save()
        Dim data As New JsonObject From {
            {"tlds", New JsonArray(Tlds.Select(Function(t) CType(JsonValue.Create(t), JsonNode)).ToArray())},
            {"registered", New JsonArray(Registered.OrderBy(Function(n) n).Select(Function(n) CType(JsonValue.Create(n), JsonNode)).ToArray())}}
        File.WriteAllText(_dataPath, data.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
    End Sub

    Private Function Handle(request As HttpListenerRequest) As JsonNode
        If String.IsNullOrWhiteSpace(request.Headers("Authorization")) Then
            Throw New StandInError(401, "NoAccount", "Send the account's credentials (HTTP basic authentication).")
        End If
        Dim sld = If(request.QueryString("sld"), String.Empty).Trim().ToLowerInvariant()
        Dim tld = If(request.QueryString("tld"), String.Empty).Trim().TrimStart("."c).ToLowerInvariant()
        If Not Label.IsMatch(sld) Then Throw New StandInError(400, "InvalidName", $"'{sld}' is not a valid domain label.")
        If Not Tlds.Contains(tld) Then Throw New StandInError(404, "TLDNotServed", $"The registrar does not serve .{tld}.")
        Dim domain = sld & "." & tld

        Select Case request.HttpMethod & " " & request.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant()
            Case "GET /check"
                Return New JsonObject From {{"domain", domain}, {"available", Not Registered.Contains(domain)}}
            Case "POST /register"
                If Registered.Contains(domain) Then Throw New StandInError(409, "Taken", $"{domain} is registered already.")
                Registered.Add(domain)
                Save()
                Return New JsonObject From {{"domain", domain}, {"registered", True}}
            Case Else
                Throw New StandInError(404, "NoSuchCall", $"{request.HttpMethod} {request.Url.AbsolutePath} is not a call of this registrar.")
        End Select
    End Function

End Module
