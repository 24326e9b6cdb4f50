Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.GlobalSearch

    ''' <summary>
    ''' The panel's global search: the rows whose names, e-mail address or id contain the text
    ''' searched for, at most <see cref="MaxResults"/> of them, newest first. A company id of -1
    ''' searches every company (the provider); any other keeps to that company. An empty search text
    ''' finds nothing.
    ''' </summary>
    Public MustInherit Class SearchResponse

        Public Const MaxResults As Integer = 100

        ''' <summary>
        ''' Runs a search query and makes one result of each row. The query takes the search text as
        ''' @Pattern ("%text%") and @Id (the text as a number, or -1).
        ''' </summary>
        Protected Shared Function Search(Of T)(ByVal SearchQuery As String, ByVal Sql As String, ByVal Make As Func(Of IDataRecord, T),
                                              ByVal ParamArray More() As SqlParameter) As T()
            Dim text As String = If(SearchQuery, String.Empty).Trim()
            If text.Length = 0 Then Return New T() {}
            Dim id As Integer
            If Not Integer.TryParse(text, id) Then id = -1
            Dim parameters As New List(Of SqlParameter) From {General.Param("@Pattern", "%" & text & "%"), General.Param("@Id", id)}
            parameters.AddRange(More)
            Dim found As New List(Of T)
            Using reader As SqlDataReader = General.ExecuteReader(Nothing, Sql, parameters.ToArray())
                While reader.Read()
                    found.Add(Make(reader))
                End While
            End Using
            Return found.ToArray()
        End Function

        ''' <summary>
        ''' The condition matching a customer row (alias c) by name, company name, e-mail or id.
        ''' </summary>
        Protected Const CustomerMatches As String =
            "(c.FirstName LIKE @Pattern OR c.LastName LIKE @Pattern OR c.FirstName + N' ' + c.LastName LIKE @Pattern " &
            "OR c.CompanyName LIKE @Pattern OR c.PrimaryEmail LIKE @Pattern OR c.CustomerId = @Id)"

    End Class

    ''' <summary>
    ''' An end customer found by the search.
    ''' </summary>
    <Serializable()>
    Public Class CustomerResponse
        Inherits SearchResponse

        Public Property CustomerId As Integer
        Public Property CompanyId As Integer
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property CompanyName As String = String.Empty
        Public Property PrimaryEmail As String = String.Empty
        Public Property IsStillCustomer As Boolean
        Public Property IsSuspend As Boolean

        Public Function SearchCustomer(ByVal SearchQuery As String, ByVal CompanyId As Integer) As CustomerResponse()
            Return Search(SearchQuery,
                "SELECT TOP " & MaxResults & " c.* FROM HB_tblCustomers c WHERE c.OwnerId = 0 AND (@CompanyId = -1 OR c.CompanyId = @CompanyId) " &
                "AND " & CustomerMatches & " ORDER BY c.CustomerId DESC",
                Function(row) New CustomerResponse With {
                    .CustomerId = CInt(row("CustomerId")), .CompanyId = CInt(row("CompanyId")), .FirstName = row("FirstName").ToString(),
                    .LastName = row("LastName").ToString(), .CompanyName = row("CompanyName").ToString(), .PrimaryEmail = row("PrimaryEmail").ToString(),
                    .IsStillCustomer = CBool(row("StillCustomer")), .IsSuspend = CBool(row("IsSuspend"))},
                General.Param("@CompanyId", CompanyId))
        End Function

    End Class

    ''' <summary>
    ''' A reseller found by the search: its account and the reseller company it stands for.
    ''' </summary>
    <Serializable()>
    Public Class ResellerResponse
        Inherits SearchResponse

        Public Property CustomerId As Integer
        Public Property ResellerCompanyId As Integer
        Public Property ParentCompanyId As Integer
        Public Property CompanyName As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property PrimaryEmail As String = String.Empty
        Public Property IsStillCustomer As Boolean

        ''' <summary>
        ''' The resellers of every company (only the provider searches resellers).
        ''' </summary>
        Public Function SearchReseller(ByVal SearchQuery As String) As ResellerResponse()
            Return Search(SearchQuery,
                "SELECT TOP " & MaxResults & " c.* FROM HB_tblCustomers c WHERE c.OwnerId <> 0 AND c.OwnerId <> c.CompanyId " &
                "AND " & CustomerMatches & " ORDER BY c.CustomerId DESC",
                Function(row) New ResellerResponse With {
                    .CustomerId = CInt(row("CustomerId")), .ResellerCompanyId = CInt(row("OwnerId")), .ParentCompanyId = CInt(row("CompanyId")),
                    .CompanyName = row("CompanyName").ToString(), .FirstName = row("FirstName").ToString(), .LastName = row("LastName").ToString(),
                    .PrimaryEmail = row("PrimaryEmail").ToString(), .IsStillCustomer = CBool(row("StillCustomer"))})
        End Function

    End Class

    ''' <summary>
    ''' A subscription found by the search (by its name or id), with its customer.
    ''' </summary>
    <Serializable()>
    Public Class SubscriptionResponse
        Inherits SearchResponse

        Public Property SubscriptionId As Integer
        Public Property SubscriptionName As String = String.Empty

        ''' <summary>
        ''' The kind of service (Utility.Constants.PackageTypes).
        ''' </summary>
        Public Property PackageTypeId As Integer
        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty

        ''' <summary>
        ''' BusinessObjects.Hosting.Constants.ServiceStatus.
        ''' </summary>
        Public Property Status As Integer
        Public Property IsSuspended As Boolean
        Public Property IsCancelled As Boolean

        ''' <summary>
        ''' The subscriptions of the company (-1: every company) and, unless CustomerId is -1 or
        ''' less, of that customer.
        ''' </summary>
        Public Function SearchSubscription(ByVal SearchQuery As String, ByVal CompanyId As Integer, ByVal CustomerId As Integer) As SubscriptionResponse()
            Return Search(SearchQuery,
                "SELECT TOP " & MaxResults & " s.*, c.FirstName, c.LastName FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                "WHERE (@CompanyId = -1 OR s.CompanyId = @CompanyId) AND (@CustomerId < 0 OR s.CustomerId = @CustomerId) " &
                "AND (s.SubscriptionName LIKE @Pattern OR s.Id = @Id) ORDER BY s.Id DESC",
                Function(row) New SubscriptionResponse With {
                    .SubscriptionId = CInt(row("Id")), .SubscriptionName = row("SubscriptionName").ToString(), .PackageTypeId = CInt(row("PackageTypeId")),
                    .CustomerId = CInt(row("CustomerId")), .CustomerName = (row("FirstName").ToString() & " " & row("LastName").ToString()).Trim(),
                    .Status = CInt(row("Status")), .IsSuspended = CBool(row("IsSuspended")), .IsCancelled = CBool(row("IsCancelled"))},
                General.Param("@CompanyId", CompanyId), General.Param("@CustomerId", If(CustomerId > 0, CustomerId, -1)))
        End Function

    End Class

    ''' <summary>
    ''' A domain-name product (a top-level domain the company sells) found by the search.
    ''' </summary>
    <Serializable()>
    Public Class DomainNameProductResponse
        Inherits SearchResponse

        Public Property TLDId As Integer
        Public Property TLD As String = String.Empty
        Public Property CompanyId As Integer
        Public Property IsActive As Boolean

        Public Function SearchDomainNameProduct(ByVal SearchQuery As String, ByVal CompanyId As Integer) As DomainNameProductResponse()
            Return Search(SearchQuery,
                "SELECT TOP " & MaxResults & " d.* FROM HB_tblDomainTLDs d WHERE (@CompanyId = -1 OR d.CompanyId = @CompanyId) " &
                "AND (d.TLD LIKE @Pattern OR d.TLDID = @Id) ORDER BY d.TLD",
                Function(row) New DomainNameProductResponse With {
                    .TLDId = CInt(row("TLDID")), .TLD = row("TLD").ToString(), .CompanyId = CInt(row("CompanyId")), .IsActive = CBool(row("IsActive"))},
                General.Param("@CompanyId", CompanyId))
        End Function

    End Class

End Namespace
