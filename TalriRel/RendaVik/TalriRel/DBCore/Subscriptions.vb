Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Subscriptions (HB_tblSubscriptions): one row per hosted service account of a customer, of any
    ''' package type (the Utility.Constants.PackageTypes value is stored in PackageTypeId), tied to the
    ''' sold package (HB_tblSoldPackages) that bills it. Also the database version.
    ''' </summary>
    Public Class Subscriptions

#Region "Database version"

        ''' <summary>
        ''' The version of the database schema: the core build without dots (e.g. "851520"). Empty
        ''' when no version is recorded.
        ''' </summary>
        Public Shared Function GetDBVersion() As String
            Dim value As Object = General.ExecuteScalar(Nothing, "SELECT TOP 1 DBVersion FROM HB_tblDBVersion ORDER BY VersionId DESC")
            Return General.ToText(value).Trim()
        End Function

#End Region

#Region "Subscription lists"

        ''' <summary>
        ''' Fills the named table of the DataSet with subscriptions. Every row carries Id, PackageTypeId,
        ''' SoldPackageId, CustomerId, CompanyId, ResellerPackage and IsCancelled; the Show… switches add
        ''' the listing columns. Empty text, "0" or "-1" in a filter means "any".
        ''' </summary>
        ''' <param name="CompanyId">The company whose customers' subscriptions are listed ("0" or blank: company 1).</param>
        ''' <param name="CustomerId">One customer, or any.</param>
        ''' <param name="CustomerName">Part of the customer's first or last name.</param>
        ''' <param name="CompanyName">Part of the customer's company name.</param>
        ''' <param name="SubscriptionName">Part of the subscription's name.</param>
        ''' <param name="CustomerEmail">Part of the customer's e-mail address.</param>
        ''' <param name="PackageTypeId">One package type, or any.</param>
        ''' <param name="PackageId">One package (plan), or any.</param>
        ''' <param name="Status">One service status value, or any ("-1").</param>
        ''' <param name="FromDate">Created on or after this date (blank: no limit).</param>
        ''' <param name="ToDate">Created on or before this date (blank: no limit).</param>
        ''' <param name="PageIndex">The page, from 1.</param>
        ''' <param name="PageSize">Rows a page; "-1" or "0" returns every row.</param>
        ''' <param name="SortColumn">Id, SubscriptionName, CreatedDate, CustomerName, PackageName or Status (brackets allowed); otherwise Id.</param>
        ''' <param name="SortDirection">ASC or DESC.</param>
        ''' <param name="SearchText">Part of the subscription name, customer name, company name or e-mail.</param>
        ''' <param name="SubResellerId">Only customers of this sub-reseller company ("-1": any).</param>
        ''' <param name="CreatedByEmployeeId">Only subscriptions created by this employee ("0": any).</param>
        ''' <param name="IncludeActive">Subscriptions neither pending, suspended nor cancelled.</param>
        ''' <param name="IncludeSuspended">Suspended subscriptions.</param>
        ''' <param name="IncludePending">Subscriptions not yet provisioned.</param>
        ''' <param name="IncludeCancelled">Cancelled subscriptions.</param>
        ''' <param name="ProviderId">Only packages of this provider ("0": any).</param>
        ''' <param name="ExcludeSubscriptionIds">Comma-separated subscription ids left out.</param>
        ''' <param name="MaxRows">At most this many rows before paging (0: no limit).</param>
        Public Shared Sub GetSubscriptions(ByVal Ds As DataSet, ByVal TableName As String,
                                           ByVal CompanyId As Object, ByVal CustomerId As String,
                                           ByVal CustomerName As String, ByVal CompanyName As String,
                                           ByVal SubscriptionName As String, ByVal CustomerEmail As String,
                                           ByVal PackageTypeId As String, ByVal PackageId As String, ByVal Status As String,
                                           ByVal FromDate As String, ByVal ToDate As String,
                                           ByVal PageIndex As String, ByVal PageSize As String,
                                           ByVal SortColumn As String, ByVal SortDirection As String,
                                           ByVal SearchText As String, ByVal SubResellerId As String, ByVal CreatedByEmployeeId As String,
                                           ByVal IncludeActive As Boolean, ByVal IncludeSuspended As Boolean,
                                           ByVal IncludePending As Boolean, ByVal IncludeCancelled As Boolean,
                                           ByVal ProviderId As String,
                                           ByVal ShowCustomerName As Boolean, ByVal ShowCompanyName As Boolean,
                                           ByVal ShowCustomerEmail As Boolean, ByVal ShowSubscriptionName As Boolean,
                                           ByVal ShowPackageName As Boolean, ByVal ShowStatus As Boolean,
                                           ByVal ShowQuantity As Boolean, ByVal ShowCycle As Boolean,
                                           ByVal ShowCreatedDate As Boolean, ByVal ShowProvider As Boolean,
                                           ByVal ShowOwner As Boolean, ByVal ShowUpdatedDate As Boolean,
                                           ByVal ShowPrice As Boolean, ByVal ShowComments As Boolean,
                                           ByVal ExcludeSubscriptionIds As String, ByVal MaxRows As Integer)

            Dim columns As New List(Of String) From {
                "s.Id", "s.PackageTypeId", "s.SoldPackageId", "s.CustomerId", "s.CompanyId", "s.ResellerPackage", "s.IsCancelled"}
            If ShowCustomerName Then columns.AddRange({"cu.FirstName", "cu.LastName"})
            If ShowCompanyName Then columns.Add("cu.CompanyName")
            If ShowCustomerEmail Then columns.Add("cu.PrimaryEmail")
            If ShowSubscriptionName Then columns.Add("s.SubscriptionName")
            If ShowPackageName Then columns.AddRange({"sp.PackageId", "p.PackageName"})
            If ShowStatus Then columns.AddRange({"s.Status", "s.IsPending", "s.IsSuspended"})
            If ShowQuantity Then columns.Add("sp.Quantity")
            If ShowCycle Then columns.Add("sp.CycleId")
            If ShowCreatedDate Then columns.Add("s.CreatedDate")
            If ShowProvider Then columns.Add("p.ProviderId")
            If ShowOwner Then columns.Add("cu.OwnerId")
            If ShowUpdatedDate Then columns.Add("s.UpdatedDate")
            If ShowPrice Then columns.Add("sp.Price")
            If ShowComments Then columns.Add("s.Comments")

            Dim where As New List(Of String)
            Dim params As New List(Of SqlParameter)

            ' Owner "0" (as Session("OwnerId") holds it for the provider) means company 1.
            Dim ownerCompany As Integer = General.ToInt(CompanyId, 1)
            If ownerCompany <= 0 Then ownerCompany = 1
            where.Add("s.CompanyId = @CompanyId")
            params.Add(General.Param("@CompanyId", ownerCompany))
            If IsFilter(CustomerId) Then
                where.Add("s.CustomerId = @CustomerId")
                params.Add(General.Param("@CustomerId", General.ToInt(CustomerId)))
            End If
            AddLike(where, params, "(cu.FirstName LIKE @CustomerName OR cu.LastName LIKE @CustomerName)", "@CustomerName", CustomerName)
            AddLike(where, params, "cu.CompanyName LIKE @CompanyName", "@CompanyName", CompanyName)
            AddLike(where, params, "s.SubscriptionName LIKE @SubscriptionName", "@SubscriptionName", SubscriptionName)
            AddLike(where, params, "cu.PrimaryEmail LIKE @CustomerEmail", "@CustomerEmail", CustomerEmail)
            AddLike(where, params, "(s.SubscriptionName LIKE @SearchText OR cu.FirstName LIKE @SearchText OR cu.LastName LIKE @SearchText OR cu.CompanyName LIKE @SearchText OR cu.PrimaryEmail LIKE @SearchText)", "@SearchText", SearchText)
            If IsFilter(PackageTypeId) Then
                where.Add("s.PackageTypeId = @PackageTypeId")
                params.Add(General.Param("@PackageTypeId", General.ToInt(PackageTypeId)))
            End If
            If IsFilter(PackageId) Then
                where.Add("sp.PackageId = @PackageId")
                params.Add(General.Param("@PackageId", General.ToInt(PackageId)))
            End If
            If Not String.IsNullOrWhiteSpace(Status) AndAlso Status.Trim() <> "-1" Then
                where.Add("s.Status = @Status")
                params.Add(General.Param("@Status", General.ToInt(Status)))
            End If
            Dim from As Object = General.ToDate(FromDate)
            If from IsNot Nothing Then
                where.Add("s.CreatedDate >= @FromDate")
                params.Add(General.Param("@FromDate", CDate(from).Date))
            End If
            Dim till As Object = General.ToDate(ToDate)
            If till IsNot Nothing Then
                where.Add("s.CreatedDate < @ToDate")
                params.Add(General.Param("@ToDate", CDate(till).Date.AddDays(1)))
            End If
            If IsFilter(SubResellerId) Then
                where.Add("cu.CompanyId = @SubResellerId")
                params.Add(General.Param("@SubResellerId", General.ToInt(SubResellerId)))
            End If
            If IsFilter(CreatedByEmployeeId) Then
                where.Add("s.CreatedByEmployeeId = @CreatedByEmployeeId")
                params.Add(General.Param("@CreatedByEmployeeId", General.ToInt(CreatedByEmployeeId)))
            End If
            If IsFilter(ProviderId) Then
                where.Add("p.ProviderId = @ProviderId")
                params.Add(General.Param("@ProviderId", General.ToInt(ProviderId)))
            End If

            Dim states As New List(Of String)
            If IncludeActive Then states.Add("(s.IsCancelled = 0 AND s.IsPending = 0 AND s.IsSuspended = 0)")
            If IncludeSuspended Then states.Add("(s.IsCancelled = 0 AND s.IsSuspended = 1)")
            If IncludePending Then states.Add("(s.IsCancelled = 0 AND s.IsPending = 1)")
            If IncludeCancelled Then states.Add("(s.IsCancelled = 1)")
            If states.Count = 0 Then states.Add("(1 = 0)")
            where.Add("(" & String.Join(" OR ", states) & ")")

            If Not String.IsNullOrWhiteSpace(ExcludeSubscriptionIds) Then
                Dim names As New List(Of String)
                For Each part As String In ExcludeSubscriptionIds.Split(","c)
                    If part.Trim().Length = 0 Then Continue For
                    Dim name As String = "@Exclude" & names.Count
                    names.Add(name)
                    params.Add(General.Param(name, CInt(part.Trim())))
                Next
                If names.Count > 0 Then where.Add("s.Id NOT IN (" & String.Join(", ", names) & ")")
            End If

            Dim sql As String =
                "SELECT " & String.Join(", ", columns) & " FROM HB_tblSubscriptions s " &
                "INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "LEFT JOIN HB_tblPackages p ON p.PackageId = sp.PackageId " &
                "WHERE " & String.Join(" AND ", where) &
                " ORDER BY " & SortExpression(SortColumn) & If(String.Equals(If(SortDirection, "").Trim(), "ASC", StringComparison.OrdinalIgnoreCase), " ASC", " DESC")

            General.FillDataSet(Ds, TableName, Nothing, sql, params.ToArray())

            ' Limit, then page, in memory: the rows are already in the caller's order.
            Dim table As DataTable = Ds.Tables(TableName)
            If MaxRows > 0 Then
                For i As Integer = table.Rows.Count - 1 To MaxRows Step -1
                    table.Rows.RemoveAt(i)
                Next
            End If
            Dim size As Integer = General.ToInt(PageSize, -1)
            If size > 0 Then
                Dim page As Integer = Math.Max(1, General.ToInt(PageIndex, 1))
                Dim first As Integer = (page - 1) * size
                For i As Integer = table.Rows.Count - 1 To 0 Step -1
                    If i < first OrElse i >= first + size Then table.Rows.RemoveAt(i)
                Next
            End If
            table.AcceptChanges()
        End Sub

        ''' <summary>
        ''' A filter value that restricts: not blank, "0" or "-1".
        ''' </summary>
        Private Shared Function IsFilter(ByVal Value As String) As Boolean
            If String.IsNullOrWhiteSpace(Value) Then Return False
            Dim v As String = Value.Trim()
            Return v <> "0" AndAlso v <> "-1"
        End Function

        Private Shared Sub AddLike(ByVal Where As List(Of String), ByVal Params As List(Of SqlParameter), ByVal Condition As String, ByVal Name As String, ByVal Value As String)
            If String.IsNullOrWhiteSpace(Value) Then Return
            Where.Add(Condition)
            Params.Add(General.Param(Name, "%" & Value.Trim() & "%"))
        End Sub

        ''' <summary>
        ''' The ORDER BY column for a caller's sort name; unknown names sort by Id.
        ''' </summary>
        Private Shared Function SortExpression(ByVal SortColumn As String) As String
            Dim name As String = If(SortColumn, "").Replace("[", "").Replace("]", "").Trim().ToLowerInvariant()
            Select Case name
                Case "subscriptionname" : Return "s.SubscriptionName"
                Case "createddate" : Return "s.CreatedDate"
                Case "customername" : Return "cu.FirstName"
                Case "packagename" : Return "p.PackageName"
                Case "status" : Return "s.Status"
                Case Else : Return "s.Id"
            End Select
        End Function

#End Region

#Region "Subscriptions in a payment group"

        ''' <summary>
        ''' The company's subscriptions, not cancelled, of the package (of the package type) that are
        ''' billed in the payment group: Id, SubscriptionName, CustomerId, SoldPackageId, PGID and the
        ''' group's PGName. A payment group with rows here may not be taken off the package.
        ''' </summary>
        Public Shared Function GetProductSubscriptionAgainstPGId(ByVal PackageTypeId As Object, ByVal PackageId As Object,
                                                                 ByVal CompanyId As Object, ByVal PGId As Object) As DataTable
            Return General.FillTable(Nothing, "ProductSubscriptions",
                "SELECT s.Id, s.SubscriptionName, s.CustomerId, s.SoldPackageId, sp.PGID, pg.PGName " &
                "FROM HB_tblSubscriptions s " &
                "INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "INNER JOIN HB_tblPaymentGroups pg ON pg.PGID = sp.PGID " &
                "WHERE s.PackageTypeId = @PackageTypeId AND sp.PackageId = @PackageId AND s.CompanyId = @CompanyId " &
                "AND sp.PGID = @PGID AND s.IsCancelled = 0 ORDER BY s.Id",
                General.Param("@PackageTypeId", General.ToInt(PackageTypeId)),
                General.Param("@PackageId", General.ToInt(PackageId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PGID", General.ToInt(PGId)))
        End Function

        ''' <summary>
        ''' The company's sold add-ons, not cancelled, of the add-on type that are billed in the payment
        ''' group (HB_tblSoldAddOns): SoldAddOnId, AccountId (the subscription), CustomerId, PGID and the
        ''' group's PGName. A payment group with rows here may not be taken off the add-on type.
        ''' </summary>
        Public Shared Function GetAddonSubscriptionAgainstPGId(ByVal AddOnTypeId As Object, ByVal CompanyId As Object, ByVal PGId As Object) As DataTable
            Return General.FillTable(Nothing, "AddonSubscriptions",
                "SELECT sa.SoldAddOnId, sa.AccountId, sa.CustomerId, sa.PGID, pg.PGName " &
                "FROM HB_tblSoldAddOns sa " &
                "INNER JOIN HB_tblPaymentGroups pg ON pg.PGID = sa.PGID " &
                "WHERE sa.AddOnTypeId = @AddOnTypeId AND sa.CompanyId = @CompanyId AND sa.PGID = @PGID AND sa.IsCancelled = 0 " &
                "ORDER BY sa.SoldAddOnId",
                General.Param("@AddOnTypeId", General.ToInt(AddOnTypeId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@PGID", General.ToInt(PGId)))
        End Function

#End Region

#Region "Status of one subscription"

        ''' <summary>
        ''' The state of one subscription: Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId,
        ''' SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate.
        ''' With a package type, the subscription must be of that type. Used by the per-service
        ''' …AdvancedStatus functions.
        ''' </summary>
        Friend Shared Function GetStatusReader(ByVal Cmd As SqlCommand, ByVal Id As Object, Optional ByVal PackageTypeId As Object = Nothing) As SqlDataReader
            Dim sql As String =
                "SELECT Id, PackageTypeId, SoldPackageId, CustomerId, CompanyId, SubscriptionName, Status, IsPending, IsSuspended, IsCancelled, CreatedDate, UpdatedDate " &
                "FROM HB_tblSubscriptions WHERE Id = @Id"
            If PackageTypeId Is Nothing Then
                Return General.ExecuteReader(Cmd, sql, General.Param("@Id", General.ToInt(Id)))
            End If
            Return General.ExecuteReader(Cmd, sql & " AND PackageTypeId = @PackageTypeId",
                General.Param("@Id", General.ToInt(Id)),
                General.Param("@PackageTypeId", CInt(PackageTypeId)))
        End Function

#End Region


        ''' <summary>
        ''' How many reseller accounts (ResellerCount) and end customers (CustomerCount) of the company
        ''' ("-1": the provider) have an active subscription that uses more than it has (GetResourceQuota):
        ''' more Skype for Business users than resource 800 allows, or more Exchange user mailboxes than
        ''' resource 285 allows; one customer only when CustomerId is above 0. With Cmd it is read on the
        ''' caller's command.
        ''' </summary>
        Public Shared Function SubscriptionResourcesOverUsedClientCount(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object) As SqlDataReader
            Dim company As Integer = General.ToInt(CompanyId)
            Dim used As DataTable = General.FillTable(Cmd, "Usage",
                "SELECT s.Id, s.CustomerId, CASE WHEN cu.OwnerId <> 0 AND cu.OwnerId <> cu.CompanyId THEN 1 ELSE 0 END AS IsReseller, " &
                "CASE s.PackageTypeId WHEN 18 THEN 800 ELSE 285 END AS ResourceId, " &
                "CASE s.PackageTypeId WHEN 18 THEN (SELECT COUNT(*) FROM HB_tblLyncUsers u WHERE u.SubscriptionId = s.Id) " &
                "ELSE (SELECT COUNT(*) FROM HB_tblExchangeMailboxes m INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
                "WHERE o.ExchHostingId = s.Id AND m.MailboxType = N'User Mailbox') END AS Used " &
                "FROM HB_tblSubscriptions s INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId " &
                "WHERE s.CompanyId = @CompanyId AND s.IsCancelled = 0 AND cu.StillCustomer = 1 AND s.PackageTypeId IN (16, 18) " &
                "AND (@CustomerId <= 0 OR s.CustomerId = @CustomerId)",
                General.Param("@CompanyId", If(company <= 0, 1, company)), General.Param("@CustomerId", General.ToInt(CustomerId)))
            Dim resellers As New HashSet(Of Integer), customers As New HashSet(Of Integer)
            For Each row As DataRow In used.Rows
                Dim quota As Integer = GetResourceQuota(Cmd, CInt(row("Id")), CInt(row("ResourceId")))
                If quota <> -1 AndAlso CInt(row("Used")) > quota Then
                    If CInt(row("IsReseller")) = 1 Then resellers.Add(CInt(row("CustomerId"))) Else customers.Add(CInt(row("CustomerId")))
                End If
            Next
            Return General.ExecuteReader(Cmd, "SELECT @ResellerCount AS ResellerCount, @CustomerCount AS CustomerCount",
                                         General.Param("@ResellerCount", resellers.Count), General.Param("@CustomerCount", customers.Count))
        End Function

    End Class

End Namespace
