' IP-to-country stand-in: this program stands in for the IP-to-country look-up service the panel asks which
' country a visitor's address is in (BusinessObjects.CountryInfo.GetByIP, appSetting IPToCountryURL), which
' can't be had here. It finds the address in its own table of address ranges (ranges.csv beside the program
' unless --data names another: first,last,ISO code,country name per line, IPv4 or IPv6).
'
' Usage: dotnet IPToCountry.dll --port N [--data FILE] [--parent-pid N]
'   GET /json/ADDRESS -> {"ip": …, "countryCode": "DE", "countryName": "Germany"}
' Errors: 400 InvalidAddress, 404 NotFound (an address in no range), as {"code": …, "description": …}.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text.Json.Nodes

Module Program

    Private Structure Range
        Public Family As AddressFamily
        Public First As BigInteger
        Public Last As BigInteger
        Public Code As String
        Public Name As String
    End Structure

    Private ReadOnly Ranges As New List(Of Range)

    Function Main(args As String()) As Integer
        Return HttpStandIn.Run("IPToCountry", args, AddressOf Load, AddressOf Handle)
    End Function

    Private Sub Load(given As String)
        For Each line In File.ReadAllLines(HttpStandIn.DataFile(given, "ranges.csv"))
            If line.Trim().Length = 0 OrElse line.TrimStart().StartsWith("#") Then Continue For
            Dim fields = line.Split(","c)
            If fields.Length < 4 Then Throw New IOException($"ranges: '{line}' needs first,last,code,name")
            Dim first = IPAddress.Parse(fields(0).Trim())
            Ranges.Add(New Range With {.Family = first.AddressFamily, .First = ToNumber(first), .Last = ToNumber(IPAddress.Parse(fields(1).Trim())),
                                       .Code = fields(2).Trim().ToUpperInvariant(), .Name = String.Join(",", fields.Skip(3)).Trim()})
        Next
    End Sub

    ''' <summary>An address as an unsigned number, so that ranges compare by value.</summary>
    Private Function ToNumber(address As IPAddress) As BigInteger
        Return New BigInteger(address.GetAddressBytes(), isUnsigned:=True, isBigEndian:=True)
    End Function

    Private Function Handle(request As HttpListenerRequest) As JsonNode
        Dim path = request.Url.AbsolutePath
        If request.HttpMethod <> "GET" OrElse Not path.StartsWith("/json/", StringComparison.OrdinalIgnoreCase) Then
            Throw New StandInError(404, "NoSuchCall", "Ask GET /json/ADDRESS.")
        End If
        Dim text = Uri.UnescapeDataString(path.Substring("/json/".Length)).Trim()
        Dim address As IPAddress = Nothing
        If Not IPAddress.TryParse(text, address) Then Throw New StandInError(400, "InvalidAddress", $"'{text}' is not an IP address.")
        If address.IsIPv4MappedToIPv6 Then address = address.MapToIPv4()
        Dim number = ToNumber(address)
        For Each r In Ranges
            If r.Family = address.AddressFamily AndAlso number >= r.First AndAlso number <= r.Last Then
                Return New JsonObject From {{"ip", address.ToString()}, {"countryCode", r.Code}, {"countryName", r.Name}}
            End If
        Next
        Throw New StandInError(404, "NotFound", $"{address} is in no range of the table.")
    End Function

End Module
