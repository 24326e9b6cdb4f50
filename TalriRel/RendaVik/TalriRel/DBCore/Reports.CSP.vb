Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Reports

#Region "Microsoft 365 (CSP) usage"

        ''' <summary>
        ''' The joins from a Microsoft 365 subscription's tenant (h, HB_tblO365Hosting; t, its Microsoft
        ''' tenant) to the subscription (s) and its customer.
        ''' </summary>
        Private Const TenantJoins As String =
            " FROM HB_tblO365Hosting h INNER JOIN HB_tblO365Tenants t ON t.O365HostingId = h.O365HostingId " &
            "INNER JOIN HB_tblSubscriptions s ON s.Id = h.SubscriptionId" & CustomerJoins

        ''' <summary>
        ''' An ORDER BY clause from a caller's sort column (one of the allowed names, else the first)
        ''' and direction (ASC or DESC).
        ''' </summary>
        Private Shared Function OrderBy(ByVal SortColumn As String, ByVal SortDirection As String, ByVal ParamArray Allowed() As String) As String
            ' Each allowed entry has the form "Key=SQL expression". The caller's sort column is
            ' trimmed, a null counts as empty, and it is matched against the keys ignoring case.
            ' The caller's text is only used to pick an entry, so the SQL that is appended always
            ' comes from the Allowed list. Every entry must contain "=", or the Split(1) below
            ' fails.
            Dim column As String = Allowed.FirstOrDefault(Function(a) a.Split("="c)(0).Equals(If(SortColumn, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
            ' If no key matches, the first entry is used, so Allowed must hold at least one entry.
            ' For example, SortColumn "Price" with the entries "TenantName=t.TenantName" and
            ' "CallDate=d.CallDate" sorts by t.TenantName.
            If column Is Nothing Then column = Allowed(0)
            ' Only the text "DESC" (trimmed, any case) sorts downward; null, empty or any other
            ' text gives ASC. For example, " tenantname " and "desc" give " ORDER BY t.TenantName
            ' DESC".
            Return " ORDER BY " & column.Split("="c)(1) &
                If(String.Equals(If(SortDirection, String.Empty).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), " DESC", " ASC")
        End Function

        ''' <summary>
        ''' The Microsoft 365 tenants a report selects (see ServiceScope) with the licences of their CSP
        ''' subscriptions as last read from Microsoft (HB_tblCSPSubscriptionUsage): TenantName,
        ''' CustCompanyName (the customer's company), CustomerName, CompanyName (the reseller), Offers,
        ''' Licenses (bought) and AssignedLicenses; with Detailed one row per tenant and offer instead
        ''' (OfferName, Licenses, AssignedLicenses, AvailableLicenses). Tenants without licences only with
        ''' IncludeEmptyTenants.
        ''' </summary>
        Public Shared Function CSPTenantUsage(ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                              ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean, ByVal OwnCustomersOnly As Boolean,
                                              ByVal IncludeCancelled As Boolean, ByVal SortColumn As String, ByVal SortDirection As String,
                                              ByVal SubResellerID As Object, ByVal StaffRoleId As Object, ByVal Detailed As Boolean) As DataTable
            ' The list is created before ServiceScope is called and is handed to it. The arrays
            ' taken from it at each query therefore hold whatever the list contains after that
            ' call, together with the scope's own SQL text.
            Dim parameters As New List(Of SqlParameter) From {General.Param("@TenantName", Part(TenantName)), General.Param("@IncludeEmpty", IncludeEmptyTenants)}
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Both branches below share these columns. CustCompanyName is the customer's company
            ' column, given a new name so the reseller's CompanyName from CustomerColumns keeps
            ' its name.
            Dim columns As String = "t.TenantName, cu.CompanyName AS CustCompanyName, " & CustomerColumns
            If Detailed Then
                ' The usage table is joined with an inner join, so in this branch a tenant without
                ' usage rows never appears, whatever IncludeEmptyTenants says. AvailableLicenses
                ' is the bought quantity less the assigned one; for example, 25 bought and 18
                ' assigned gives 7. Tenant and offer follow the caller's sort to make the order
                ' stable.
                Return General.FillTable(Nothing, "CSPDetailedUsage",
                    "SELECT " & columns & ", u.OfferName, u.Quantity AS Licenses, u.AssignedLicenses, u.Quantity - u.AssignedLicenses AS AvailableLicenses" &
                    TenantJoins & "INNER JOIN HB_tblCSPSubscriptionUsage u ON u.O365HostingId = h.O365HostingId " &
                    "WHERE " & scope & " AND t.TenantName LIKE @TenantName" &
                    OrderBy(SortColumn, SortDirection, "CustCompanyName=cu.CompanyName", "TenantName=t.TenantName", "OfferName=u.OfferName") & ", t.TenantName, u.OfferName",
                    parameters.ToArray())
            End If
            ' One correlated predicate is reused by the three subqueries and the EXISTS, so they
            ' all count the same usage rows of the outer tenant.
            Const usage As String = "FROM HB_tblCSPSubscriptionUsage u WHERE u.O365HostingId = h.O365HostingId"
            ' SUM over no rows is NULL, so ISNULL turns it into 0, while COUNT already gives 0.
            ' For example, a tenant with two offers of 10 and 5 licences gives Offers 2 and
            ' Licenses 15. With @IncludeEmpty 0, the EXISTS drops tenants that have no usage rows.
            Return General.FillTable(Nothing, "CSPTenantUsage",
                "SELECT " & columns & ", (SELECT COUNT(*) " & usage & ") AS Offers, (SELECT ISNULL(SUM(u.Quantity), 0) " & usage & ") AS Licenses, " &
                "(SELECT ISNULL(SUM(u.AssignedLicenses), 0) " & usage & ") AS AssignedLicenses" & TenantJoins &
                "WHERE " & scope & " AND t.TenantName LIKE @TenantName AND (@IncludeEmpty = 1 OR EXISTS (SELECT 1 " & usage & "))" &
                OrderBy(SortColumn, SortDirection, "CustCompanyName=cu.CompanyName", "TenantName=t.TenantName") & ", t.TenantName",
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The Microsoft 365 tenant usage report (tenant, customer's company, Client Name, Reseller Name,
        ''' offers, licences bought and assigned), or with Detailed one row per offer; see CSPTenantUsage.
        ''' One page of PageSize rows (0: all).
        ''' </summary>
        Public Function GenerateCSPTenantUsageReport(ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                                     ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean, ByVal SortColumn As String,
                                                     ByVal SortDirection As String, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SubResellerID As Object,
                                                     ByRef TotalRecords As Integer, ByVal StaffRoleId As Object, ByVal Detailed As Boolean) As DataTable
            ' The query runs over all matching rows; paging is done afterwards on the filled
            ' table. The cancelled and own-customer switches come from this instance's fields, not
            ' from the caller.
            Dim rows As DataTable = CSPTenantUsage(TenantName, CustomerName, OwnCompany(CompanyId), OwnCustomer(CustomerId), CompanyName, IncludeEmptyTenants,
                                                   _ownCustomersOnly, _includeCancelled, SortColumn, SortDirection, SubResellerID, StaffRoleId, Detailed)
            ' Each entry is a triple passed to Build as it stands: a first value, the name of the
            ' column in the filled table, and the column's type. The order of the list is the
            ' order of the report's columns.
            Dim columns As New List(Of Object()) From {
                New Object() {"TenantName", "TenantName", GetType(String)}, New Object() {"CustCompanyName", "CustCompanyName", GetType(String)},
                New Object() {"GN000170", "CustomerName", GetType(String)}, New Object() {"SPT002811", "CompanyName", GetType(String)}}
            ' The column set must match the branch CSPTenantUsage took: offer columns exist only
            ' in the detailed table, and Offers only in the summary.
            If Detailed Then
                columns.AddRange({New Object() {"OfferName", "OfferName", GetType(String)}, New Object() {"AvailableLicenses", "AvailableLicenses", GetType(Integer)}})
            Else
                columns.Add(New Object() {"Offers", "Offers", GetType(Integer)})
            End If
            ' Both shapes end with the bought and assigned licence counts.
            columns.AddRange({New Object() {"Licenses", "Licenses", GetType(Integer)}, New Object() {"AssignedLicenses", "AssignedLicenses", GetType(Integer)}})
            ' Build receives the same table name FillTable used for the chosen shape. Page fills
            ' TotalRecords through its ByRef argument.
            Return Build(If(Detailed, "CSPDetailedUsage", "CSPTenantUsage"), Page(rows, PageIndex, PageSize, TotalRecords), columns.ToArray())
        End Function

        ''' <summary>
        ''' The CSP subscriptions (offers) of the Microsoft 365 subscriptions a report selects (see
        ''' ServiceScope), by the caller's sort: TenantName, OrganizationName (the panel subscription),
        ''' CustomerName, CompanyName, CustomOfferName, Licenses, AssignedLicenses and, with ShowPrices, the
        ''' offer's price in its payment group (Price, the monthly price in HB_tblO365PackageOffers; 0 when
        ''' the package has none). PackageId and PartnerProfileId narrow (0: any); ActiveOnly leaves out
        ''' pending and suspended subscriptions; DeferredBillingOnly keeps the tenants billed later.
        ''' </summary>
        Public Function GenerateCSPSubscriptionUsageReport(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal PackageId As Integer,
                                                           ByVal PartnerProfileId As Integer, ByVal CompanyName As String, ByVal CustomerName As String,
                                                           ByVal TenantName As String, ByVal OrganizationName As String, ByVal ActiveOnly As Boolean,
                                                           ByVal ShowPrices As Boolean, ByVal SortColumn As String, ByVal SortDirection As String,
                                                           ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SubResellerID As Object,
                                                           ByVal DeferredBillingOnly As Boolean, ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' A value of 0 or below for @PackageId or @PartnerProfileId switches its filter off in
            ' the SQL. The two bits do the same when they are false, through the "(@x = 0 OR ...)"
            ' pattern.
            Dim parameters As New List(Of SqlParameter) From {
                General.Param("@TenantName", Part(TenantName)), General.Param("@OrganizationName", Part(OrganizationName)),
                General.Param("@PackageId", PackageId), General.Param("@PartnerProfileId", PartnerProfileId),
                General.Param("@ActiveOnly", ActiveOnly), General.Param("@DeferredOnly", DeferredBillingOnly)}
            Dim scope As String = ServiceScope(OwnCompany(CompanyId), OwnCustomer(CustomerId), CustomerName, CompanyName, SubResellerID, StaffRoleId,
                                               _ownCustomersOnly, _includeCancelled, parameters)
            ' The price is the row with the lowest CycleId for the sold package, offer and payment
            ' group. It falls back to 0 when there is no such row, including when the subscription
            ' has no sold package, because the LEFT JOIN then leaves sp.PackageId NULL. Price is
            ' always read, but it is only shown with ShowPrices. The tenant name breaks ties after
            ' the caller's sort.
            Dim rows As DataTable = General.FillTable(Nothing, "CSPSubscriptionUsage",
                "SELECT t.TenantName, s.SubscriptionName AS OrganizationName, " & CustomerColumns & ", u.OfferName AS CustomOfferName, " &
                "u.Quantity AS Licenses, u.AssignedLicenses, ISNULL((SELECT TOP 1 o.Price FROM HB_tblO365PackageOffers o WHERE o.PackageId = sp.PackageId " &
                "AND o.OfferId = u.OfferId AND o.PGId = sp.PGID ORDER BY o.CycleId), 0) AS Price" & TenantJoins &
                "INNER JOIN HB_tblCSPSubscriptionUsage u ON u.O365HostingId = h.O365HostingId LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "WHERE " & scope & " AND t.TenantName LIKE @TenantName AND s.SubscriptionName LIKE @OrganizationName " &
                "AND (@PackageId <= 0 OR sp.PackageId = @PackageId) AND (@PartnerProfileId <= 0 OR h.PartnerProfileId = @PartnerProfileId) " &
                "AND (@ActiveOnly = 0 OR (s.IsPending = 0 AND s.IsSuspended = 0)) AND (@DeferredOnly = 0 OR h.DeferBilling = 1)" &
                OrderBy(SortColumn, SortDirection, "CustomOfferName=u.OfferName", "TenantName=t.TenantName", "Licenses=u.Quantity") & ", t.TenantName",
                parameters.ToArray())
            ' The organization column shows s.SubscriptionName under the OrganizationName alias
            ' set in the query.
            Dim columns As New List(Of Object()) From {
                New Object() {"TenantName", "TenantName", GetType(String)}, New Object() {"DGN1110357", "OrganizationName", GetType(String)},
                New Object() {"GN000170", "CustomerName", GetType(String)}, New Object() {"SPT002811", "CompanyName", GetType(String)},
                New Object() {"CustomOfferName", "CustomOfferName", GetType(String)}, New Object() {"Licenses", "Licenses", GetType(Integer)},
                New Object() {"AssignedLicenses", "AssignedLicenses", GetType(Integer)}}
            ' Without ShowPrices the Price column stays in the table but is not passed to Build.
            If ShowPrices Then columns.Add(New Object() {"Price", "Price", GetType(Double)})
            Return Build("CSPSubscriptionUsage", Page(rows, PageIndex, PageSize, TotalRecords), columns.ToArray())
        End Function

        ''' <summary>
        ''' The Azure consumption of the tenants a report selects (see ServiceScope) between two days (both
        ''' included), as last read from Microsoft (HB_tblAzureUsage): per tenant and meter category, or with
        ''' GroupByDay per day too: TenantName, CustomerName, CompanyName, MeterCategory, (UsageDate),
        ''' Quantity and, with ShowCost, Cost. Each text filter matches a part of its column. One page of
        ''' PageSize rows from page PageIndex (PageSize 0: all).
        ''' </summary>
        Public Function GenerateAzureUsageReport(ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                                 ByVal CompanyName As String, ByVal FromDate As Date, ByVal ToDate As Date, ByVal MeterCategory As String,
                                                 ByVal ResourceName As String, ByVal ResourceGroup As String, ByVal AzureSubscription As String,
                                                 ByVal Region As String, ByVal GroupByDay As Boolean, ByVal ShowCost As Boolean, ByVal SortColumn As String,
                                                 ByVal SortDirection As String, ByVal PageSize As Integer, ByVal PageIndex As Integer, ByVal SubResellerID As Object,
                                                 ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' @To is midnight after ToDate, and the query compares with "<". So the whole last day
            ' is included even when UsageDate carries a time. For example, From day D at 10:00 and
            ' To day D+2 select D 00:00 up to D+3 00:00. The time part of FromDate is dropped the
            ' same way.
            Dim parameters As New List(Of SqlParameter) From {
                General.Param("@TenantName", Part(TenantName)), General.Param("@From", FromDate.Date), General.Param("@To", ToDate.Date.AddDays(1)),
                General.Param("@MeterCategory", Part(MeterCategory)), General.Param("@ResourceName", Part(ResourceName)),
                General.Param("@ResourceGroup", Part(ResourceGroup)), General.Param("@AzureSubscription", Part(AzureSubscription)),
                General.Param("@Region", Part(Region))}
            Dim scope As String = ServiceScope(OwnCompany(CompanyId), OwnCustomer(CustomerId), CustomerName, CompanyName, SubResellerID, StaffRoleId,
                                               _ownCustomersOnly, _includeCancelled, parameters)
            ' Every selected column that is not summed must be in the GROUP BY, which is why the
            ' customer's id and name parts and the company name are listed. The same list follows
            ' the caller's sort as a tie-breaker, and both sort choices are grouped expressions,
            ' as ORDER BY after GROUP BY requires.
            Dim groups As String = "t.TenantName, cu.CustomerId, cu.FirstName, cu.LastName, co.CName, a.MeterCategory" & If(GroupByDay, ", a.UsageDate", "")
            ' Without GroupByDay, UsageDate is the earliest day with usage in the range for that
            ' tenant and category. Cost is always summed; ShowCost only decides whether it is
            ' shown. The customer name is built as first name, a space and last name.
            Dim rows As DataTable = General.FillTable(Nothing, "AzureUsage",
                "SELECT t.TenantName, cu.CustomerId, cu.FirstName + N' ' + cu.LastName AS CustomerName, co.CName AS CompanyName, a.MeterCategory, " &
                If(GroupByDay, "a.UsageDate, ", "MIN(a.UsageDate) AS UsageDate, ") & "SUM(a.Quantity) AS Quantity, SUM(a.Cost) AS Cost" & TenantJoins &
                "INNER JOIN HB_tblAzureUsage a ON a.O365HostingId = h.O365HostingId WHERE " & scope & " AND t.TenantName LIKE @TenantName " &
                "AND a.UsageDate >= @From AND a.UsageDate < @To AND a.MeterCategory LIKE @MeterCategory AND a.ResourceName LIKE @ResourceName " &
                "AND a.ResourceGroup LIKE @ResourceGroup AND a.AzureSubscription LIKE @AzureSubscription AND a.Region LIKE @Region " &
                "GROUP BY " & groups & OrderBy(SortColumn, SortDirection, "TenantName=t.TenantName", "MeterCategory=a.MeterCategory") & ", " & groups,
                parameters.ToArray())
            ' The CustomerName and CompanyName columns here are the ones built in the query above,
            ' not the ones from CustomerColumns.
            Dim columns As New List(Of Object()) From {
                New Object() {"TenantName", "TenantName", GetType(String)}, New Object() {"GN000170", "CustomerName", GetType(String)},
                New Object() {"SPT002811", "CompanyName", GetType(String)}, New Object() {"MeterCategory", "MeterCategory", GetType(String)}}
            ' The date column is added only when the rows carry one day each; otherwise the table
            ' holds the earliest day, which is not shown.
            If GroupByDay Then columns.Add(New Object() {"UsageDate", "UsageDate", GetType(Date)})
            ' Quantity is always shown and is typed Double, since the rows hold sums.
            columns.Add(New Object() {"Quantity", "Quantity", GetType(Double)})
            ' Cost is shown only with ShowCost.
            If ShowCost Then columns.Add(New Object() {"Cost", "Cost", GetType(Double)})
            ' All grouped rows are read first, then Page cuts out the requested page and sets
            ' TotalRecords.
            Return Build("AzureUsage", Page(rows, PageIndex, PageSize, TotalRecords), columns.ToArray())
        End Function

        ''' <summary>
        ''' The Teams Direct Routing calls of the tenants a report selects (see ServiceScope), as last read
        ''' from Microsoft (HB_tblTeamsDirectRoutingUsage): per tenant with SummaryOnly, else per tenant and
        ''' day: TenantName, CustomerName, CompanyName, (CallDate), Calls and Minutes. Tenants without calls
        ''' only with IncludeEmptyTenants (in the summary). One page of PageSize rows (0: all).
        ''' </summary>
        Public Function GenerateDirectRoutingReport(ByVal TenantName As String, ByVal CustomerName As String, ByVal CompanyId As Object, ByVal CustomerId As Object,
                                                    ByVal CompanyName As String, ByVal IncludeEmptyTenants As Boolean, ByVal SortColumn As String,
                                                    ByVal SortDirection As String, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal SummaryOnly As Boolean,
                                                    ByVal SubResellerID As Object, ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' @IncludeEmpty is only referred to by the summary query.
            Dim parameters As New List(Of SqlParameter) From {General.Param("@TenantName", Part(TenantName)), General.Param("@IncludeEmpty", IncludeEmptyTenants)}
            Dim scope As String = ServiceScope(OwnCompany(CompanyId), OwnCustomer(CustomerId), CustomerName, CompanyName, SubResellerID, StaffRoleId,
                                               _ownCustomersOnly, _includeCancelled, parameters)
            ' Both branches fill a table with the same name, so the one Build call below serves
            ' either shape.
            Dim rows As DataTable
            If SummaryOnly Then
                ' This shared correlated predicate ties the sums and the EXISTS to the outer
                ' tenant's hosting row.
                Const calls As String = "FROM HB_tblTeamsDirectRoutingUsage d WHERE d.O365HostingId = h.O365HostingId"
                ' The "Calls=Calls" entry sorts by the output alias Calls, which SQL Server
                ' accepts in ORDER BY. Empty sums become 0 through ISNULL, so tenants kept by
                ' @IncludeEmpty show 0 calls and 0 minutes.
                rows = General.FillTable(Nothing, "DirectRouting",
                    "SELECT t.TenantName, " & CustomerColumns & ", (SELECT ISNULL(SUM(d.Calls), 0) " & calls & ") AS Calls, " &
                    "(SELECT ISNULL(SUM(d.Minutes), 0) " & calls & ") AS Minutes" & TenantJoins &
                    "WHERE " & scope & " AND t.TenantName LIKE @TenantName AND (@IncludeEmpty = 1 OR EXISTS (SELECT 1 " & calls & "))" &
                    OrderBy(SortColumn, SortDirection, "TenantName=t.TenantName", "Calls=Calls") & ", t.TenantName",
                    parameters.ToArray())
            Else
                ' The rows are not grouped: each stored Direct Routing usage row of a tenant
                ' becomes one report row. The inner join leaves out tenants without any.
                rows = General.FillTable(Nothing, "DirectRouting",
                    "SELECT t.TenantName, " & CustomerColumns & ", d.CallDate, d.Calls, d.Minutes" & TenantJoins &
                    "INNER JOIN HB_tblTeamsDirectRoutingUsage d ON d.O365HostingId = h.O365HostingId WHERE " & scope & " AND t.TenantName LIKE @TenantName" &
                    OrderBy(SortColumn, SortDirection, "TenantName=t.TenantName", "CallDate=d.CallDate") & ", t.TenantName, d.CallDate",
                    parameters.ToArray())
            End If
            ' These three columns are common to both shapes.
            Dim columns As New List(Of Object()) From {
                New Object() {"TenantName", "TenantName", GetType(String)}, New Object() {"GN000170", "CustomerName", GetType(String)},
                New Object() {"SPT002811", "CompanyName", GetType(String)}}
            ' CallDate exists only in the detailed rows, so it is added only when SummaryOnly is
            ' false.
            If Not SummaryOnly Then columns.Add(New Object() {"CallDate", "CallDate", GetType(Date)})
            ' Calls and minutes close the column list in both shapes.
            columns.AddRange({New Object() {"Calls", "Calls", GetType(Integer)}, New Object() {"Minutes", "Minutes", GetType(Double)}})
            ' Paging and TotalRecords work as in the other reports of this region.
            Return Build("DirectRouting", Page(rows, PageIndex, PageSize, TotalRecords), columns.ToArray())
        End Function

#End Region

    End Class

End Namespace
